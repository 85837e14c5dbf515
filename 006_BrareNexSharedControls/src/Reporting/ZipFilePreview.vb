' Shows the entries of a zip file in a grid and lets the user save the whole archive, or preview
' or extract one entry. The constructor fills one row per listed entry and keeps that entry object
' in the row's UserData. The cell-button handler reads the object back and fetches that file from
' the zip by its name. Any error is shown in an error box instead of being thrown.
Namespace Reporting
Public Class ZipFilePreview

    Private ZipFile As Libraries.ZipFile = Nothing

    Public Sub New(File As Libraries.ZipFile)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        ZipFile = File

        Text = "Zip File Preview:  " & ZipFile.Filename

        Dim files = ZipFile.ListFiles
        ' Row 0 is the header, so data rows start at 1 and the row count is one more than the
        ' number of entries.
        grdFiles.Rows.Count = 1 + files.Count

        For p = 0 To files.Count - 1
            grdFiles.SetData(p + 1, "Filename", files(p).Filename)
            ' Sizes are shown in whole kilobytes; for example, 1536 bytes gives 1.5, which rounds
            ' to 2.
            grdFiles.SetData(p + 1, "FileSize", Math.Round(files(p).FileSize / 1024, 0))
            grdFiles.SetData(p + 1, "CompressedSize", Math.Round(files(p).CompressedSize / 1024, 0))
            grdFiles.Rows(p + 1).UserData = files(p)
        Next

    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Try
            Dim dlg As New SaveFileDialog With {.Title = "Save File To", .Filter = "Zip Files|*.zip", .FileName = ZipFile.Filename}
            If dlg.ShowDialog = Windows.Forms.DialogResult.OK Then
                ZipFile.SaveTo(dlg.FileName)
                ' The form closes only after a successful save; cancelling the dialog leaves it
                ' open.
                Me.Close()
            End If
        Catch ex As Exception
            ErrorBox.Show(ex, "Error Saving File", Nothing)
        End Try
    End Sub

    Private Sub grdFiles_CellButtonClick(sender As Object, e As C1.Win.C1FlexGrid.RowColEventArgs) Handles grdFiles.CellButtonClick
        Try
            Me.Cursor = Cursors.WaitCursor
            ' DoEvents lets the wait cursor appear before the slower work below starts.
            Application.DoEvents()

            Dim file As Libraries.File = grdFiles.Rows(e.Row).UserData
            ' The listed entry supplies only the name, and the file that is acted on comes from
            ' the zip.
            file = ZipFile.GetFile(file.Filename)

            ' Any button column other than Preview is treated as extract.
            If e.Col = grdFiles.Cols.IndexOf("Preview") Then
                file.Preview()
            Else
                Dim dlg As New SaveFileDialog With {.Title = "Extract File To", .FileName = file.Filename}
                If dlg.ShowDialog = Windows.Forms.DialogResult.OK Then
                    file.SaveTo(dlg.FileName)
                End If

            End If

        Catch ex As Exception
            ErrorBox.Show(ex, "Error Saving File", Nothing)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

End Class
End Namespace
