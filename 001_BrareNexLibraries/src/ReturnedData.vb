''' <summary>
''' Defines the contracts and carriers used to move entity data around: interfaces for turning an
''' object into a combo item, a DataTable or new row, or a list of tag fields. ReturnedData pairs an
''' untyped entity object with a DataTable plus an IsNew flag and an ID (default -1), and can wrap
''' itself in a CompressibleObject for transport. ReturnedData(Of T) adds a typed view over the same
''' stored entity. ToFromDatasetObject is a base for objects that rebuild themselves from a DataSet
''' and round-trip through XML files via their own DataSet schema.
''' </summary>
Public Interface ICanCreateComboItem
    Function ToComboItem() As ComboItem
End Interface

Namespace TransportObjects
Public Interface ITransportableObject
    Property LookupData As DataSet
End Interface

Public Interface IEntityToData
    Function ToDataTable() As DataTable
    Sub ToNewDatarow(ByRef Tbl As DataTable)
End Interface

Public Interface ITaggableObject
    Function GetTagsValues() As List(Of DataFieldBase)
End Interface

<Serializable()> Public Class ReturnedData
    Public Property EntityObj As Object = Nothing
    Public Property DataTable As DataTable = Nothing
    Public Property IsNew As Boolean = False
    Public Property ID As Integer = -1

    Sub New(Obj As Object, Tbl As DataTable)
        EntityObj = Obj
        DataTable = Tbl
    End Sub

    Sub New()
    End Sub

    Public Function ToCompressibleObject(Optional Compress As Boolean = True) As CompressibleObject(Of ReturnedData)
        Return New CompressibleObject(Of ReturnedData)(Me, Compress)
    End Function
End Class

<Serializable()> Public Class ReturnedData(Of T)
    Inherits ReturnedData
    ''' <summary>
    ''' Reads and writes the base EntityObj, so the typed and untyped properties always hold the
    ''' same object; the cast fails if the base was given an object that is not a T.
    ''' </summary>
    Public Overloads Property EntityObj As T
        Get
            Return CType(MyBase.EntityObj, T)
        End Get
        Set(ByVal value As T)
            MyBase.EntityObj = value
        End Set
    End Property

    ''' <summary>
    ''' Shadows rather than overrides, so calling through a ReturnedData reference still yields the
    ''' untyped wrapper.
    ''' </summary>
    Public Shadows Function ToCompressibleObject(Optional Compress As Boolean = True) As CompressibleObject(Of ReturnedData(Of T))
        Return New CompressibleObject(Of ReturnedData(Of T))(Me, Compress)
    End Function
End Class

<Serializable()> Public MustInherit Class ToFromDatasetObject
    Public MustOverride Function ToDataSet() As DataSet
    Public MustOverride Sub AddToDataSet(ByRef ds As DataSet)
    ''' <summary>
    ''' The default overloads forward to one another, so a derived class overrides at least one of
    ''' them to do the real loading.
    ''' </summary>
    Public Overridable Sub LoadFrom(ds As DataSet)
        LoadFrom(ds, 0)
    End Sub
    Public Overridable Sub LoadFrom(ds As DataSet, Key As String)
        LoadFrom(ds)
    End Sub
    Public Overridable Sub LoadFrom(ds As DataSet, Index As Integer)
        LoadFrom(ds)
    End Sub
    Public Overridable Function LoadFrom(Filename As String) As DataSet
        Try
            ' ToDataSet supplies the table schema, and its rows are cleared so ReadXml fills empty
            ' tables instead of appending to the current values.
            Dim ds As DataSet = ToDataSet()
            For row As Integer = 0 To ds.Tables.Count - 1
                ds.Tables(row).Rows.Clear()
            Next

            ds.ReadXml(Filename)
            LoadFrom(ds)
            Return ds
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Sub SaveTo(Filename As String)
        Try
            ' Saves whatever state ToDataSet currently produces.
            Dim ds As DataSet = ToDataSet()
            ds.WriteXml(Filename)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
End Class

End Namespace
