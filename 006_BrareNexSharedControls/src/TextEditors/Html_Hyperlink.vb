Namespace TextEditors
Public Class Html_Hyperlink
    Public Sub New()
        InitializeComponent()
        ' Empty code means "Default": the Hyperlink getter then writes no target attribute.
        cboTarget.Items.Add("", "Default", -1)
        cboTarget.Items.Add("_blank", "New Window", -1)
        cboTarget.SelectedIndex = 0
    End Sub

    Private Sub txtAddress_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtAddress.TextChanged
        If txtDisplayText.OriginalText = "" Then
            txtDisplayText.Text = txtAddress.Text
        End If
    End Sub

    Public Property Hyperlink As String
        Get
            Dim html As String = "<a href=""" & txtAddress.Text.Trim & """"
            If cboTarget.SelectedItem.Code <> "" Then
                html += " target = """ & cboTarget.SelectedItem.Code & """"
            End If
            If txtTooltip.Text.Trim <> "" Then
                ' Double quotes become single quotes so the tooltip cannot close the title
                ' attribute early.
                html += " title=""" & txtTooltip.Text.Replace("""", "'") & """"
            End If
            ' Reading Hyperlink has a side effect: a blank display text box is filled with the
            ' trimmed address.
            If txtDisplayText.Text.Trim = "" Then
                txtDisplayText.Text = txtAddress.Text.Trim
            End If
            html += ">" & txtDisplayText.Text & "</a>"
            Return html
        End Get
        Set(value As String)
            ' Only the text between the first ">" and the next "</" is kept. For a link, such as
            ' "<a href=""x"" title=""t"">Home</a>", it is the display text ("Home"), and the href,
            ' title and target fill their boxes; other text goes into the address box. Without a
            ' "</" after that ">", the rest of the text is kept.
            value = value.Trim
            Dim pos As Integer = value.IndexOf(">") + 1
            Dim tag As String = value.Substring(0, pos)
            Dim item As String = value.Substring(pos)
            pos = item.IndexOf("</")
            If pos < 0 Then pos = item.Length
            If tag.StartsWith("<a ", StringComparison.OrdinalIgnoreCase) Then
                txtDisplayText.SetValue(item.Substring(0, pos))
                txtTooltip.SetValue(LinkAttribute(tag, "title"))
                cboTarget.SelectedIndex = Math.Max(0, cboTarget.Items.IndexOf(LinkAttribute(tag, "target")))
                txtAddress.SetValue(LinkAttribute(tag, "href"))
            Else
                txtAddress.SetValue(item.Substring(0, pos))
            End If
        End Set
    End Property

    ''' <summary>
    ''' The value of a Name="..." attribute in an opening tag, or "" when it has none.
    ''' </summary>
    Private Shared Function LinkAttribute(ByVal Tag As String, ByVal Name As String) As String
        Return System.Text.RegularExpressions.Regex.Match(Tag, "\b" & Name & "\s*=\s*""([^""]*)""",
                                                          System.Text.RegularExpressions.RegexOptions.IgnoreCase).Groups(1).Value
    End Function

    Private Sub btnOk_Click(sender As System.Object, e As System.EventArgs) Handles btnOk.Click
        DialogResult = DialogResult.OK
        Me.Hide()
    End Sub

    Private Sub btnCancel_Click(sender As System.Object, e As System.EventArgs) Handles btnCancel.Click
        DialogResult = DialogResult.Cancel
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Closing from the title bar (nothing answered yet) hides the form instead, so PromptForLink can
    ''' still read Hyperlink after ShowDialog returns. Mono reports the close that ends the dialog
    ''' after OK or Cancel as a user close too; that one stands.
    ''' </summary>
    Private Sub Html_Hyperlink_FormClosing(sender As System.Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If e.CloseReason = CloseReason.UserClosing AndAlso DialogResult = DialogResult.None Then
            e.Cancel = True
            btnCancel_Click(Nothing, Nothing)
        End If
    End Sub

    Public Shared Function PromptForLink(Optional ByVal strOldLink As String = "") As String
        Dim dlg As New Html_Hyperlink
        Dim link As String = ""
        If strOldLink.Trim <> "" Then dlg.Hyperlink = strOldLink
        If dlg.ShowDialog = Windows.Forms.DialogResult.OK Then link = dlg.Hyperlink
        dlg.Dispose()
        dlg = Nothing
        Return link

    End Function

End Class
End Namespace
