Friend Class HtmlEditorZoom


    ''' <summary>
    ''' A user close is turned into Cancel and a hide, so the form is not closed.
    ''' </summary>
    Private Sub HtmlEditorZoom_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        If e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Hide()
        End If
    End Sub
End Class
