' Wraps the editor control txtData, exposing its body markup, its full document and a plain-text
' view as properties, with plain text converted through CommonMod_Text. Text chooses which of
' these to write from the shape of the value, and always reads back the body. ShowToolbars and
' AllowEditing drive the toolbars and editor mode; turning editing off also hides the toolbars and
' switches to preview.
Imports SpiceLogic.HtmlEditorControl.Domain.BOs
Imports BrareNex.Common
Imports BrareNex.Libraries

<System.Drawing.ToolboxBitmap("E:\Projects.NET\BrareNex.NET\SharedControls\Resources\HtmlTextbox.png")> _
Public Class HtmlEditor

    Public Sub New()
        ' These values match the DefaultValue attributes on the two properties, so the designer
        ' treats them as unchanged and does not write them out.
        IncludeBodyTag_InnerHtml = False
        DefaultBodyStyle = "FONT-FAMILY: arial; FONT-SIZE: 10pt"

        ' This call is required by the designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Hidden from the property grid and never saved into designer code, so content is only set at
    ''' run time.
    ''' </summary>
    <ComponentModel.Browsable(False), ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property InnerHtml() As String
        Get
            Return txtData.BodyHtml
        End Get
        Set(value As String)
            txtData.BodyHtml = value
        End Set
    End Property

    <ComponentModel.Browsable(False), ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property InnerText() As String
        Get
            ' Markup is stripped from the body and surrounding whitespace trimmed.
            Return CommonMod_Text.FromHtml(txtData.BodyHtml).Trim
        End Get
        Set(value As String)
            txtData.Text = CommonMod_Text.ToHtmlParagraph(value, "")
        End Set
    End Property

    <ComponentModel.Browsable(False), ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property OuterHtml() As String
        Get
            Return txtData.DocumentHtml
        End Get
        Set(value As String)
            txtData.DocumentHtml = value
        End Set
    End Property

    <ComponentModel.Browsable(False), ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Overrides Property Text() As String
        Get
            ' Reads only the body, so a full document set here comes back without its head.
            Return InnerHtml
        End Get
        Set(value As String)
            ' The value decides where it goes. Text starting with "<html" (any case) replaces the
            ' whole document. Other markup replaces only the body. Plain text is built into a full
            ' document using DefaultBodyStyle. Nothing is treated as empty text.
            If value Is Nothing Then value = ""
            If value.ToLower.Trim.StartsWith("<html") Then
                OuterHtml = value
            ElseIf value.Trim.StartsWith("<") Then
                InnerHtml = value
            Else
                OuterHtml = TextToHtml(value, _DefaultBodyStyle, True)
            End If
        End Set
    End Property

    <ComponentModel.DefaultValue(False)>
    Public Property IncludeBodyTag_InnerHtml As Boolean

    <ComponentModel.DefaultValue("FONT-FAMILY: arial; FONT-SIZE: 10pt")>
    Public Property DefaultBodyStyle As String

    Dim _ShowToolbars As Boolean = True
    Public Property ShowToolbars As Boolean
        Get
            Return _ShowToolbars
        End Get
        Set(value As Boolean)
            _ShowToolbars = value
            ' All three toolbars follow one flag.
            txtData.Toolbar1.Visible = value
            txtData.Toolbar2.Visible = value
            txtData.ToolbarFooter.Visible = value
        End Set
    End Property

    Public Sub Paste()
        txtData.Editor.Paste()
    End Sub

    Dim _AllowEditing As Boolean = True
    <ComponentModel.DefaultValue(True)>
    Public Property AllowEditing As Boolean
        Get
            Return _AllowEditing
        End Get
        Set(value As Boolean)
            _AllowEditing = value
            ' Setting True again leaves the toolbars and editor mode as they were.
            If Not _AllowEditing Then
                ' Going through ShowToolbars keeps _ShowToolbars in step with the hidden toolbars.
                ShowToolbars = False
                txtData.EditorMode = EditorModes.PreviewMode
            End If
        End Set
    End Property

End Class
