''' <summary>
''' Checks that an error shown by ErrorBox can be saved to a file and read back by ErrorViewer. The
''' exception is thrown and caught so it carries a stack trace and an inner IOException. The box
''' must show both messages and save through Mono's file dialog. A viewer opened on that path must
''' then show the caption, both messages and an image.
''' </summary>
Public Class ErrorBoxTests

    <Fact>
    Sub ErrorBoxSavesTheErrorAndErrorViewerReadsItBack()
        Dim FN = TempFile("error.ErrInfo")
        ' Deleting first means File.Exists below proves this run wrote the file.
        If File.Exists(FN) Then File.Delete(FN)
        Dim Ex As Exception
        Try
            ' Throwing rather than only constructing gives the exception a stack trace and keeps
            ' the inner exception attached.
            Throw New InvalidOperationException("Disk is full", New IOException("No space left"))
        Catch e As Exception
            Ex = e
        End Try
        Dim Owner As New Form With {.Text = "Owner"}
        Owner.Show()
        Dim Shown As String = ""
        ' The user reads the error, presses "Save error information to file", names the file,
        ' then closes the box.
        WithModal(Sub() ErrorBox.Show(Ex, "Saving Failed", Owner),
                  Sub(Dlg)
                      ' Every control's text is taken while the box is still open, before Close
                      ' disposes it.
                      Shown = String.Join("|", AllControls(Dlg).Select(Function(c) c.Text))
                      WithModal(Sub() Press(Dlg, "Save error information"),
                                Sub(Save)
                                    ' The save dialog's file-name box is the first ComboBox with
                                    ' DropDown style.
                                    AllControls(Save).OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = FN
                                    Press(Save, "Save")
                                End Sub)
                      Press(Dlg, "Close")
                  End Sub)
        Assert.Contains("Disk is full", Shown)
        Assert.Contains("No space left", Shown)
        Assert.True(File.Exists(FN))

        Dim V As New ErrorViewer(FN)
        V.Show()
        Dim Texts = AllControls(V).Select(Function(c) c.Text).ToList()
        Assert.Contains("Saving Failed", Texts)
        Assert.Contains("Disk is full", Texts)
        Assert.Contains("No space left", Texts)
        Assert.NotNull(AllControls(V).OfType(Of PictureBox)().First().Image)
        V.Close()
        Owner.Close()
    End Sub

End Class
