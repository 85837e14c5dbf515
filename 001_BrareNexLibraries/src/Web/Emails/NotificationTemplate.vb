' Holds a notification's subject and message, filled from a DataRow or set directly, and can cut
' an HTML message down to its body part.
Imports System.Linq
Namespace Web.Emails

<Serializable>
Public Class NotificationTemplate : Implements BrareNex.Common.Web.Emails.INotificationTemplate

    Property NotificationID As Short = -1
    Property NotificationName As String = ""
    Public Property Subject As String = "" Implements BrareNex.Common.Web.Emails.INotificationTemplate.Subject
    Public Property Message As String = "" Implements BrareNex.Common.Web.Emails.INotificationTemplate.Message
    Public Property IsHtml As Boolean = True Implements BrareNex.Common.Web.Emails.INotificationTemplate.IsHtml
    Public Property IsActive As Boolean = True Implements BrareNex.Common.Web.Emails.INotificationTemplate.IsActive

    Public Sub New()
    End Sub

    Public Sub New(Row As DataRow)
        Me.NotificationID = Row.Item("NotificationID")
        Me.NotificationName = Row.Item("NotificationName").ToString
        Me.Subject = Row.Item("Subject").ToString
        Me.Message = Row.Item("Message").ToString
        ' Val turns the column into a number, so any nonzero numeric value counts as true.
        Me.IsHtml = (Val(Row.Item("IsHtml")) <> 0)
        Me.IsActive = (Val(Row.Item("IsActive")) <> 0)
    End Sub

    ''' <summary>
    ''' Non-HTML messages, and HTML without a &lt;body tag, come back unchanged. Otherwise the text
    ''' runs from the first &lt;body up to just before &lt;/html, so
    ''' "&lt;html&gt;&lt;head/&gt;&lt;body&gt;Hi&lt;/body&gt;&lt;/html&gt;" gives
    ''' "&lt;body&gt;Hi&lt;/body&gt;".
    ''' </summary>
    Public Function GetMessageBody() As String
        Dim Output As String = Me.Message
        If Me.IsHtml Then
            If Output.ToLower.Contains("<body") Then
                Output = Output.Substring(Me.Message.ToLower.IndexOf("<body"))
                Dim cut As Integer = Output.ToLower.IndexOf("</html")
                If cut > 0 Then Output = Output.Substring(0, cut)

            End If
        End If
        Return Output
    End Function

End Class
End Namespace
