' Describes one list-view column as a data field plus a key, width, visibility and alignment, and
' copies those settings onto a grid column once one is bound. Assigning C1Col binds the column.
' RefreshControl then pushes the name, data type, alignment, format, visibility and caption to the
' grid column, and the width is written separately. Each shadowed property setter calls
' RefreshControl, so changes made after binding reach the grid at once. An unbound column only
' holds its values until it is bound. Once bound, Width and Index are read from the grid column
' instead of the stored fields.
Imports System.ComponentModel
Imports BrareNex.Common.Extensions

Namespace ListViews
    <Serializable()>
    Public Class PRListViewColumn
        Inherits Libraries.DataField
        Implements ICloneable

        ''' <summary>
        ''' Alternate name that the collection's string lookups match alongside FieldName.
        ''' </summary>
        Private _Key As String
        ''' <summary>
        ''' Width kept while unbound and pushed on binding; once bound, the Width getter reports the
        ''' grid column's width instead.
        ''' </summary>
        Private _Width As Integer
        Private _Visible As Boolean
        Private _Align As ContentAlignment = ContentAlignment.TopLeft

        ''' <summary>
        ''' Position reported while unbound; -1 means setIndex has not been called.
        ''' </summary>
        Private _Index As Integer = -1

        ''' <summary>
        ''' Not serialized, so a deserialized column is unbound until C1Col is assigned again.
        ''' </summary>
        <NonSerialized()> Private _C1Col As C1.Win.C1FlexGrid.Column

        ''' <summary>
        ''' Assigning a grid column pushes every setting onto it; width is written after
        ''' RefreshControl because RefreshControl does not touch width. Assigning Nothing only
        ''' detaches this object and leaves the grid column's settings as they are, which is how the
        ''' collection unbinds a replaced column.
        ''' </summary>
        Friend Property C1Col() As C1.Win.C1FlexGrid.Column
            Get
                Return _C1Col
            End Get
            Set(ByVal Value As C1.Win.C1FlexGrid.Column)
                _C1Col = Value
                RefreshControl()
                If _C1Col IsNot Nothing Then _C1Col.Width = _Width
            End Set
        End Property

        ''' <summary>
        ''' Defaults are empty key, visible, width 100 and unbound; TopLeft alignment and index -1
        ''' come from the field initializers.
        ''' </summary>
        Public Sub New()
            _Key = ""
            _Visible = True
            _Width = 100
            _C1Col = Nothing
        End Sub

        ''' <summary>
        ''' Sets the base properties directly rather than through the shadowed setters, which is
        ''' enough because a new object is unbound and has nothing to refresh.
        ''' </summary>
        Public Sub New(ByVal mText As String, Optional ByVal mFieldName As String = "", Optional ByVal mDataType As Data.SqlDbType = SqlDbType.VarChar, Optional ByVal mWidth As Integer = 100)
            Me.New()
            MyBase.Text = mText
            MyBase.FieldName = mFieldName
            MyBase.DataType = mDataType
            _Width = mWidth
        End Sub

        ''' <summary>
        ''' Stores the grid column without going through the C1Col setter, so this object's defaults
        ''' are not pushed onto the existing grid column.
        ''' </summary>
        Friend Sub New(ByVal Col As C1.Win.C1FlexGrid.Column)
            Me.New()
            _C1Col = Col
        End Sub


        ''' <summary>
        ''' Builds the other column type from ToFieldNew and carries only the alignment across; key,
        ''' width and visibility are not copied.
        ''' </summary>
        Public Function ToColumnNew() As Common.ManagerForms.Column
            Dim oCol As New Common.ManagerForms.Column(ToFieldNew)
            oCol.Align = Align
            Return oCol
        End Function


        Public Property Key() As String
            Get
                Return _Key
            End Get
            Set(ByVal Value As String)
                _Key = Value
            End Set
        End Property

        <DefaultValue("")> _
        Public Shadows Property Text() As String
            Get
                Return MyBase.Text
            End Get
            Set(ByVal Value As String)
                MyBase.Text = Value
                RefreshControl()
            End Set
        End Property

        <DefaultValue("")> _
        Public Shadows Property FieldName() As String
            Get
                Return MyBase.FieldName
            End Get
            Set(ByVal Value As String)
                MyBase.FieldName = Value
                RefreshControl()
            End Set
        End Property

        <DefaultValue("")> _
        Public Shadows Property DisplayFormat() As String
            Get
                Return MyBase.DisplayFormat
            End Get
            Set(ByVal Value As String)
                MyBase.DisplayFormat = Value
                RefreshControl()
            End Set
        End Property

        <DefaultValue(GetType(Data.SqlDbType), "SqlDbType.VarChar")> _
        Public Shadows Property DataType() As Data.SqlDbType
            Get
                Return MyBase.DataType
            End Get
            Set(ByVal Value As Data.SqlDbType)
                MyBase.DataType = Value
                RefreshControl()
            End Set
        End Property

        ''' <summary>
        ''' Converts between SqlDbType and a .NET type through the Common extension methods, with
        ''' SqlDbType.Variant passed as the argument to ToSqlDbType.
        ''' </summary>
        Public Shadows Property DataType_AsType() As System.Type
            Get
                Return MyBase.DataType.ToSystemType
            End Get
            Set(ByVal Value As System.Type)
                MyBase.DataType = Value.ToSqlDbType(SqlDbType.Variant)
                RefreshControl()
            End Set
        End Property

        <DefaultValue(True)> _
        Public Property Visible() As Boolean
            Get
                Return _Visible
            End Get
            Set(ByVal Value As Boolean)
                _Visible = Value
                RefreshControl()
            End Set
        End Property

        <DefaultValue(100)> _
        Public Property Width() As Integer
            Get
                ' A bound column reports the grid's live width, which can differ from _Width after
                ' a user resize. Only the Width setter and binding write _Width back to the grid.
                If _C1Col IsNot Nothing Then
                    Return _C1Col.Width
                Else
                    Return _Width
                End If
            End Get
            Set(ByVal Value As Integer)
                ' Stores the value, refreshes the other settings, then writes the width to the
                ' grid explicitly, since RefreshControl leaves width alone.
                _Width = Value
                RefreshControl()
                If _C1Col IsNot Nothing Then _C1Col.Width = _Width
            End Set
        End Property

        <DefaultValue(GetType(ContentAlignment), "ContentAlignment.TopLeft")> _
        Public Property Align() As ContentAlignment
            Get
                Return _Align
            End Get
            Set(ByVal Value As ContentAlignment)
                _Align = Value
                RefreshControl()
            End Set
        End Property

        ''' <summary>
        ''' A bound column reports its grid index, which counts the reserved first grid column:
        ''' collection index 0 is grid column 1, so Index returns 1. An unbound column reports the
        ''' setIndex value, or -1.
        ''' </summary>
        Public ReadOnly Property Index() As Integer
            Get
                If _C1Col IsNot Nothing Then
                    Return _C1Col.Index
                Else
                    Return _Index
                End If
            End Get
        End Property

        Friend Sub setIndex(ByVal newIndex As Integer)
            _Index = newIndex
        End Sub


        ''' <summary>
        ''' Returns without doing anything while unbound. The grid column's Name is taken from
        ''' FieldName, not Key.
        ''' </summary>
        Private Sub RefreshControl()
            If _C1Col Is Nothing Then Exit Sub
            With _C1Col
                .Name = MyBase.FieldName
                .DataType = MyBase.DataType_AsType
                .TextAlign = ContentAlignment2C1Alignment(_Align)
                .Format = MyBase.DisplayFormat
                .Visible = _Visible
                .Caption = MyBase.Text
            End With
        End Sub

        ''' <summary>
        ''' CopyFrom copies the base field state. Width is read through the getter, so cloning a
        ''' bound column captures the grid's current width. The clone stays unbound, so the setters
        ''' called here do not touch any grid.
        ''' </summary>
        Public Overrides Function Clone() As Object Implements ICloneable.Clone
            Dim col As New PRListViewColumn
            col.CopyFrom(Me)
            col.Key = _Key
            col.Visible = Visible
            col.Width = Width
            col.Align = Align
            Return col
        End Function

        ''' <summary>
        ''' Maps each of the nine ContentAlignment values to the grid enum, whose names put the
        ''' horizontal part first: TopRight becomes RightTop. Any other value falls back to
        ''' LeftCenter.
        ''' </summary>
        Private Function ContentAlignment2C1Alignment(ByVal _Align As ContentAlignment) As C1.Win.C1FlexGrid.TextAlignEnum
            Dim ret As C1.Win.C1FlexGrid.TextAlignEnum = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter

            Select Case _Align
                Case ContentAlignment.BottomCenter : ret = C1.Win.C1FlexGrid.TextAlignEnum.CenterBottom
                Case ContentAlignment.BottomLeft : ret = C1.Win.C1FlexGrid.TextAlignEnum.LeftBottom
                Case ContentAlignment.BottomRight : ret = C1.Win.C1FlexGrid.TextAlignEnum.RightBottom
                Case ContentAlignment.MiddleCenter : ret = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
                Case ContentAlignment.MiddleLeft : ret = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
                Case ContentAlignment.MiddleRight : ret = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter
                Case ContentAlignment.TopCenter : ret = C1.Win.C1FlexGrid.TextAlignEnum.CenterTop
                Case ContentAlignment.TopLeft : ret = C1.Win.C1FlexGrid.TextAlignEnum.LeftTop
                Case ContentAlignment.TopRight : ret = C1.Win.C1FlexGrid.TextAlignEnum.RightTop
            End Select

            Return ret
        End Function

    End Class
End Namespace
