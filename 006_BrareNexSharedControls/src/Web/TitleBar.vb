' Renders a full-width title strip: an optional image on the left and a caption that is a
' hyperlink when NavigateUrl is set and a plain label otherwise. Properties keep a private field
' mirrored into ViewState, with ViewState read first. The inner table is created fresh in
' RenderContents and written straight to the output, never joining the control tree, so its
' children hold no view state or events of their own.
Imports System.ComponentModel
Imports System.Web.UI
Imports System.Web.UI.WebControls
Namespace Web

<DefaultProperty("Text"), ToolboxData("<{0}:TitleBar runat=server></{0}:TitleBar>")> _
Public Class TitleBar
    Inherits WebControl

#Region "Backing Store"
    Private _Text As String = ""
    Private _ImageUrl As String = ""
    Private _NavigateUrl As String = ""
    ''' <summary>
    ''' Left as the default Unit until set; its Value and Type feed the image cell width.
    ''' </summary>
    Private _ImageSize As Unit
    Private _Tooltip As String = ""
    Private _HyperlinkSkinID As String = ""
#End Region

#Region "Addtional Properties"

    <Category("Appearance")> <Bindable(True)> _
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
            ViewState("Text") = value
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

    <Category("Appearance")> <Bindable(True)> _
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

    <Category("Appearance")> <Bindable(True)> _
    <DefaultValue("")> _
    Public Property HyperlinkSkinID() As String
        Get
            If ViewState("HyperlinkSkinID") IsNot Nothing Then
                Return ViewState("HyperlinkSkinID").ToString
            End If
            Return _HyperlinkSkinID
        End Get
        Set(value As String)
            _HyperlinkSkinID = value
            ViewState("HyperlinkSkinID") = value
        End Set
    End Property


    <Category("Appearance")> <Bindable(True)> _
    <DefaultValue("")> _
    Public Property ImageSize() As Unit
        Get
            If ViewState("ImageSize") IsNot Nothing Then
                Return ViewState("ImageSize")
            End If
            Return _ImageSize
        End Get
        Set(value As Unit)
            _ImageSize = value
            ViewState("ImageSize") = value
        End Set
    End Property

    <Category("Appearance")> <Bindable(True)> _
    <DefaultValue("")> _
    Public Overrides Property ToolTip() As String
        Get
            If ViewState("Tooltip") IsNot Nothing Then
                Return ViewState("Tooltip")
            End If
            Return _Tooltip
        End Get
        Set(value As String)
            _Tooltip = value
            ViewState("Tooltip") = value
        End Set
    End Property

#End Region


    ''' <summary>
    ''' WebControl.Render writes this control's outer tag around whatever is written here, so the
    ''' table ends up inside it.
    ''' </summary>
    Protected Overrides Sub RenderContents(writer As HtmlTextWriter)
        ' Build the table
        Dim tblMain = New Table
        With tblMain
            .CellPadding = 0
            .CellSpacing = 0
            .ID = "Titlebar_Table"
            .BorderStyle = BorderStyle.None
            .BorderWidth = New Unit(0, UnitType.Pixel)
            ' Full width with a default cursor, so the strip spans its container and the pointer
            ' stays an arrow over plain text.
            .Width = New Unit(100, UnitType.Percentage)
            .Style.Add("cursor", "default")
        End With

        Dim tcImage = New TableCell
        With tcImage
            ' The image cell is four units wider than ImageSize in the same unit type, for example
            ' 24 px becomes 28 px; the image itself is not resized.
            .Width = New Unit(ImageSize.Value + 4, ImageSize.Type)
            .VerticalAlign = VerticalAlign.Middle
            .Controls.Add(New Image With {.ImageUrl = ImageUrl, _
                                          .ID = "imgMain"})
        End With
        Dim tcText As New TableCell
        With tcText
            .VerticalAlign = VerticalAlign.Middle
            .ID = "tcText"
            ' A non-blank NavigateUrl turns the caption into a link carrying HyperlinkSkinID;
            ' otherwise it is a plain label with the same text and tooltip.
            If Not NavigateUrl.Trim = "" Then
                .Controls.Add(New HyperLink With {.ID = "lnkText", _
                                                  .ToolTip = ToolTip, _
                                                  .SkinID = HyperlinkSkinID, _
                                                  .Text = Text, _
                                                  .NavigateUrl = NavigateUrl})
            Else
                .Controls.Add(New Label With {.ID = "lblText", _
                                              .ToolTip = ToolTip, _
                                              .Text = Text})
            End If
        End With

        ' Row height comes from the image cell width even when that cell is left out, so a blank
        ' ImageUrl still gives the row ImageSize plus 4 as its height.
        Dim tr = New TableRow With {.Height = tcImage.Width}
        ' The image cell is added only for a non-blank ImageUrl, leaving the caption as the sole
        ' cell otherwise.
        If ImageUrl.Trim <> "" Then
            tr.Cells.Add(tcImage)
        End If
        tr.Cells.Add(tcText)
        tblMain.Rows.Add(tr)

        ' Rendering the table directly, rather than adding it to Controls, rebuilds it from the
        ' current property values on every render.
        tblMain.RenderControl(writer)
    End Sub

End Class
End Namespace
