' Defines serializable containers for manager-style forms: a request naming the form, the user and
' the components to fetch, the form data holding filter fields and a column layout, and the layout
' itself. TableColumnLayout keys columns by FieldName through LCStringEqualityComparer, so adding
' a second column whose field name the comparer treats as equal throws. Its Add overloads build
' PRListViewColumn objects with fixed defaults before storing them.
Imports BrareNex.Libraries
Imports BrareNex.SharedControls.FilterEngines
Imports BrareNex.SharedControls.ListViews

Namespace ManagerForms

    <Serializable()> Public Class TableColumnLayout
        Inherits System.Collections.ObjectModel.KeyedCollection(Of String, PRListViewColumn)

        Public Property PrimaryKey As BrareNex.Libraries.DataFieldBase
        Public TableNo As Integer

        ''' <summary>
        ''' The key is read when a column is added, so changing a column's FieldName afterwards
        ''' leaves key lookups pointing at the old name.
        ''' </summary>
        Protected Overrides Function GetKeyForItem(ByVal item As SharedControls.ListViews.PRListViewColumn) As String
            Return item.FieldName
        End Function

        Public Sub New(Optional ByVal mTableNo As Integer = -1)
            MyBase.New(New LCStringEqualityComparer)
            ' Each new layout assumes an integer field named ID as its primary key until a caller
            ' replaces it.
            PrimaryKey = New DataFieldBase("ID", SqlDbType.Int, Nothing, True)
            TableNo = mTableNo
        End Sub

        ''' <summary>
        ''' Copies the field's data and display settings, but the new column is always visible, 100
        ''' wide and top-left aligned, whatever the field held.
        ''' </summary>
        Shadows Sub Add(ByVal Fld As DataField)
            Dim Col As New PRListViewColumn(Fld.Text, Fld.FieldName, Fld.DataType, 0)
            Col.DisplayFormat = Fld.DisplayFormat
            Col.DefaultValue = Fld.DefaultValue
            Col.AllowNull = Fld.AllowNull
            Col.ID = Fld.ID
            Col.NullValueText = Fld.NullValueText
            Col.Tag = Fld.Tag
            Col.Updatable = Fld.Updatable
            Col.Value = Fld.Value
            Col.Visible = True
            Col.Width = 100
            Col.Align = System.Drawing.ContentAlignment.TopLeft
            MyBase.Add(Col)
        End Sub

        Shadows Sub Add(ByVal Col As PRListViewColumn)
            MyBase.Add(Col)
        End Sub

        ''' <summary>
        ''' Returns the stored column so the caller can adjust it further.
        ''' </summary>
        Shadows Function Add(ByVal Text As String, ByVal FieldName As String, Optional ByVal DataType As System.Data.SqlDbType = SqlDbType.VarChar, Optional ByVal NullText As String = "", Optional ByVal Format As String = "") As PRListViewColumn
            Dim Col As New PRListViewColumn(Text, FieldName, DataType, 100)
            Col.NullValueText = NullText
            Col.DisplayFormat = Format
            Col.Align = System.Drawing.ContentAlignment.TopLeft
            Me.Add(Col)
            Return Col
        End Function

        ''' <summary>
        ''' Get\Set whether all columns are the exact same width
        ''' </summary>
        Public Property AutoSize() As Boolean
            Get
                ' True when every column matches the first column's width, and True for an empty
                ' layout. Example: widths 100, 100, 80 give False.
                Dim DefWidth As Integer = 0
                If Me.Count > 0 Then DefWidth = Me(0).Width
                For idx As Integer = 0 To Me.Count - 1
                    If Me(idx).Width <> DefWidth Then Return False
                Next
                Return True
            End Get
            Set(value As Boolean)
                ' Setting False changes nothing, and setting True resets every width to 100.
                If Not value Then Return
                For idx As Integer = 0 To Me.Count - 1
                    Me(idx).Width = 100
                Next
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Provides a container for storing data that is read from a db, for a manager style form.
    ''' </summary>
    <Serializable()> Public Class ManagerFormDataRequest

        Public ManagerFormID As Integer
        Public RetrieveWhat As SharedControls.ManagerForms.ManagerFormComponentEnum
        Public UserID As Integer
        Public LocalCacheSummary As Libraries.Caching.CacheSummary

        Public Sub New(ByVal FormID As Integer,
                       ByVal mRetrieveWhat As SharedControls.ManagerForms.ManagerFormComponentEnum,
                       ByVal mUserID As Integer)
            ManagerFormID = FormID
            RetrieveWhat = mRetrieveWhat
            UserID = mUserID
            ' The cache summary is created here, so it is not Nothing after construction.
            LocalCacheSummary = New Libraries.Caching.CacheSummary
        End Sub

        Public Property LookupRequests As IEnumerable(Of BrareNex.Common.Transport.LookupRequest) = Nothing

    End Class


    ''' <summary>
    ''' Provides a container for storing data that a manager form uses.
    ''' </summary>
    <Serializable()> Public Class ManagerFormData
        Inherits BrareNex.Common.ManagerForms.ManagerFormData

        Public Sub New()

        End Sub

        ''' <summary>
        ''' Sets only the inherited ManagerFormID, and FilterFields and TableColumns stay Nothing
        ''' until assigned.
        ''' </summary>
        Public Sub New(ByVal FormID As Integer)
            ManagerFormID = FormID
        End Sub

        Public Property FilterFields As FilterFieldCollection = Nothing
        Public Property TableColumns As TableColumnLayout = Nothing

    End Class


End Namespace
