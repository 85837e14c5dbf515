' Hosts a document attachment in a form: the user names the document, then loads its content from
' a file dialog or the clipboard, clears it, exports it to disk or previews it. Every route ends
' by updating the shared _Document and calling ShowContentStatus, which syncs the name box, the
' content box and the size label from it. The IsBusy flag is raised while code writes to the text
' boxes, so their TextChanged handlers do not copy those values back into _Document. Export and
' preview raise LoadDocumentContent when Content is Nothing, so the host can supply the bytes on
' demand.
Imports System.Windows
Imports System.Collections.Specialized
Imports BrareNex.Libraries
Imports System.IO
Imports System.Text
Imports System.Drawing

<System.Drawing.ToolboxBitmap("Resources\Upload.png")> _
Public Class DocumentUploader

    ''' <summary>
    ''' The handler must set the argument to True for export or preview to go on; if it stays False
    ''' the action stops quietly.
    ''' </summary>
    Public Event LoadDocumentContent(ByRef Cancel As Boolean)

    Private _Document As DocumentBase
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    <System.ComponentModel.Browsable(False)> _
    Public Property Document() As DocumentBase
        Get
            _Document.DocumentName = txtDocumentName.Text
            Return _Document
        End Get
        Set(ByVal value As DocumentBase)
            ' IsBusy stops the TextChanged handlers from writing these programmatic values back
            ' into the new document.
            IsBusy = True
            _Document = value
            txtDocumentName.Text = _Document.DocumentName
            txtContent.Text = _Document.Filename
            ' Bytes are shown as whole kilobytes, for example 1536 / 1024 = 1.5, which Math.Round
            ' makes "2 kb".
            lblFileSize.Text = Math.Round(_Document.FileSize / 1024, 0).ToString.Trim & " kb"
            IsBusy = False
            ShowContentStatus()
        End Set
    End Property

    <System.ComponentModel.DefaultValue(123)> _
    Public Property ControlsLeft() As Integer
        Get
            Return txtDocumentName.Left
        End Get
        Set(ByVal value As Integer)
            ' Keeps each box's right edge fixed while moving its left edge, for example Left 123
            ' and Width 200 give right edge 323, so setting 150 leaves Width 173.
            Dim i As Integer = txtDocumentName.Left + txtDocumentName.Width
            txtDocumentName.Left = value
            txtDocumentName.Width = i - value

            i = txtContent.Width + txtContent.Left
            txtContent.Left = value
            txtContent.Width = i - value

        End Set
    End Property

    <System.ComponentModel.DefaultValue(True)> _
    Public Property AllowDelete() As Boolean
        Get
            ' The delete button's Enabled and Visible states are set together, so Enabled alone
            ' reports the setting.
            Return biDelete.Enabled
        End Get
        Set(ByVal value As Boolean)
            biDelete.Enabled = value
            biDelete.Visible = value
        End Set
    End Property


    ''' <summary>
    ''' Starts as True so events raised while the designer code builds the controls are ignored, and
    ''' is cleared at the end of the constructor.
    ''' </summary>
    Private IsBusy As Boolean = True
    Public Sub New()
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _Document = New DocumentBase
        biExport.Image = Images.Apply(16)
        biLoadFromFile.Image = Images.Browse(16)
        biDelete.Image = Images.Delete(16)
        biPreview.Image = Images.Open(16)
        biPaste.Image = Images.Paste(16)
        IsBusy = False
    End Sub

    Private Sub ShowContentStatus()
        ' An empty Filename means no content, which shows in red as "Not Loaded" with a zero size.
        If _Document.Filename = "" Then
            txtContent.ForeColor = System.Drawing.Color.Red
            txtContent.Text = "Not Loaded"
            txtContent.Tag = "Not Loaded"
            lblFileSize.Text = "0 kb"
        Else


            ' If the name box still starts with the old content name and the file has changed, the
            ' name was derived, not typed, so it is cleared and refilled below; for example
            ' "report.pdf" becomes "budget.xls", while a typed "Q3 Report" stays.
            If txtContent.Text.StartsWith(txtDocumentName.Text) AndAlso txtContent.Text <> _Document.Filename Then
                'contents name changed
                txtDocumentName.Text = ""
            End If

            txtContent.Text = _Document.Filename
            txtContent.Tag = _Document.Filename
            lblFileSize.Text = Math.Round(_Document.FileSize / 1024, 0).ToString.Trim & " kb"
            txtContent.ForeColor = System.Drawing.Color.Black


            ' A blank name defaults to the content filename.
            If txtDocumentName.Text.Trim = "" Then
                txtDocumentName.Text = txtContent.Text
            End If

        End If
    End Sub

    Private Sub btnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles biLoadFromFile.Click
        BrowseForDocument()
    End Sub

    Public Sub BrowseForDocument()
        Try
            Dim ofd As OpenFileDialog = New OpenFileDialog
            ofd.Title = "Load Document from File"

            If ofd.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Me.Cursor = Cursors.WaitCursor
                ' Lets the wait cursor paint before a possibly slow load.
                Application.DoEvents()

                _Document.LoadFromFile(ofd.FileName)
                _Document.HasContentChanged = True

                ShowContentStatus()
            End If
        Catch ex As Exception
            ErrorBox.Show(ex, "Error Loading Document", Nothing)
        Finally
            ' Clearing IsBusy and restoring the cursor in Finally also covers a cancelled dialog
            ' or a failed load.
            IsBusy = False
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub tsbDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles biDelete.Click
        ' Clearing Filename is what ShowContentStatus reads as "not loaded".
        _Document.Content = Nothing
        _Document.Filename = ""
        _Document.FileSize = 0
        _Document.HasContentChanged = True
        ShowContentStatus()
    End Sub

    Private Sub txtContent_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtContent.TextChanged
        ' ReadOnly blocks user edits, so typing into the content box renames the document only
        ' when it is editable.
        If IsBusy = True OrElse txtContent.ReadOnly Then Exit Sub

        _Document.Filename = txtContent.Text
    End Sub

    Private Sub txtDocumentName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDocumentName.TextChanged
        If IsBusy = True Then Exit Sub

        _Document.DocumentName = txtDocumentName.Text

    End Sub

    Private Sub tsbSaveTo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles biExport.Click
        If _Document.Filename = "" Then Exit Sub
        Dim sfd As New SaveFileDialog()
        Try
            sfd.Title = "Save Document To"

            ' The filter uses the file type as both label and pattern, for example "pdf|*.pdf".
            sfd.Filter = _Document.FileType & "|*." & _Document.FileType
            sfd.FileName = txtContent.Text.Trim
            If sfd.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Me.Cursor = Cursors.WaitCursor
                Application.DoEvents()

                ' Content may be missing when only metadata was loaded; an early Exit Sub here
                ' still runs Finally and resets the cursor.
                If _Document.Content Is Nothing Then
                    Dim k As Boolean = False
                    RaiseEvent LoadDocumentContent(k)
                    If k = False Then
                        Exit Sub
                    End If
                End If

                _Document.SaveTo(sfd.FileName)

                If MsgBox("Would you like to open the file now?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Open Saved Document") = MsgBoxResult.Yes Then
                    ' Opens the saved file with the program the shell links to its extension.
                    System.Diagnostics.Process.Start(sfd.FileName)
                End If
            End If


        Catch ex As Exception
            ErrorBox.Show(ex, "Error Saving Document To File", Nothing)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub tsbPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles biPreview.Click
        If _Document.Filename = "" Then Exit Sub

        Try
            Me.Cursor = Cursors.WaitCursor
            Application.DoEvents()

            ' Same on-demand content request as export.
            If _Document.Content Is Nothing Then
                Dim k As Boolean = False
                RaiseEvent LoadDocumentContent(k)
                If k = False Then
                    Exit Sub
                End If
            End If

            _Document.Preview()

        Catch ex As Exception
            ErrorBox.Show(ex, "Error Saving Document To File", Nothing)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Public Sub PasteFromClipboard()

        ' Each branch below fills sc with candidate file names; exactly one name is then required.
        Dim sc As New Collections.Specialized.StringCollection
        Dim str As Stream = Nothing

        Try
            Dim bytes As Byte()
            If My.Computer.Clipboard.ContainsFileDropList Then
                sc = My.Computer.Clipboard.GetFileDropList
            ElseIf My.Computer.Clipboard.ContainsData("FileGroupDescriptor") Then
                str = My.Computer.Clipboard.GetData("FileGroupDescriptor")
                ' VB array bounds are inclusive, so the array is one byte longer than the stream;
                ' that trailing zero byte flushes a name that runs to the end.
                Dim ms(str.Length) As Byte
                str.Read(ms, 0, str.Length)

                Dim sb As New StringBuilder("")
                ' From byte 76 on, runs of non-zero bytes become names, each ended by a zero byte.
                For i = 76 To ms.GetUpperBound(0)
                    If ms(i) <> 0 Then
                        sb.Append(Convert.ToChar(ms(i)))
                    Else
                        If sb.ToString <> "" Then
                            sc.Add(sb.ToString)
                            sb = New StringBuilder("")
                        End If
                    End If
                Next

                str.Close()
            ElseIf My.Computer.Clipboard.ContainsImage Then
                ' A clipboard image has no name, so a fixed JPEG name is used.
                sc.Add("Pasted Image.jpg")
            Else
                Exit Sub
            End If

            If sc.Count <> 1 Then
                MsgBox("Only one file can be pasted from clipboard and you have multiple files copied.", MsgBoxStyle.Exclamation, "Invalid Action")
                Exit Sub
            End If

            ' The byte source is picked in the same order as the names: dropped file from disk,
            ' then an image encoded as JPEG, then the clipboard's "FileContents" stream.
            If My.Computer.Clipboard.ContainsFileDropList Then
                str = New FileStream(sc.Item(0), IO.FileMode.Open, FileAccess.Read)
            ElseIf Not My.Computer.Clipboard.ContainsData("FileGroupDescriptor") AndAlso My.Computer.Clipboard.ContainsImage Then
                str = New MemoryStream
                My.Computer.Clipboard.GetImage.Save(str, System.Drawing.Imaging.ImageFormat.Jpeg)
                ' Rewinds the stream after Save so the read below starts at the first byte.
                str.Seek(0, System.IO.SeekOrigin.Begin)
            Else
                str = Clipboard.GetData("FileContents")
            End If

            _Document.FileSize = str.Length

            'Save Bytes
            ReDim bytes(CInt(str.Length) - 1)
            ' The whole stream is read into one array sized from its length, then compressed
            ' before it reaches LoadFrom.
            str.Read(bytes, 0, str.Length)
            str.Close()

            _Document.LoadFrom(Compression.Compress(bytes, 9), True, Nothing)
            _Document.Filename = System.IO.Path.GetFileName(sc.Item(0)).ToString
            ' If GetFileName yields a blank name, the name without extension is tried.
            If _Document.Filename.Trim = "" Then _Document.Filename = System.IO.Path.GetFileNameWithoutExtension(sc.Item(0)).ToString
            _Document.HasContentChanged = True
            ShowContentStatus()

        Catch ex As Exception
            ErrorBox.Show(ex, "Error Loading Document from Clipboard", Nothing)
        Finally
            ' Closes the stream even when an exception occurred partway through.
            If str IsNot Nothing Then
                str.Close()
            End If
            str = Nothing
        End Try
    End Sub


    Private Sub tsbPaste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles biPaste.Click
        PasteFromClipboard()
    End Sub

End Class
