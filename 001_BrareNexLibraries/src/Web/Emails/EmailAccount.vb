' Keeps SMTP account settings on top of Account, loads them from a DataRow, writes them back as a
' one-row DataTable and builds a configured SmtpClient from them. DisplayName and EmailAddress
' hold no values of their own: they read and write the inherited From recipient, and their setters
' create it on first use. LoadData is run by the DataRow constructor and fills the fields that
' GetMailClient later reads. GetMailClient applies each setting to the client only when it has a
' usable value.
Imports System.Linq
Imports System.Net.Mail
Imports BrareNex.Common.Web.Emails

Namespace Web.Emails
<Serializable, Obsolete("Use BrareNex.Common.Web.Emails.Account instead")>
Public Class EmailAccount
    Inherits Account

    Overloads Property DisplayName As String
        Get
            Return Me.From.Text
        End Get
        Set(value As String)
            ' Setting a name or address before any From exists creates it here, but the getters
            ' read From directly, so they need From to exist already.
            If Me.From Is Nothing Then Me.From = New Recipient
            Me.From.Text = value
        End Set
    End Property
    Overloads Property EmailAddress As String
        Get
            Return Me.From.Email
        End Get
        Set(value As String)
            If Me.From Is Nothing Then Me.From = New Recipient
            Me.From.Email = value
        End Set
    End Property

    <Obsolete> Property PickupDirectory As String = ""
    <Obsolete> Property DeliveryMethod As SmtpDeliveryMethod = SmtpDeliveryMethod.Network
    Property IsDelayed As Boolean = False
    Property MaxRecipients As Short = 100

    ''' <summary>
    ''' MaxRecipients and AsyncMode are optional columns and keep their current values when absent.
    ''' DeliveryMethod is always forced to Network and PickupDirectory is never read, so a row
    ''' cannot switch delivery to a pickup folder.
    ''' </summary>
    Sub LoadData(Row As DataRow)
        Me.EmailAccountID = Row.Item("EmailAccountID")
        Me.DisplayName = Row.Item("DisplayName").ToString
        Me.EmailAddress = Row.Item("EmailAddress").ToString
        Me.Host = Row.Item("Host").ToString
        Me.Username = Row.Item("Username").ToString
        Me.Password = Row.Item("Password").ToString
        Me.Domain = Row.Item("Domain").ToString
        Me.Port = Row.Item("Port")

        Me.DeliveryMethod = SmtpDeliveryMethod.Network
        Me.IsDelayed = Row.Item("IsDelayed")
        Me.IsActive = Row.Item("IsActive")
        If Row.Table.Columns.Contains("MaxRecipients") Then Me.MaxRecipients = Row.Item("MaxRecipients")
        If Row.Table.Columns.Contains("AsyncMode") Then Me.AsyncMode = (CByte(Row.Item("AsyncMode")) <> 0)

    End Sub

    Sub New(Optional ID As Short = -1)
        MyBase.New()
        Me.EmailAccountID = ID
    End Sub

    Sub New(Row As DataRow)
        MyBase.New
        LoadData(Row)

    End Sub

    ''' <summary>
    ''' The columns match what LoadData reads, except that AsyncMode is left out and PickupDirectory
    ''' and DeliveryMethod are added, which LoadData ignores.
    ''' </summary>
    Function ToDataTable() As DataTable
        Dim tbl As New DataTable
        tbl.Columns.Add("EmailAccountID", GetType(Short))
        tbl.Columns.Add("DisplayName", GetType(String))
        tbl.Columns.Add("EmailAddress", GetType(String))
        tbl.Columns.Add("Host", GetType(String))
        tbl.Columns.Add("Username", GetType(String))
        tbl.Columns.Add("Password", GetType(String))
        tbl.Columns.Add("Domain", GetType(String))
        tbl.Columns.Add("PickupDirectory", GetType(String))
        tbl.Columns.Add("Port", GetType(Integer))
        tbl.Columns.Add("DeliveryMethod", GetType(Short))
        tbl.Columns.Add("IsDelayed", GetType(Byte))
        tbl.Columns.Add("IsActive", GetType(Byte))
        tbl.Columns.Add("MaxRecipients", GetType(Short))

        tbl.Rows.Add(Me.EmailAccountID, Me.DisplayName, Me.EmailAddress, Me.Host, Me.Username, Me.Password,
                     Me.Domain, Me.PickupDirectory, Me.Port, Me.DeliveryMethod, Me.IsDelayed, Me.IsActive, Me.MaxRecipients)
        Return tbl
    End Function

    Public Overrides Function GetMailClient() As System.Net.Mail.SmtpClient
        Dim mySmtpClient As New SmtpClient
        mySmtpClient.DeliveryMethod = Me.DeliveryMethod
        With mySmtpClient
            ' Doubles whatever timeout the new client starts with, so the framework default of
            ' 100000 ms becomes 200000 ms.
            .Timeout *= 2
            ' An empty Host, or a Port of zero or less, leaves the client's own default in place.
            If Me.Host <> "" Then
                .Host = Me.Host
            End If
            If Me.Port > 0 Then
                .Port = Me.Port
            End If
            ' Credentials are attached only for network delivery with a non-empty Username, and
            ' Domain goes into the NetworkCredential too.
            If Me.DeliveryMethod = SmtpDeliveryMethod.Network Then
                'add your username, password and domain information. 
                If Me.Username <> "" Then
                    .Credentials = New System.Net.NetworkCredential(Me.Username, Me.Password, Me.Domain)
                End If
            ElseIf Me.DeliveryMethod = SmtpDeliveryMethod.SpecifiedPickupDirectory Then
                .PickupDirectoryLocation = Me.PickupDirectory
            End If

        End With
        Return mySmtpClient

    End Function

    Function GetFromAddress() As MailAddress
        Return Me.From.ToAddress
    End Function

End Class
End Namespace
