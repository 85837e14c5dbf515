' Renders a legend as an HTML table of coloured swatches with descriptions. LegendViewer keeps a
' list of LegendItem entries keyed by the pair TypeID and StatusID. AddItem adds an entry only
' when its pair is new; otherwise the only change it can make to the existing entry is to make it
' visible. At render time GenerateLegendTable walks the list in order, skips hidden entries and
' lays each visible one out as two cells, starting a new row after every ColumnCount entries.
Imports System.Drawing
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.ComponentModel

Namespace Web
    ''' <summary>
    ''' ParseChildren(True) makes the tag's inner markup set properties, so nested items in page
    ''' markup fill Items rather than becoming child controls.
    ''' </summary>
    <ParseChildren(True), ToolboxData("<{0}:LegendViewer runat=server></{0}:LegendViewer>"), _
    DefaultProperty("Items")> _
    Public Class LegendViewer
        Inherits WebControl

#Region " Properties "
        ''' <summary>
        ''' Backing list for Items. The getter rebuilds it when Items has been set to Nothing, so
        ''' readers of Items always get a list.
        ''' </summary>
        Private _Legend = New List(Of LegendItem)
        ''' <summary>
        ''' This is the available slots
        ''' </summary>
        <PersistenceMode(PersistenceMode.InnerProperty), _
         DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
        Public Property Items() As List(Of LegendItem)
            Get

                If _Legend Is Nothing Then
                    _Legend = New List(Of LegendItem)
                End If

                Return _Legend
            End Get
            Set(ByVal value As List(Of LegendItem))
                _Legend = value
            End Set
        End Property

        Private _ColumnCount As Integer = 1
        ''' <summary>
        ''' Number of legend entries per table row. Each entry takes two cells, so a full row has
        ''' twice this many cells.
        ''' </summary>
        <DefaultValue(1)> _
        Public Property ColumnCount() As Integer
            Get
                Return _ColumnCount
            End Get
            Set(ByVal value As Integer)
                _ColumnCount = value
            End Set
        End Property

        Private _CssTable As String = ""
        <Category("Appearance")> _
        Public Property CssTable() As String
            Get
                Return _CssTable
            End Get
            Set(ByVal value As String)
                _CssTable = value
            End Set
        End Property
#End Region

        ''' <summary>
        ''' Linear search for the first entry whose TypeID and StatusID both match. When none
        ''' matches, it returns Nothing by default. With the flag set to False it instead returns a
        ''' new placeholder that is not added to the list, with empty text and a white colour.
        ''' </summary>
        Private Function GetLegend(ByVal TypeID As Int16, ByVal StatusID As Int16, Optional ByVal ReturnNothingIfNotFound As Boolean = True) As LegendItem
            For i As Integer = 0 To Items.Count - 1
                If Items(i).TypeID = TypeID AndAlso Items(i).StatusID = StatusID Then
                    Return Items(i)
                End If
            Next
            If ReturnNothingIfNotFound = True Then
                Return Nothing
            Else
                Return New LegendItem(TypeID, StatusID, "", Color.White)
            End If
        End Function

        ''' <summary>
        ''' Keeps at most one entry per TypeID and StatusID pair. The text and colour of a duplicate
        ''' are ignored. Its Visible value is copied only when it is -1, so a later hidden duplicate
        ''' never hides an entry that is already shown.
        ''' </summary>
        Public Sub AddItem(ByVal Item As LegendItem)
            Dim l As LegendItem

            l = GetLegend(Item.TypeID, Item.StatusID)
            If l Is Nothing Then
                Items.Add(Item)
            ElseIf Item.Visible = -1 Then
                'We found an existing Legend Item
                'and we just want to unhide it.
                l.Visible = -1
            End If
        End Sub


        Protected Overrides Sub RenderContents(ByVal writer As System.Web.UI.HtmlTextWriter)
            Dim table As Table = GenerateLegendTable()
            If table IsNot Nothing Then
                table.RenderControl(writer)
            End If
        End Sub


        ''' <summary>
        ''' ColIndex counts the entries placed in the current row. For example, with ColumnCount 3
        ''' and four visible entries, the first three fill row one and the fourth starts row two
        ''' with ColIndex 1. The trailing filler cell then spans (3 - 1) * 2 = 4 cells, so both rows
        ''' are six cells wide.
        ''' </summary>
        Protected Function GenerateLegendTable() As Table
            Dim Tbl As New Table
            Tbl.CellPadding = 2
            Tbl.CellSpacing = 0
            Tbl.GridLines = GridLines.Both
            Tbl.CssClass = _CssTable

            With Tbl
                Dim Row As TableRow
                Dim Cell As TableCell
                Dim i, ColIndex As Integer

                ColIndex = 0
                Row = New TableRow
                .Rows.Add(Row)
                For i = 0 To Items.Count - 1
                    ' Visible is an Int16, so comparing it with False tests for 0. Entries made by
                    ' the constructors stay out of the table until Visible is set to a non-zero
                    ' value.
                    If Items(i).Visible = False Then Continue For

                    ColIndex += 1
                    ' A new row is opened only when an entry is about to be placed, so no empty
                    ' trailing row is created.
                    If ColIndex > ColumnCount Then
                        Row = New TableRow
                        .Rows.Add(Row)
                        ColIndex = 1
                    End If

                    Cell = New TableCell
                    Cell.HorizontalAlign = HorizontalAlign.Center
                    Cell.VerticalAlign = VerticalAlign.Middle
                    Cell.Width = New Unit(20, UnitType.Pixel)
                    With Cell
                        Dim Img As New System.Web.UI.WebControls.Image()
                        ' The swatch URL is the colour's Name plus a handler suffix, relative to
                        ' the page. A named colour such as White gives "White.color.ashx", while a
                        ' colour built from ARGB values uses its hex form as the name.
                        Img.ImageUrl = Items(i).Color.Name & ".color.ashx"
                        Img.Width = New Unit(10, UnitType.Pixel)
                        Img.Height = New Unit(10, UnitType.Pixel)
                        .Controls.Add(Img)
                    End With
                    Row.Cells.Add(Cell)

                    Cell = New TableCell
                    Cell.Text = Items(i).Description
                    Row.Cells.Add(Cell)
                Next
                ' Pads the last row to full width. With no visible entries ColIndex is still 0, so
                ' the single row gets one filler cell spanning ColumnCount * 2 columns.
                If ColIndex < ColumnCount Then
                    Cell = New TableCell
                    Cell.ColumnSpan = (ColumnCount - ColIndex) * 2
                    Cell.Text = "&nbsp;"
                    Row.Cells.Add(Cell)
                End If
            End With
            Return Tbl

        End Function
    End Class

#Region " Legend Item Class "
    ''' <summary>
    ''' ExpandableObjectConverter lets a designer's property grid expand an item's properties, and
    ''' NotifyParentProperty reports changes to them back to the owning control.
    ''' </summary>
    <Serializable(), TypeConverter(GetType(ComponentModel.ExpandableObjectConverter))> _
    Public Class LegendItem

#Region " Properties "

        ''' <summary>
        ''' Description / name of legend item
        ''' </summary>
        Private _Description As String
        <Description("Description / Text for the Legend item")> _
        <NotifyParentProperty(True)> _
        <Category("Behavior")> _
        <DefaultValue("")> _
        Public Property Description() As String
            Get
                Return _Description
            End Get
            Set(ByVal value As String)
                _Description = value
            End Set
        End Property

        Private _TypeID As Int16
        <Description("Type ID of the legend item")> _
        <NotifyParentProperty(True)> _
        <Category("Behavior")> _
        <DefaultValue(-1)> _
        Public Property TypeID() As Int16
            Get
                Return _TypeID
            End Get
            Set(ByVal value As Int16)
                _TypeID = value
            End Set
        End Property

        Private _StatusID As Int16
        <Description("Status ID of the legend item")> _
        <NotifyParentProperty(True)> _
        <Category("Behavior")> _
        <DefaultValue(-1)> _
        Public Property StatusID() As Int16
            Get
                Return _StatusID
            End Get
            Set(ByVal value As Int16)
                _StatusID = value
            End Set
        End Property

        Private _Color As Drawing.Color
        <Description("Color of the legend item")> _
        <NotifyParentProperty(True)> _
        <Category("Behavior")> _
        Public Property Color() As Drawing.Color
            Get
                Return _Color
            End Get
            Set(ByVal value As Drawing.Color)
                _Color = value
            End Set
        End Property

        ''' <summary>
        ''' The value is stored as a Boolean but exposed as an Int16 in VB numeric form. The getter
        ''' yields -1 for True and 0 for False, and the setter treats any non-zero value as True, so
        ''' setting 1 reads back as -1.
        ''' </summary>
        Private _Visible As Boolean
        <Description("Indicates if the legend item should be displayed")> _
        <NotifyParentProperty(True)> _
        <Category("Behavior")> _
        <DefaultValue(False)> _
        Public Property Visible() As Int16
            Get
                Return CShort(_Visible)
            End Get
            Set(ByVal value As Int16)
                _Visible = CBool(value)
            End Set
        End Property
#End Region


        ''' <summary>
        ''' Parameterless constructor used when items are created from markup or a designer. It sets
        ''' both IDs to -1, empty text and white.
        ''' </summary>
        Public Sub New()
            Me.New(-1, -1, "", Color.White)
        End Sub

        Public Sub New(ByVal mTypeID As Int16, ByVal mStatusID As Int16, ByVal Text As String, ByVal mColor As Drawing.Color)
            TypeID = mTypeID
            StatusID = mStatusID
            Description = Text
            Color = mColor
            ' Every new item starts hidden. The Boolean False becomes 0 on the way in, and the
            ' setter turns it back into False.
            Visible = False
        End Sub
    End Class
#End Region
End Namespace
