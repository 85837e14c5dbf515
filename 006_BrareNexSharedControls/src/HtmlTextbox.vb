' Wraps a C1Editor in a user control that exchanges HTML with callers through the InnerHtml,
' OuterHtml and Text properties. UseInternalProperties chooses how each read and write reaches the
' editor: directly through its Xml property, or by saving with SaveXml or loading with LoadXml
' through a memory stream and then slicing the markup. Text sends each write to OuterHtml or
' InnerHtml according to how the value starts, and the body style and body-tag fields control how
' fragments are wrapped and cut. The constructor arranges the toolbars, turns on spell checking
' and loads an empty default document, and ZoomEditor edits a copy of the document in a larger
' dialog.
Imports System.IO
Imports System.Windows.Forms
Imports C1.Win.C1Editor
Imports C1.Win.C1SpellChecker
Imports BrareNex

<System.Drawing.ToolboxBitmap("E:\Projects.NET\BrareNex.NET\SharedControls\Resources\HtmlTextbox.png")> _
Public Class HtmlTextbox

    ''' <summary>
    ''' When True, reads and writes use the editor's Xml property instead of the SaveXml/LoadXml
    ''' stream round trip.
    ''' </summary>
    Public Property UseInternalProperties() As Boolean = False

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Emptying the top panel first lets the joins below put each toolstrip in a known row;
        ' tsTable and tsInsertObjects both go to row 2.
        toolStripContainer1.TopToolStripPanel.Controls.Clear()

        C1SpellChecker1.SetActiveSpellChecking(Me.txtEditor, Me.txtEditor.GetActiveXInstance, True) '' set the spell check for this control

        ' The Format item is handled by tsbColor_Click, which opens an editor dialog.
        tsStyle.Items.Add("Format", Nothing, AddressOf tsbColor_Click)

        toolStripContainer1.TopToolStripPanel.Join(Me.tsMain, 0)
        toolStripContainer1.TopToolStripPanel.Join(tsStyle, 1)
        toolStripContainer1.TopToolStripPanel.Join(tsTable, 2)
        toolStripContainer1.TopToolStripPanel.Join(tsInsertObjects, 2)

        'sets the default xml
        OuterHtml = ""

        ' These fields are set after the default document loads, which is fine because the
        ' OuterHtml setter reads neither of them.
        Me._IncludeBodyTag_InnerHtml = False
        Me._DefaultBodyStyle = "FONT-FAMILY: arial; FONT-SIZE: 9pt"


    End Sub

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property InnerHtml() As String
        Get
            Dim s As MemoryStream
            Dim sr As StreamReader
            Dim html_text As String
            If UseInternalProperties Then
                ' This branch keeps the body tags whatever IncludeBodyTag_InnerHtml is set to: it
                ' starts at the first "<body", matched case-insensitively, and cuts before
                ' "</html" when that is found.
                Dim x = txtEditor.Xml.Substring(txtEditor.Xml.ToLower.IndexOf("<body"))
                Dim ii = x.ToLower.IndexOf("</html")
                If ii > 0 Then
                    x = x.Substring(0, ii)
                End If
                Return x
            Else

                html_text = ""
                Try

                    s = New MemoryStream
                    ' The saved bytes are copied and read from a fresh stream so that the reader
                    ' starts at position 0 rather than at the end where the save left off.
                    txtEditor.SaveXml(s)
                    Dim ss As Byte() = s.ToArray

                    s.Close()
                    s.Dispose()

                    s = New MemoryStream(ss)
                    sr = New StreamReader(s)
                    html_text = sr.ReadToEnd()
                    sr.Close()

                    ' For "<html><body style=x>Hi</body></html>", the start moves past the ">"
                    ' that closes the body tag, giving "Hi</body></html>", and the cut at
                    ' "</body>" leaves "Hi". With IncludeBodyTag_InnerHtml True, the start stays
                    ' at "<body" and "</body>" is added back, giving "<body style=x>Hi</body>".
                    Dim i = html_text.IndexOf("<body")
                    If Not _IncludeBodyTag_InnerHtml Then
                        i = html_text.IndexOf(">", i + 1) + 1
                    End If
                    html_text = html_text.Substring(i)
                    i = html_text.IndexOf("</body>")
                    If i > 0 Then html_text = html_text.Substring(0, i)
                    If _IncludeBodyTag_InnerHtml Then html_text &= "</body>"

                Catch ex As Exception
                Finally
                    sr = Nothing
                    s = Nothing
                End Try
                Return html_text
            End If
        End Get
        Set(ByVal value As String)
            ' An empty value loads the default empty document, whose body uses 10pt rather than
            ' DefaultBodyStyle.
            If value = "" Then
                OuterHtml = ""
                Return
            End If
            Dim s As MemoryStream
            Dim sw As StreamWriter

            Try
                ' A value with no body tag is wrapped. With the default style, "Hi" becomes "<body
                ' style="FONT-FAMILY: arial; FONT-SIZE: 9pt">Hi</body>". An empty DefaultBodyStyle
                ' leaves the value unwrapped.
                If _DefaultBodyStyle <> "" AndAlso Not value.ToLower.Contains("<body") Then
                    value = String.Format("<body style=""{0}"">", _DefaultBodyStyle) & value & "</body>"
                End If

                If UseInternalProperties Then
                    txtEditor.Xml = value

                Else
                    s = New MemoryStream
                    sw = New StreamWriter(s)
                    sw.Write(value)
                    sw.Flush()
                    ' The bytes are taken before Close, because closing the writer also closes the
                    ' memory stream. LoadXml then reads a new stream that is positioned at the
                    ' start.
                    Dim ss As Byte() = s.ToArray()
                    sw.Close()

                    txtEditor.LoadXml(New MemoryStream(ss), txtEditor.BaseUri)
                End If


            Catch ex As Exception
                Throw
            Finally
                sw = Nothing
                s = Nothing
            End Try
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property InnerText() As String
        Get
            ' Returns the editor's plain text with no markup.
            Return txtEditor.Text
        End Get
        Set(ByVal value As String)
            txtEditor.Text = value

        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property OuterHtml() As String
        Get
            If UseInternalProperties Then
                Return txtEditor.Xml
            Else

                Dim s As MemoryStream
                Dim sr As StreamReader
                Dim html_text As String
                html_text = ""
                Try

                    s = New MemoryStream
                    txtEditor.SaveXml(s)
                    Dim ss As Byte() = s.ToArray

                    s.Close()
                    s.Dispose()

                    s = New MemoryStream(ss)
                    sr = New StreamReader(s)
                    html_text = sr.ReadToEnd()
                    sr.Close()

                    ' Anything before "<html" in the saved output is dropped; if that tag is
                    ' missing, the whole text is returned.
                    Dim i = html_text.IndexOf("<html")
                    If i < 0 Then i = 0
                    html_text = html_text.Substring(i)
                Catch ex As Exception

                Finally
                    sr = Nothing
                    s = Nothing
                End Try
                Return html_text
            End If
        End Get
        Set(ByVal value As String)
            If UseInternalProperties Then
                txtEditor.Xml = value
            Else
                Dim s As MemoryStream
                Dim sw As StreamWriter

                ' An empty value becomes a minimal document, so the editor is given html and body
                ' elements.
                If value = "" Then
                    value = "<html><body style=""FONT-FAMILY: arial; FONT-SIZE: 10pt""></body></html>"
                End If
                Try
                    s = New MemoryStream
                    sw = New StreamWriter(s)
                    sw.Write(value)
                    sw.Flush()
                    Dim ss As Byte() = s.ToArray()
                    sw.Close()

                    txtEditor.LoadXml(New MemoryStream(ss), txtEditor.BaseUri)
                Catch ex As Exception
                    Throw
                Finally
                    sw = Nothing
                    s = Nothing
                End Try
            End If
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Overrides Property Text() As String
        Get
            ' Reads return the body content from InnerHtml, so for the same document Text differs
            ' from OuterHtml.
            Return InnerHtml
        End Get
        Set(ByVal value As String)
            ' A value starting with "<html", ignoring case and surrounding spaces, replaces the
            ' whole document. Other markup goes through InnerHtml and its body wrapping, and plain
            ' text is passed to Common.TextToHtml with DefaultBodyStyle.
            If value.ToLower.Trim.StartsWith("<html") Then
                OuterHtml = value
            ElseIf value.Trim.StartsWith("<") Then
                InnerHtml = value
            Else
                OuterHtml = Common.TextToHtml(value, DefaultBodyStyle, True)
            End If
        End Set
    End Property

    <System.ComponentModel.DefaultValue(False)> _
    Public Property IncludeBodyTag_InnerHtml() As Boolean
        Get
            Return _IncludeBodyTag_InnerHtml
        End Get
        Set(ByVal value As Boolean)
            _IncludeBodyTag_InnerHtml = value
        End Set
    End Property
    Private _IncludeBodyTag_InnerHtml As Boolean
    ''' <summary>
    ''' The DefaultValue matches the constructor's assignment, so the designer treats the
    ''' constructor's style as unchanged.
    ''' </summary>
    <System.ComponentModel.DefaultValue("FONT-FAMILY: arial; FONT-SIZE: 9pt")> _
    Public Property DefaultBodyStyle() As String
        Get
            Return _DefaultBodyStyle
        End Get
        Set(ByVal value As String)
            _DefaultBodyStyle = value
        End Set
    End Property
    Private _DefaultBodyStyle As String

    ''' <summary>
    ''' Runs from the Format item added in the constructor; any exception from the dialog is
    ''' discarded.
    ''' </summary>
    Private Sub tsbColor_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try

            Me.txtEditor.ShowDialog(CType(7, DialogType))
        Catch ex As Exception

        End Try
    End Sub

    Private _ShowToolbars As Boolean = True

    '      Public property that exposes the visibility of toolbars.
    Public Property ShowToolbars() As Boolean
        Get
            Return _ShowToolbars
        End Get
        Set(ByVal value As Boolean)
            _ShowToolbars = value
            ' Hides the whole top panel, and with it every toolstrip joined there in the
            ' constructor.
            Me.toolStripContainer1.TopToolStripPanelVisible = value
        End Set
    End Property

    ''' <summary>
    ''' Edits a copy of the full document in an HtmlEditorZoom dialog, maximized if asked, and
    ''' writes it back only when the dialog returns OK; otherwise this control's content stays as it
    ''' was.
    ''' </summary>
    Public Sub ZoomEditor(Optional ByVal ShowMaximized As Boolean = False)
        Dim z As HtmlEditorZoom

        Try

            z = New HtmlEditorZoom()
            z.txtHtml.OuterHtml = Me.OuterHtml

            If ShowMaximized Then
                z.WindowState = FormWindowState.Maximized
            End If

            If z.ShowDialog() = DialogResult.OK Then
                Me.OuterHtml = z.txtHtml.OuterHtml
            End If
        Catch ex As Exception

        Finally
            z.Close()
            z.Dispose()
            z = Nothing
        End Try
    End Sub


    ''' <summary>
    ''' Gives callers the editor's live selection range.
    ''' </summary>
    Public ReadOnly Property Selection() As C1TextRange
        Get
            Return txtEditor.Selection
        End Get
    End Property
End Class
