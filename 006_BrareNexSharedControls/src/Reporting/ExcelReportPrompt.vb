' Shows a prompt for a generated Excel report held as a byte array, letting the user preview it
' from a temp file, save it, or save it and then open it. One constructor takes the report bytes
' and enables these actions. The other takes an exception, shows it and disables all three
' actions, so Document is read only when it was set. Each action raises DoEvents and then calls
' SaveExcelWorkbook. That method writes the bytes unchanged when the chosen extension matches the
' report's format, and otherwise converts them through XlsIO.
Imports BrareNex.Libraries
Imports System.IO

Imports Syncfusion.Compression
Imports Syncfusion.XlsIO

Namespace Reporting
Public Class ExcelReportPrompt
    ''' <summary>
    ''' Holds the report bytes and the name used for the preview temp file; it is Nothing when the
    ''' prompt is built from an exception.
    ''' </summary>
    Private Document As BrareNex.Libraries.File
    Private ShowModal As Boolean
    Public FileType As String
    Public Event DoEvents()

    Public Sub New(ByVal report() As Byte, Optional ByVal mShowModal As Boolean = False, Optional ByVal mFileType As String = "xls")
        MyBase.New

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        Document = New Libraries.File
        Document.Content = report
        Document.FileSize = report.Length

        ShowModal = mShowModal
        FileType = mFileType
        ' The filter lists .xlsx first, while DefaultExt follows the requested type, so a name
        ' typed without an extension gets mFileType.
        dlgSave.Filter = "MS Excel 2007-10 Workbooks|*.xlsx|MS Excel 97-2003 Workbooks|*.xls"
        dlgSave.DefaultExt = mFileType
        wbxMain.ShowResult("The MS Excel Workbook has successfully been generated.")
        ' Only the preview temp name uses this, e.g. "ExcelReportPreview.xls" for the default
        ' type.
        Document.Filename = "ExcelReportPreview." & FileType
    End Sub

    Public Sub New(ByVal ex As Exception, Optional ByVal mShowModal As Boolean = False)
        MyBase.New

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        Document = Nothing

        ShowModal = mShowModal
        ' With these buttons off, no handler can reach SaveExcelWorkbook while Document is
        ' Nothing.
        btnSave.Enabled = False
        btnSaveAndOpen.Enabled = False
        btnPreviewExcel.Enabled = False
        wbxMain.ShowResult(ex)
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnPreviewExcel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPreviewExcel.Click
        Try
            Me.Cursor = Cursors.WaitCursor

            ' Raised after the wait cursor is set and before the file work, so a handler runs at
            ' exactly that point.
            RaiseEvent DoEvents()

            ' The ".tmp" suffix is swapped for "_" plus the document name, e.g. "tmp1A2B.tmp"
            ' becomes "tmp1A2B_ExcelReportPreview.xlsx", giving Process.Start an extension to open
            ' the file by.
            Dim TempFile As String = My.Computer.FileSystem.GetTempFileName.Replace(".tmp", "_" & Document.Filename.Trim)

            SaveExcelWorkbook(TempFile)

            Process.Start(TempFile)
        Catch ex As Exception
            ErrorBox.Show(New ErrorBox.ErrorInfo(ex, "Error Viewing Excel Report", Nothing, Nothing, Nothing))
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Dim dr As DialogResult = dlgSave.ShowDialog
        ' Cancelling leaves the prompt open; the form closes only after a save succeeds.
        If dr = Windows.Forms.DialogResult.Cancel Then Exit Sub

        Try
            Me.Cursor = Cursors.WaitCursor

            RaiseEvent DoEvents()

            SaveExcelWorkbook(dlgSave.FileName)

            Me.Close()
        Catch ex As Exception
            ErrorBox.Show(New ErrorBox.ErrorInfo(ex, "Error Saving Excel Report", Nothing, Nothing, Nothing))
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub btnSaveAndOpen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSaveAndOpen.Click
        Dim dr As DialogResult = dlgSave.ShowDialog
        If dr = Windows.Forms.DialogResult.Cancel Then Exit Sub

        Try
            Me.Cursor = Cursors.WaitCursor

            RaiseEvent DoEvents()

            SaveExcelWorkbook(dlgSave.FileName)

            ' Opens the saved file with the program registered for its extension, then closes the
            ' prompt.
            Process.Start(dlgSave.FileName)
            Me.Close()
        Catch ex As Exception
            ErrorBox.Show(New ErrorBox.ErrorInfo(ex, "Error Saving Excel Report", Nothing, Nothing, Nothing))
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub SaveExcelWorkbook(ByVal FN As String)
        Dim eng As ExcelEngine
        Dim wbk As IWorkbook = Nothing
        Dim HasWbk As Boolean = False
        Dim objStream As IO.Stream

        Dim mOpenType As ExcelOpenType = ExcelOpenType.Automatic
        Dim mVer As ExcelVersion = ExcelVersion.Excel97to2003

        Try
            ' Content starting with bytes 80 and 75 is treated as Office 2007 XML; anything else
            ' is read as 97-2003 with the Automatic open type. Content shorter than two bytes
            ' throws here, and the error reaches the caller's error box.
            If Document.Content(0) = 80 AndAlso Document.Content(1) = 75 Then
                'File is Office 2007 XML, must be opened as such
                mOpenType = ExcelOpenType.SpreadsheetML2007
                mVer = ExcelVersion.Excel2007
                ' When format and extension match, the raw bytes are written unchanged, no engine
                ' is created, and Finally has nothing to release.
                If FN.ToLower.Trim.EndsWith(".xlsx") Then
                    Document.SaveTo(FN)
                    Return
                End If
            ElseIf FN.ToLower.Trim.EndsWith(".xls") Then
                Document.SaveTo(FN)
                Return
            End If

            'The resulting file extension (1) does not match the source (2) - Convert to Office 2007 XML and utilize 2007's zip compression as a replacement
            'Syncfusion uses the extension of the source file, so there is no way to override that processing... so, we cannot set the output extension here, I don't think (maybe resave with the other extension in Office after)...

            objStream = New IO.MemoryStream(Document.Content)
            eng = New ExcelEngine
            eng.Excel.CompressionLevel = CompressionLevel.BestCompression
            wbk = eng.Excel.Workbooks.Open(objStream, mOpenType, mVer)
            HasWbk = True

            ' The target version follows the chosen extension; e.g. XML bytes saved as
            ' "report.xls" are opened as Excel2007 and saved as Excel97to2003. Any extension other
            ' than .xls gets Excel2007.
            If FN.ToLower.Trim.EndsWith(".xls") Then
                wbk.Version = ExcelVersion.Excel97to2003
            Else
                wbk.Version = ExcelVersion.Excel2007
            End If

            wbk.SaveAs(FN)
        Catch ex As Exception
            Throw ex
        Finally
            If Not eng Is Nothing Then
                ' Cleared before Dispose so that disposing the engine does not raise its not-saved
                ' error.
                eng.ThrowNotSavedOnDestroy = False
                eng.Dispose()
            End If

            If HasWbk Then
                Try
                    ' Errors from closing the workbook after the engine is disposed are swallowed,
                    ' so they cannot replace the outcome of the save.
                    wbk.Close(False)
                Catch ex As Exception
                End Try
            End If

            objStream = Nothing
            wbk = Nothing
            eng = Nothing
        End Try
    End Sub
End Class
End Namespace
