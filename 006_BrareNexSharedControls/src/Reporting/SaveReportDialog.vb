Namespace Reporting

    ''' <summary>
    ''' Asks where an exported report goes: a file name, then Save, or Save and Open.
    ''' </summary>
    Public Class SaveReportDialog
        Inherits Form

        ''' <summary>
        ''' Both save buttons read this path trimmed, so spaces typed or pasted around it are
        ''' ignored.
        ''' </summary>
        Friend WithEvents txtFile As New TextBox With {.Dock = DockStyle.Top}
        Friend WithEvents btnBrowse As New DialogButton With {.ButtonType = DialogButton.ButtonTypeEnum.Browse}
        Friend WithEvents btnSave As New DialogButton With {.ButtonType = DialogButton.ButtonTypeEnum.Save}
        ''' <summary>
        ''' The doubled ampersand shows a literal &amp; in the caption instead of marking an access
        ''' key.
        ''' </summary>
        Friend WithEvents btnSaveAndOpen As New DialogButton With {.ButtonMode = DialogButton.ButtonModeEnum.Custom, .Text = "Save && Open"}
        Friend WithEvents btnCancel As New DialogButton With {.ButtonType = DialogButton.ButtonTypeEnum.Cancel}
        Private ReadOnly Document As BrareNex.Libraries.File

        ''' <summary>
        ''' The report file offered under its own name, in Folder, or in My Documents when Folder is "".
        ''' </summary>
        Public Sub New(ByVal Report As BrareNex.Libraries.File, ByVal ReportName As String, ByVal Folder As String)
            Document = Report
            Text = "Save " & ReportName
            FormBorderStyle = FormBorderStyle.FixedDialog
            StartPosition = FormStartPosition.CenterParent
            ClientSize = New Size(480, 90)
            ' For example, with Folder "" and a report Filename of "Sales.xlsx", the box starts as
            ' My Documents\Sales.xlsx.
            If Folder = "" Then Folder = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
            txtFile.Text = IO.Path.Combine(Folder, Report.Filename)
            Dim panButtons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .FlowDirection = FlowDirection.RightToLeft, .Height = 34}
            ' In a right-to-left flow the first control added sits at the right edge, so Cancel
            ' ends up rightmost and Browse leftmost.
            panButtons.Controls.AddRange({btnCancel, btnSaveAndOpen, btnSave, btnBrowse})
            Controls.AddRange({panButtons, txtFile, New Label With {.Text = "Save the report to:", .Dock = DockStyle.Top}})
            AcceptButton = btnSave
            CancelButton = btnCancel
        End Sub

        ''' <summary>
        ''' Where the report was written; "" until it is saved.
        ''' </summary>
        Public Property SavedFileName As String = ""

        Private Sub btnBrowse_Click(sender As Object, e As EventArgs) Handles btnBrowse.Click
            ' The picker opens at the current path, and the text box keeps its text if the picker
            ' is cancelled.
            Using dlg As New SaveFileDialog With {.FileName = txtFile.Text, .Filter = "MS Excel Workbooks|*.xlsx|All Files|*.*"}
                If dlg.ShowDialog(Me) = DialogResult.OK Then txtFile.Text = dlg.FileName
            End Using
        End Sub

        ''' <summary>
        ''' One handler serves both save buttons; sender tells them apart only at the open step.
        ''' </summary>
        Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click, btnSaveAndOpen.Click
            Try
                ' If SaveTo throws, SavedFileName is left as it was and the dialog stays open with
                ' the error shown.
                Document.SaveTo(txtFile.Text.Trim)
                SavedFileName = txtFile.Text.Trim
                ' If opening fails, the file is already written and SavedFileName already set, yet
                ' the error box shows and the dialog stays open.
                If sender Is btnSaveAndOpen Then Process.Start(SavedFileName)
                DialogResult = DialogResult.OK
                Close()
            Catch ex As Exception
                ErrorBox.Show(ex, "Error Saving Report", Me)
            End Try
        End Sub

        ''' <summary>
        ''' Cancel leaves SavedFileName untouched.
        ''' </summary>
        Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
            DialogResult = DialogResult.Cancel
            Close()
        End Sub

    End Class

End Namespace
