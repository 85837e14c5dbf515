' Builds notification emails from a template and either sends them over SMTP or queues them in
' database tables for later delivery. The handler loads or receives an account, fills the
' template's subject and body from a taggable item, and splits recipients into batches, one
' message per batch. Each message then goes through the single-message Send, which chooses between
' the SMTP client and the queue tables based on the account's IsDelayed flag. Recipient, template
' and account classes carry the data and build the MailAddress and SmtpClient objects.
Imports System.Net
Imports System.Net.Mail
Imports BrareNex.Libraries.TransportObjects
Imports BrareNex.Libraries

Namespace Web.Emails
    Public Class EmailNotificationHandler
        Public Property Account As EmailAccount = Nothing
        Public Property cnMain As SqlClient.SqlConnection = Nothing
        ''' <summary>
        ''' The two table names are used only in delayed mode, where queued messages are written to
        ''' the notification table and their addresses to the recipients table.
        ''' </summary>
        Public Property TableName_Notification As String = "webEmailNotification"
        Public Property TableName_Recipients As String = "webEmailNotificationRecipient"
        Public Property RaiseExceptions As Boolean = False
        Public Property Notification As NotificationTemplate = Nothing
        ''' <summary>
        ''' Both separators are passed unchanged to Generate for the subject and the body.
        ''' </summary>
        Public Property DefaultValueSep As String = "|;"
        Public Property FormatSep As String = "|:"

        ''' <summary>
        ''' Built from the account on the first non-delayed send and then reused for later sends
        ''' through this handler.
        ''' </summary>
        Public Property MailClient As SmtpClient = Nothing

        ''' <summary>
        ''' Reads the account row by ID; if no row matches, Account stays Nothing and every later
        ''' Send reports the account as missing or inactive.
        ''' </summary>
        Sub New(cn As SqlClient.SqlConnection, EmailAccountID As Short, Optional ByVal AccountTableName As String = "setEmailAccount")
            cnMain = cn
            Try
                Dim cmdEmailAuth As New SqlClient.SqlCommand(FormatStr("SELECT * FROM {0} WHERE EmailAccountID = @ID",
                                                                       AccountTableName), cnMain)
                cmdEmailAuth.Parameters.Add("@ID", SqlDbType.SmallInt).Value = EmailAccountID

                Dim dtEmailAuth As DataTable = SQLRead(cmdEmailAuth, "")
                ' Only the first matching row is used.
                If dtEmailAuth.Rows.Count > 0 Then
                    Account = New EmailAccount(dtEmailAuth.Rows(0))
                End If
            Catch ex As Exception
                Throw ex
            End Try
        End Sub

        ''' <summary>
        ''' Keeps the given account as it is, without checking it against the database.
        ''' </summary>
        Sub New(cn As SqlClient.SqlConnection, EmailAccount As EmailAccount)
            cnMain = cn
            Account = EmailAccount
        End Sub

        ''' <summary>
        ''' Send emails using message template, Item object to map to tags and recipient list
        ''' </summary>
        ''' <param name="Item">Object to map the tags to when generating the text</param>
        ''' <param name="Recipients">List of email recipients</param>
        ''' <param name="AdditionalTags">Additional tags not mapped by default</param>
        ''' <param name="Template">Notification template to be used, by default the main object's Notification item is used</param>
        Public Sub Send(ByVal Item As ITaggableObject, _
                        ByVal Recipients As IEnumerable(Of EmailRecipient), _
                        Optional ByVal AdditionalTags As List(Of DataFieldBase) = Nothing, _
                        Optional ByVal Template As NotificationTemplate = Nothing, _
                        Optional ByVal BlindRecipients As IEnumerable(Of EmailRecipient) = Nothing)

            Dim ErrorMsg As String = ""
            ' An explicit template wins over the handler's Notification property.
            If Template Is Nothing Then Template = Notification

            ' Checks are made in order, so only the first failing condition becomes the error
            ' message; with RaiseExceptions off, the call simply returns and nothing is sent.
            If Account Is Nothing OrElse Not Account.IsActive Then
                ErrorMsg = "Email Account settings not set or inactive"
            ElseIf Recipients.Count = 0 Then
                ErrorMsg = "No recipients to send the message to"
            ElseIf Template Is Nothing OrElse Not Template.IsActive OrElse _
                Template.Message.Trim = "" Then
                ErrorMsg = "Message template not set up"
            End If

            If ErrorMsg <> "" Then
                If RaiseExceptions Then
                    Throw New Exception(ErrorMsg)
                Else
                    Exit Sub
                End If
            End If

            ' The subject is always generated as plain text (last argument False), while the body
            ' follows the template's IsHtml flag.
            Dim Subject As String = Generate(Item, Template.Subject, AdditionalTags, True, DefaultValueSep, FormatSep, False)
            ' GetMessageBody trims an HTML template down to its body section before the tags are
            ' filled in.
            Dim MessageBody As String = Generate(Item, Template.GetMessageBody, AdditionalTags, True, DefaultValueSep, FormatSep, Template.IsHtml)

            'Seperate 
            Dim lRecipients As New List(Of List(Of EmailRecipient))
            ' A batch is closed only once it already holds more than ten entries, so batches hold
            ' eleven recipients; for example, 25 recipients become batches of 11, 11 and 3.
            Dim lTemp As New List(Of EmailRecipient)
            For i As Integer = 0 To Recipients.Count - 1
                If lTemp.Count > 10 Then
                    lRecipients.Add(lTemp)
                    lTemp = New List(Of EmailRecipient)
                End If
                lTemp.Add(Recipients(i))
            Next
            ' Adds the last, partial batch; with no recipients the validation above has already
            ' exited.
            If lTemp.Count > 0 Then lRecipients.Add(lTemp)

            ' Each batch becomes a separate message with the same subject, body and sender.
            For i As Integer = 0 To lRecipients.Count - 1
                Dim Msg As New MailMessage
                Msg.IsBodyHtml = Template.IsHtml
                Msg.Subject = Subject
                Msg.Body = MessageBody
                Msg.From = Account.GetFromAddress
                For k As Integer = 0 To lRecipients(i).Count - 1
                    Msg.[To].Add(lRecipients(i)(k).ToAddress)
                Next

                ' Blind copies are attached only to the first batch's message, so each blind
                ' recipient gets one copy, not one per batch.
                If i = 0 AndAlso BlindRecipients IsNot Nothing Then
                    For k As Integer = 0 To BlindRecipients.Count - 1
                        Msg.Bcc.Add(BlindRecipients(k).ToAddress)
                    Next
                End If

                Send(Msg)
            Next

        End Sub

        ''' <summary>
        ''' Sends or queues one prepared message, after the same account checks as the template
        ''' overload.
        ''' </summary>
        Public Sub Send(ByVal Msg As MailMessage)
            Dim ErrorMsg As String = ""

            Try
                If Account Is Nothing OrElse Not Account.IsActive Then
                    ErrorMsg = "Email Account settings not set or inactive"
                ElseIf Not Account.IsDelayed AndAlso MailClient Is Nothing Then
                    MailClient = Account.GetMailClient
                End If

                If ErrorMsg <> "" Then
                    If RaiseExceptions Then
                        Throw New Exception(ErrorMsg)
                    Else
                        Exit Sub
                    End If
                End If

                If Account.IsDelayed Then
                    ' SCOPE_IDENTITY() returns the key of the row just inserted, not of one a trigger
                    ' added. It is needed before the recipient rows can reference it.
                    Dim cmd As New SqlClient.SqlCommand(FormatStr("INSERT INTO {0} (EmailAccountID, Subject, Message) VALUES (@EmailAccountID, @Subject, @Message);SELECT SCOPE_IDENTITY()", _
                                                                  TableName_Notification), cnMain)
                    cmd.Parameters.Add("@EmailAccountID", SqlDbType.SmallInt).Value = Account.EmailAccountID
                    cmd.Parameters.Add("@Subject", SqlDbType.VarChar).Value = Msg.Subject
                    cmd.Parameters.Add("@Message", SqlDbType.Text).Value = Msg.Body

                    ' SCOPE_IDENTITY comes back as a numeric value and is converted to Integer
                    ' here to link the recipient rows.
                    Dim NotificationID As Integer = cmd.ExecuteScalar

                    ' One command is reused for every To address; only the name and email
                    ' parameter values change between executions.
                    cmd = New SqlClient.SqlCommand(FormatStr("INSERT INTO {0} (EmailNotificationID, RecipientName, Email) VALUES (@ID, @RecipientName, @Email)", _
                                                             TableName_Recipients), cnMain)
                    cmd.Parameters.Add("@ID", SqlDbType.Int).Value = NotificationID
                    cmd.Parameters.Add("@RecipientName", SqlDbType.VarChar)
                    cmd.Parameters.Add("@Email", SqlDbType.VarChar)
                    ' Each To address becomes its own recipient row under the same notification
                    ' ID.
                    For i As Integer = 0 To Msg.To.Count - 1
                        cmd.Parameters("@RecipientName").Value = Msg.To(i).DisplayName
                        cmd.Parameters("@Email").Value = Msg.To(i).Address
                        cmd.ExecuteNonQuery()
                    Next

                    ' Each blind address gets a separate notification row holding the same subject
                    ' and body, so it is never stored next to the To recipients of the shared
                    ' notification.
                    If Msg.Bcc.Count > 0 Then
                        For i As Integer = 0 To Msg.Bcc.Count - 1
                            cmd = New SqlClient.SqlCommand(FormatStr("INSERT INTO {0} (EmailAccountID, Subject, Message) VALUES (@EmailAccountID, @Subject, @Message);SELECT SCOPE_IDENTITY()", _
                                                                     TableName_Notification), cnMain)
                            cmd.Parameters.Add("@EmailAccountID", SqlDbType.SmallInt).Value = Account.EmailAccountID
                            cmd.Parameters.Add("@Subject", SqlDbType.VarChar).Value = Msg.Subject
                            cmd.Parameters.Add("@Message", SqlDbType.Text).Value = Msg.Body

                            NotificationID = cmd.ExecuteScalar

                            cmd = New SqlClient.SqlCommand(FormatStr("INSERT INTO {0} (EmailNotificationID, RecipientName, Email) VALUES (@ID, @RecipientName, @Email)", _
                                                             TableName_Recipients), cnMain)
                            cmd.Parameters.Add("@ID", SqlDbType.Int).Value = NotificationID
                            cmd.Parameters.Add("@RecipientName", SqlDbType.VarChar).Value = Msg.Bcc(i).DisplayName
                            cmd.Parameters.Add("@Email", SqlDbType.VarChar).Value = Msg.Bcc(i).Address
                            cmd.ExecuteNonQuery()
                        Next
                    End If
                Else
                    ' MailClient is set at this point because the earlier check created it for any
                    ' non-delayed account.
                    MailClient.Send(Msg)
                End If
            Catch ex As Exception
                ' Any failure, including database and SMTP errors, is silently dropped unless
                ' RaiseExceptions is set.
                If RaiseExceptions Then
                    Throw ex
                End If
            End Try
        End Sub
    End Class

    <Serializable()> _
    Public Class EmailRecipient
        Implements IIndexableObject
        ''' <summary>
        ''' Optional display name, used by ToString and ToAddress.
        ''' </summary>
        Public Property Text As String = ""
        Public Property Email As String = ""


        Public Sub New(ByVal strEmail As String, Optional ByVal strText As String = "")
            Email = strEmail
            Text = strText
        End Sub

        Public ReadOnly Property Key(Optional KeyType As Object = Nothing) As String Implements IIndexableObject.Key
            Get
                Return Email.ToLower.Trim
            End Get
        End Property

        Public Overrides Function ToString() As String
            Dim TextFormat As String = "{0}"
            If Text.Trim <> "" Then TextFormat = Text & "  ({0})"
            Return FormatStr(TextFormat, Email)
        End Function

        Public Function ToAddress() As MailAddress
            ' A blank display name is left out instead of being passed as whitespace.
            If Text.Trim <> "" Then Return New MailAddress(Email, Text)
            Return New MailAddress(Email)
        End Function
    End Class

    <Serializable()> _
    Public Class NotificationTemplate
        Public Property NotificationID As Short = -1
        Public Property NotificationName As String = ""
        Public Property Subject As String = ""
        Public Property Message As String = ""
        Public Property IsHtml As Boolean = True
        Public Property IsActive As Boolean = True

        Public Sub New()
        End Sub
        ''' <summary>
        ''' Flag columns are read with Val, so any non-zero numeric value counts as true.
        ''' </summary>
        Public Sub New(ByVal Row As DataRow)
            NotificationID = CShort(Row("NotificationID"))
            NotificationName = Row("NotificationName").ToString
            Subject = Row("Subject").ToString
            Message = Row("Message").ToString
            IsHtml = Val(Row("IsHtml")) <> 0
            IsActive = Val(Row("IsActive")) <> 0
        End Sub

        ''' <summary>
        ''' For HTML templates, keeps the text from the first "&lt;body" up to just before
        ''' "&lt;/html"; for example,
        ''' "&lt;html&gt;&lt;head/&gt;&lt;body&gt;Hi&lt;/body&gt;&lt;/html&gt;" becomes
        ''' "&lt;body&gt;Hi&lt;/body&gt;". Plain-text templates and HTML without a body tag are
        ''' returned unchanged.
        ''' </summary>
        Public Function GetMessageBody() As String
            Dim MessageBody As String = Message
            If IsHtml AndAlso MessageBody.ToLower.Contains("<body") Then
                ' The index is taken from Message, which still equals MessageBody at this point,
                ' so both strings give the same position.
                MessageBody = MessageBody.Substring(Message.ToLower.IndexOf("<body"))
                Dim endinx As Integer = MessageBody.ToLower.IndexOf("</html")
                ' If no closing html tag follows, everything from the body tag to the end is kept.
                If endinx > 0 Then MessageBody = MessageBody.Substring(0, endinx)
            End If
            Return MessageBody
        End Function
    End Class

    <Serializable()> _
    Public Class EmailAccount
        ''' <summary>
        ''' Stays -1 unless an ID is given or a row is loaded.
        ''' </summary>
        Public Property EmailAccountID As Short = -1
        Public Property DisplayName As String = ""
        Public Property EmailAddress As String = ""
        Public Property Host As String = ""
        Public Property Port As Integer = 25
        Public Property Username As String = ""
        Public Property Password As String = ""
        Public Property Domain As String = ""
        Public Property PickupDirectory As String = ""
        Public Property DeliveryMethod As SmtpDeliveryMethod = SmtpDeliveryMethod.Network
        Public Property IsDelayed As Boolean = False
        Public Property IsActive As Boolean = True

        ''' <summary>
        ''' Expects every listed column to be present and non-null; CShort, CInt and CBool throw on
        ''' null or missing values.
        ''' </summary>
        Public Sub LoadData(ByVal Row As DataRow)
            EmailAccountID = CShort(Row("EmailAccountID"))
            DisplayName = Row("DisplayName").ToString
            EmailAddress = Row("EmailAddress").ToString
            Host = Row("Host").ToString
            Username = Row("Username").ToString
            Password = Row("Password").ToString
            Domain = Row("Domain").ToString
            PickupDirectory = Row("PickupDirectory").ToString
            Port = CInt(Row("Port"))
            ' The stored number is cast directly to the SmtpDeliveryMethod enumeration value.
            DeliveryMethod = CType(CShort(Row("DeliveryMethod")), SmtpDeliveryMethod)
            IsDelayed = CBool(Row("IsDelayed"))
            IsActive = CBool(Row("IsActive"))
        End Sub

        Public Sub New(Optional ByVal ID As Short = -1)
            EmailAccountID = ID
        End Sub

        Public Sub New(ByVal Row As DataRow)
            LoadData(Row)
        End Sub

        ''' <summary>
        ''' Builds a single-row table that uses the same column names LoadData reads, from the
        ''' properties' backing fields.
        ''' </summary>
        Public Function ToDataTable() As DataTable
            Dim dt As New DataTable
            dt.Columns.Add("EmailAccountID", GetType(System.Int16))
            dt.Columns.Add("DisplayName", GetType(System.String))
            dt.Columns.Add("EmailAddress", GetType(System.String))
            dt.Columns.Add("Host", GetType(System.String))
            dt.Columns.Add("Username", GetType(System.String))
            dt.Columns.Add("Password", GetType(System.String))
            dt.Columns.Add("Domain", GetType(System.String))
            dt.Columns.Add("PickupDirectory", GetType(System.String))
            dt.Columns.Add("Port", GetType(System.Int32))
            dt.Columns.Add("DeliveryMethod", GetType(System.Int16))
            dt.Columns.Add("IsDelayed", GetType(System.Byte))
            dt.Columns.Add("IsActive", GetType(System.Byte))

            dt.Rows.Add(_EmailAccountID, _DisplayName, _EmailAddress, _Host, _Username, _Password, _Domain, _PickupDirectory, _Port, _DeliveryMethod, _IsDelayed, _IsActive)

            Return dt
        End Function

        ''' <summary>
        ''' Creates a new client on each call; the handler caches the result in its MailClient
        ''' property.
        ''' </summary>
        Public Function GetMailClient() As SmtpClient
            Dim MailClient As New SmtpClient
            MailClient.DeliveryMethod = DeliveryMethod

            ' Empty host or a non-positive port leave the SmtpClient defaults in place.
            If Host <> "" Then MailClient.Host = Host
            If Port > 0 Then MailClient.Port = Port
            If DeliveryMethod = SmtpDeliveryMethod.Network Then
                ' Credentials are set only for network delivery with a username; otherwise the
                ' client sends without explicit credentials.
                If Username <> "" Then
                    MailClient.Credentials = New NetworkCredential(Username, Password, Domain)
                End If
            ElseIf DeliveryMethod = SmtpDeliveryMethod.SpecifiedPickupDirectory Then
                ' For the pickup-directory method, the client writes messages to this folder
                ' instead of sending them over the network.
                MailClient.PickupDirectoryLocation = PickupDirectory
            End If

            Return MailClient
        End Function

        ''' <summary>
        ''' Used as the From address of every message built by the template overload of Send.
        ''' </summary>
        Public Function GetFromAddress() As MailAddress
            Return New MailAddress(EmailAddress, DisplayName)
        End Function
    End Class
End Namespace
