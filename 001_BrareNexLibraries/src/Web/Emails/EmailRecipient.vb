' Adds to Recipient a constructor that takes an address and display text, plus a collection key
' that ignores case and surrounding spaces.
Namespace Web.Emails
<Serializable>
Public Class EmailRecipient : Inherits BrareNex.Common.Web.Emails.Recipient
    Sub New(strEmail As String, Optional strText As String = "")
        MyBase.New()
        Me.Email = strEmail
        Me.Text = strText
    End Sub
    Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' Keys such as " X@Y " and "x@y" come out equal.
    ''' </summary>
    Public Overrides ReadOnly Property KeyForItem As String
        Get
            Return Email.ToLower.Trim
        End Get
    End Property

    Function IsValidEmail() As Boolean
        Return MyBase.IsValid()
    End Function
End Class
End Namespace
