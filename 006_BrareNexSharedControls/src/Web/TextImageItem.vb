' Renders a clickable item made of an image and a text caption, laid out in a small table
' according to TextImageRelation. Each property keeps its value both in a private field and in
' ViewState under its own key, and the getter prefers ViewState, so the field is returned only
' while that key is unset. On Load the control rebuilds its child table from the current property
' values: with a NavigateUrl both parts become hyperlinks, otherwise an ImageButton and a
' LinkButton whose Click and Command events are re-raised as this control's own, with the control
' as sender.
Imports System.ComponentModel
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports BrareNex.Libraries
Imports System.Web

Namespace Web

<DefaultProperty("Text"), ToolboxData("<{0}:TextImageItem runat=server></{0}:TextImageItem>")> _
Public Class TextImageItem
    Inherits WebControl

    ''' <summary>
    ''' Raised only from the inner ImageButton or LinkButton, so neither event fires when
    ''' NavigateUrl is set and both parts are hyperlinks.
    ''' </summary>
    Public Event Click(sender As Object, e As EventArgs)
    Public Event Command(sender As Object, e As CommandEventArgs)

#Region "Backing Store"
    ''' <summary>
    ''' The initializers are the values a getter reports before its property is ever assigned, since
    ''' ViewState starts without these keys.
    ''' </summary>
    Private _Text As String = ""
    Private _ImageUrl As String = ""
    Private _NavigateUrl As String = ""
    Private _ImageSize As Integer = 48
    Private _HelpText As String = ""
    Private _Tooltip As String = ""
    Private _Target As String = ""
    Private _Enabled As Boolean = True
    ''' <summary>
    ''' Not initialized, so it holds the enum's zero value until assigned.
    ''' </summary>
    Private _TextImageRelation As TextImageRelation
    Private _CommandName As String = ""
    Private _CommandArgument As String = ""
    Private _OnClientClick As String = ""
#End Region

#Region "Addtional Properties"
    <Category("Appearance")> <Bindable(True)>
    <Localizable(True)> _
    <DefaultValue("")> _
    Public Property Text() As String
        Get
            If ViewState("Text") IsNot Nothing Then
                Return ViewState("Text").ToString
            End If
            Return _Text
        End Get
        Set(value As String)
            _Text = value
            ' Writing ViewState as well lets the value persist across postbacks once the control
            ' is tracking view state.
            ViewState("Text") = value
        End Set
    End Property

    <Category("Appearance")> <Bindable(True)> _
    <Localizable(True)> _
    <DefaultValue("")> _
 Public Property HelpText() As String
        Get
            If ViewState("HelpText") IsNot Nothing Then
                Return ViewState("HelpText").ToString
            End If
            Return _HelpText
        End Get
        Set(value As String)
            _HelpText = value
            ViewState("HelpText") = value
        End Set
    End Property

    <Category("Appearance")> <Bindable(True)> _
    <DefaultValue("")> _
    Public Property ImageUrl() As String
        Get
            If ViewState("ImageUrl") IsNot Nothing Then
                Return ViewState("ImageUrl").ToString
            End If
            Return _ImageUrl
        End Get
        Set(value As String)
            _ImageUrl = value
            ViewState("ImageUrl") = value
        End Set
    End Property

    <Category("Appearance")> <Bindable(True)>
    <DefaultValue(48)> _
    Public Property ImageSize() As Integer
        Get
            If ViewState("ImageSize") IsNot Nothing Then
                ' Val parses the stored value and the Double result narrows to Integer on return.
                Return Val(ViewState("ImageSize"))
            End If
            Return _ImageSize
        End Get
        Set(value As Integer)
            _ImageSize = value
            ViewState("ImageSize") = value
        End Set
    End Property


    <Category("Enabled")> <Bindable(True)> _
    <DefaultValue(True)>
    Public Overrides Property Enabled() As Boolean
        Get
            If ViewState("Enabled") IsNot Nothing Then
                Return Not Val(ViewState("Enabled")) = 0
            End If
            Return _Enabled
        End Get
        Set(value As Boolean)
            _Enabled = value
            ' Keeps the base WebControl's Enabled in step with this override.
            MyBase.Enabled = value
            ViewState("Enabled") = value
        End Set
    End Property

    <Category("Behaviour")> <Bindable(True)> _
    <DefaultValue("")> _
    Public Property NavigateUrl() As String
        Get
            If ViewState("NavigateUrl") IsNot Nothing Then
                Return ViewState("NavigateUrl").ToString
            End If
            Return _NavigateUrl
        End Get
        Set(value As String)
            _NavigateUrl = value
            ViewState("NavigateUrl") = value
        End Set
    End Property


    <Category("Behaviour")> <Bindable(True)> _
    <DefaultValue("")> _
    Public Property Target() As String
        Get
            If ViewState("Target") IsNot Nothing Then
                Return ViewState("Target").ToString
            End If
            Return _Target
        End Get
        Set(value As String)
            _Target = value
            ViewState("Target") = value
        End Set
    End Property

    <Category("Appearance")> <Bindable(True)> _
    <DefaultValue("")> _
    Public Overrides Property ToolTip() As String
        Get
            If ViewState("Tooltip") IsNot Nothing Then
                ' Returned without ToString; the stored value is the String passed to the setter.
                Return ViewState("Tooltip")
            End If
            Return _Tooltip
        End Get
        Set(value As String)
            _Tooltip = value
            ViewState("Tooltip") = value
        End Set
    End Property


    <Category("Appearance")> <Bindable(True)>
    <DefaultValue(1)>
    <Localizable(True)> _
    Public Property TextImageRelation() As TextImageRelation
        Get
            If ViewState("TextImageRelation") IsNot Nothing Then
                ' Stored as a Byte and converted back to the enum on read, so any value assigned
                ' here must fit in a byte or the setter's conversion fails.
                Return CType(ViewState("TextImageRelation"), Byte)
            End If
            Return _TextImageRelation
        End Get
        Set(value As TextImageRelation)
            _TextImageRelation = value
            ViewState("TextImageRelation") = CType(value, Byte)
        End Set
    End Property

    <Category("Behaviour")> <Bindable(True)> _
    <DefaultValue("")> _
    <Localizable(True)> _
    Public Property CommandName() As String
        Get
            If ViewState("CommandName") IsNot Nothing Then
                Return ViewState("CommandName").ToString
            End If
            Return _CommandName
        End Get
        Set(value As String)
            _CommandName = value
            ViewState("CommandName") = value
        End Set
    End Property

    <Category("Behaviour")> <Bindable(True)> _
    <DefaultValue("")> _
    <Localizable(True)> _
    Public Property CommandArgument() As String
        Get
            If ViewState("CommandArgument") IsNot Nothing Then
                Return ViewState("CommandArgument").ToString
            End If
            Return _CommandArgument
        End Get
        Set(value As String)
            _CommandArgument = value
            ViewState("CommandArgument") = value
        End Set
    End Property

    <Category("Behaviour")> <Bindable(True)> _
    <DefaultValue("")> _
    <Localizable(True)> _
    Public Property OnClientClick() As String
        Get
            If ViewState("OnClientClick") IsNot Nothing Then
                Return ViewState("OnClientClick").ToString
            End If
            Return _OnClientClick
        End Get
        Set(value As String)
            _OnClientClick = value
            ViewState("OnClientClick") = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Re-raises with Me as sender so handlers see this item rather than the inner button that was
    ''' clicked.
    ''' </summary>
    Private Sub Raise_Click(sender As Object, e As EventArgs)
        RaiseEvent Click(Me, e)
    End Sub

    Private Sub Raise_Command(sender As Object, e As CommandEventArgs)
        RaiseEvent Command(Me, e)
    End Sub

    ''' <summary>
    ''' Rebuilding in Load, before postback events are raised, recreates the inner buttons with the
    ''' same IDs and handlers so their Click and Command events can still be delivered and
    ''' forwarded.
    ''' </summary>
    Private Sub TextImageItem_Load(sender As Object, e As EventArgs) Handles Me.Load
        EnsureID()
        Dim tblMain = New Table
        With tblMain
            .CellPadding = 2
            .CellSpacing = 1
            ' Child IDs are prefixed with this control's ID because WebControl is not a naming
            ' container. An item without an ID is given an automatic one above, so the children
            ' of several items in one container stay distinct.
            .ID = Me.ID & "_TextImageItem_Table"
            .BorderStyle = BorderStyle.None
            .BorderWidth = New Unit(0, UnitType.Pixel)
        End With

        Dim tcImage = New TableCell
        With tcImage
            .HorizontalAlign = HorizontalAlign.Center
            .VerticalAlign = VerticalAlign.Middle
            .ID = Me.ID & "_tcImage"
            ' A non-blank NavigateUrl makes the image a plain hyperlink; ImageSize never sizes the
            ' image itself, only the cell width set below.
            If Not NavigateUrl.Trim = "" Then
                .Controls.Add(New HyperLink With {.ImageUrl = ImageUrl, _
                                                            .ID = Me.ID & "_imgItem", _
                                                            .ToolTip = ToolTip, _
                                                            .NavigateUrl = NavigateUrl, _
                                                            .Target = Target, _
                                                            .Enabled = Enabled})
            Else
                ' Without a URL the image posts back; OnClientClick is copied here even when
                ' blank, unlike on the text button below.
                Dim btnItem = New ImageButton With {.CommandName = CommandName, _
                                                    .CommandArgument = CommandArgument, _
                                                    .OnClientClick = OnClientClick, _
                                                    .ImageUrl = ImageUrl, _
                                                    .ToolTip = ToolTip, _
                                                    .ID = Me.ID & "_btnImage", _
                                                    .Enabled = Enabled}
                With btnItem
                    AddHandler .Click, AddressOf Raise_Click
                    AddHandler .Command, AddressOf Raise_Command
                End With
                .Controls.Add(btnItem)
            End If
            ' Side-by-side layouts fix the image cell at ImageSize plus 2 pixels, for example 50
            ' px for the default 48; stacked layouts leave the width unset.
            Select Case TextImageRelation
                Case TextImageRelation.ImageBeforeText, TextImageRelation.TextBeforeImage
                    .Width = New Unit(ImageSize + 2, UnitType.Pixel)
            End Select
        End With

        ' Built after the image cell, but its final position comes from TextImageRelation below.
        Dim tcText As New TableCell
        With tcText
            .VerticalAlign = VerticalAlign.Middle
            .HorizontalAlign = HorizontalAlign.Center
            .ID = Me.ID & "_tcText"
            ' A disabled item shows its caption as a gray label with no link or postback, while
            ' the image part above stays a disabled hyperlink or button.
            If Enabled = False Then
                .ForeColor = Color.Gray
                .Controls.Add(New Label With {.ID = Me.ID & "_lblText", _
                                                .ToolTip = ToolTip, _
                                                .Text = Text, _
                                                .ForeColor = Color.DarkGray})
            Else
                ' With a URL the caption links to the same target as the image, so both parts lead
                ' to one place.
                If Not NavigateUrl.Trim = "" Then
                    .Controls.Add(New HyperLink With {.ID = Me.ID & "_lnkText", _
                                                      .ToolTip = ToolTip, _
                                                      .Text = Text, _
                                                      .NavigateUrl = NavigateUrl, _
                                                      .Target = Target, _
                                                      .Enabled = Enabled})
                Else
                    ' Without a URL the caption posts back through a LinkButton carrying the same
                    ' command name and argument as the image button, so either part raises
                    ' identical Command events.
                    Dim btnText = New LinkButton With {.ID = Me.ID & "_btnText", _
                                                        .Text = Text, _
                                                       .ToolTip = ToolTip, _
                                                       .CommandName = CommandName, _
                                                       .CommandArgument = CommandArgument, _
                                                       .Enabled = Enabled}
                    With btnText
                        ' Only assigned when non-blank, leaving the LinkButton's own default
                        ' otherwise.
                        If Not OnClientClick.Trim = "" Then
                            .OnClientClick = OnClientClick
                        End If
                        ' Added before its handlers are wired; the order does not matter because
                        ' the events fire later in the request.
                        tcText.Controls.Add(btnText)
                        AddHandler .Click, AddressOf Raise_Click
                        AddHandler .Command, AddressOf Raise_Command
                    End With
                End If
            End If
            ' Help text appears only in side-by-side layouts, on a new line under the caption, and
            ' left-aligns the text cell; it goes in as markup through the label's Text.
            Select Case TextImageRelation
                Case TextImageRelation.ImageBeforeText, TextImageRelation.TextBeforeImage
                    If Not HelpText.Trim = "" Then
                        .Controls.Add(New Label With {.Text = "<br />" + HelpText.Trim, _
                                                       .ID = Me.ID & "_lblHelpText"})
                        .HorizontalAlign = HorizontalAlign.Left
                    End If
            End Select

        End With

        ' TextAboveImage stacks text over image in two rows; the two side-by-side cases put both
        ' cells in one row in the named order; any other value stacks image over text.
        Select Case TextImageRelation
            Case TextImageRelation.TextAboveImage
                tblMain.Rows.Add(NewRow(tcText))
                tblMain.Rows.Add(NewRow(tcImage))
            Case TextImageRelation.ImageBeforeText
                tblMain.Rows.Add(NewRow(tcImage, tcText))
            Case TextImageRelation.TextBeforeImage
                tblMain.Rows.Add(NewRow(tcText, tcImage))
            Case Else
                tblMain.Rows.Add(NewRow(tcImage))
                tblMain.Rows.Add(NewRow(tcText))
        End Select
        ' Clearing first leaves the new table as the only child, discarding any controls added to
        ' the item before Load.
        Me.Controls.Clear()
        Me.Controls.Add(tblMain)
    End Sub

    ''' <summary>
    ''' Wraps the given cells in a new row in argument order, which fixes their left-to-right order.
    ''' </summary>
    Private Shared Function NewRow(ByVal ParamArray Cells() As TableCell) As TableRow
        Dim Row As New TableRow
        Row.Cells.AddRange(Cells)
        Return Row
    End Function

End Class
End Namespace
