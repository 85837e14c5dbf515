Friend Class HtmlEditorZoom


    ''' <summary>
    ''' A user close that nothing has answered yet (the title bar) is turned into Cancel and a hide,
    ''' so the form is not closed. Mono reports the close that ends the dialog after OK or Cancel as a
    ''' user close too; that one stands.
    ''' </summary>
    Private Sub HtmlEditorZoom_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        If e.CloseReason = CloseReason.UserClosing AndAlso DialogResult = Windows.Forms.DialogResult.None Then
            e.Cancel = True
            DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Hide()
        End If
    End Sub
End Class
