Namespace TransportObjects
''' <summary>
''' Marked Serializable because ToCompressibleObject stores the whole instance, including both
''' entities and LookupData, inside a CompressibleObject.
''' </summary>
<Serializable()> _
Public Class TransportableObjectBase(Of T)
    Implements ITransportableObject

    Private _EntityObj As T
    ''' <summary>
    ''' Has the same type T as EntityObj.
    ''' </summary>
    Private _ParentEntityObj As T
    Private _LookupData As DataSet

    Public Property EntityObj As T
        Get
            Return _EntityObj
        End Get
        Set(ByVal value As T)
            _EntityObj = value
        End Set
    End Property
    Public Property ParentEntityObj As T
        Get
            Return _ParentEntityObj
        End Get
        Set(ByVal value As T)
            _ParentEntityObj = value
        End Set
    End Property
    Public Property LookupData As DataSet Implements ITransportableObject.LookupData
        Get
            Return _LookupData
        End Get
        Set(ByVal value As DataSet)
            _LookupData = value
        End Set
    End Property

    ''' <summary>
    ''' LookupData is not set here and stays Nothing until it is assigned.
    ''' </summary>
    Public Sub New(Optional ByVal Obj As T = Nothing, Optional ByVal ParentObj As T = Nothing)
        EntityObj = Obj
        ParentEntityObj = ParentObj
    End Sub

    Public Function ToCompressibleObject(Optional ByVal Compress As Boolean = True) As CompressibleObject(Of TransportableObjectBase(Of T))
        ' With Compress true, the wrapper's constructor compresses this instance at once, so later
        ' changes to it are not seen through GetValue.
        Return New CompressibleObject(Of TransportableObjectBase(Of T))(Me, Compress)
    End Function
End Class
End Namespace
