Imports System.Data.SqlClient
Imports System.Net.Mail
Imports System.ComponentModel

Imports BrareNex.Common
Imports BrareNex.Common.DataExt
Imports BrareNex.Common.Web.Emails


Namespace Web.Emails
	''' <summary>
	''' Handles email sending and logging
	''' </summary>
	Public Class EmailNotificationHandler
		Public Property Account As EmailAccount = Nothing
		Public Property cnMain As SqlConnection = Nothing
		Public Property Transaction As SqlTransaction = Nothing
		''' <summary>
		''' SQL Table where notifications are archived
		''' </summary>
		Public Property TableName_Notification As String = "webEmailNotification"
		Public Property TableName_Recipients As String = "webEmailNotificationRecipient"
		''' <summary>
		''' Indicates that I/O exceptions should be raised instead of being sinked
		''' </summary>
		Public Property RaiseExceptions As Boolean = False
		''' <summary>
		''' Default template for sending notifications
		''' </summary>
		Public Property Notification As INotificationTemplate = Nothing
		''' <summary>
		''' Sets the default separator used for separating a default value in a file or tag name
		''' </summary>
		''' <remarks>This should be a string of two or more characters. Example: if a tag is named 
		''' "LastName|;No_LastName" for instance, the "No_LastName" will be treated as the default value to apply to 
		''' the generated output where the given value for the tag evaluates to an empty string</remarks>
		Public Property DefaultValueSep As String = "|;"
		Public Property FormatSep As String = "|:"
		''' <summary>
		''' Instance of SMTP Client instantiated to mail messages
		''' </summary>
		Public Property MailClient As SmtpClient = Nothing
		''' <summary>
		''' Gets or sets whether to send mails asynchronously
		''' </summary>
		Public Property SendAsyncMode() As Boolean = False
		''' <summary>
		''' Maximum amount of users to send email to per target split; mainly intended when sending emails
		''' through the SendAsyncMode. This prevents hitting the 500-address target limit when sending messages
		''' </summary>
		Public Property TargetCountSplit() As Integer = 100

		Public Sub New(ByVal cn As SqlConnection, ByVal EmailAccountID As Short, Optional ByVal AccountTableName As String = "setEmailAccount",
					   Optional ByRef trans As SqlTransaction = Nothing)
			cnMain = cn
			Transaction = trans
			Try
				' The table name goes into the SQL text, not a parameter, so it must be a valid
				' table identifier.
				Dim cm = New SqlCommand(FormatStr("SELECT * FROM {0} WHERE EmailAccountID = @ID", AccountTableName), cnMain, Transaction)
				cm.Parameters.Add("@ID", SqlDbType.SmallInt).Value = EmailAccountID
				Dim dt As DataTable = SQLRead(cm, "")
				' If no row matches, Account stays Nothing and every later send fails the account
				' check.
				If dt.Rows.Count > 0 Then Account = New EmailAccount(dt.Rows(0))
			Catch ex As Exception
				Throw ex
			End Try
		End Sub

		Public Sub New(ByVal cn As SqlConnection, ByVal EmailAccount As EmailAccount, Optional ByVal trans As SqlTransaction = Nothing)
			cnMain = cn
			Transaction = trans
			Account = EmailAccount
		End Sub

		''' <summary>
		''' Send email with given item's tags, using the selected template and recipient list
		''' </summary>
		''' <param name="Template">If nothing, this will attempt to use the Notification field for the template value
		''' </param>
		Public Sub Send(ByVal Item As Common.Transport.ITaggableObject, ByVal Recipients As IEnumerable(Of EmailRecipient),
						Optional ByVal AdditionalTags As List(Of DataFieldBase) = Nothing, Optional ByVal Template As INotificationTemplate = Nothing,
						Optional ByVal BlindRecipients As IEnumerable(Of EmailRecipient) = Nothing, Optional ByVal Attachments As List(Of Net.Mail.Attachment) = Nothing)
			Dim s As String = ""

			' An omitted template falls back to the default Notification template.
			If Template Is Nothing Then Template = Notification

			If Account Is Nothing OrElse Not Account.IsActive Then
				s = "Email Account settings not set or inactive"

			ElseIf Recipients.Count = 0 Then
				s = "No recipients to send the message to"

			ElseIf Template Is Nothing OrElse Not Template.IsActive OrElse Template.Message.Trim = "" Then
				s = "Message template not set up"
			End If

			' When RaiseExceptions is False, a failed check returns without sending and without
			' reporting.
			If s <> "" Then
				If RaiseExceptions Then Throw New Exception(s)

			Else
				Dim Subject As String = Generate(Item, Template.Subject, AdditionalTags, DefaultValueSep:=DefaultValueSep, FormatSep:=FormatSep)
				' Only the body is HTML-encoded, and only for HTML templates; the subject is not
				' encoded.
				Dim Message As String = Generate(Item, Template.Message, AdditionalTags, DefaultValueSep:=DefaultValueSep, FormatSep:=FormatSep, FormatForHtml:=Template.IsHtml)
				Dim RecipientBatches As New List(Of List(Of EmailRecipient))
				Dim CurBatch As New List(Of EmailRecipient)

				' Example: 250 recipients with TargetCountSplit 100 give batches of 100, 100 and
				' 50.
				For iRecip As Integer = 0 To Recipients.Count - 1
					If CurBatch.Count >= TargetCountSplit Then
						RecipientBatches.Add(CurBatch)
						CurBatch = New List(Of EmailRecipient)
					End If
					CurBatch.Add(Recipients(iRecip))
				Next
				If CurBatch.Count > 0 Then RecipientBatches.Add(CurBatch)

				' One message object is reused for every batch, with its address lists reset each
				' time.
				Dim Msg = New System.Net.Mail.MailMessage()
				Msg.IsBodyHtml = Template.IsHtml
				Msg.Subject = Subject
				Msg.Body = Message
				Msg.From = Account.GetFromAddress()

				If Attachments IsNot Nothing Then
					For iAttach As Integer = 0 To Attachments.Count - 1
						Msg.Attachments.Add(Attachments(iAttach))
					Next
				End If

				If BlindRecipients IsNot Nothing Then
					For iBlind As Integer = 0 To BlindRecipients.Count - 1
						If BlindRecipients(iBlind).IsValidEmail Then Msg.Bcc.Add(BlindRecipients(iBlind).ToAddress)
					Next
				End If

				For iBatch As Integer = 0 To RecipientBatches.Count - 1
					Msg.To.Clear()
					' Blind recipients stay only on the first batch, so each of them receives one
					' copy rather than one per batch.
					If iBatch > 0 Then Msg.Bcc.Clear()
					Msg.CC.Clear()
					For iRecip As Integer = 0 To RecipientBatches(iBatch).Count - 1
						If RecipientBatches(iBatch)(iRecip).IsValidEmail Then Msg.To.Add(RecipientBatches(iBatch)(iRecip).ToAddress)
					Next
					' Batches with no valid address are skipped; invalid addresses are dropped
					' without error.
					If Msg.To.Count > 0 OrElse Msg.CC.Count > 0 OrElse Msg.Bcc.Count > 0 Then
						' Delayed accounts always take the synchronous path, because their
						' messages are written to the database rather than sent.
						If Not SendAsyncMode OrElse Account.IsDelayed Then
							Send(Msg)

						Else
							SendAsync(New AsyncMailInfo() With {
												.Message = Msg,
												.RecipientBatches = RecipientBatches
											}, True)
							' Async mode sends only the first batch here; the completion handler
							' sends the remaining batches one after another, reusing the same
							' message and batch list.
							Exit For
						End If
					End If
				Next
			End If
		End Sub

		Public Sub Send(ByVal Msg As MailMessage)
			Dim s As String = ""
			Try
				If Account Is Nothing OrElse Not Account.IsActive Then
					s = "Email Account settings not set or inactive"

				ElseIf Not Account.IsDelayed AndAlso MailClient Is Nothing Then
					' The client is created on first use and kept for later calls; delayed
					' accounts never need one.
					MailClient = Account.GetMailClient()
				End If

				If s <> "" Then
					If RaiseExceptions Then Throw New Exception(s)
					Exit Sub
				End If

				If Account.IsDelayed Then
					' The To notification row is written even when To is empty; its identity
					' becomes the foreign key for the recipient rows.
					Dim cm As New SqlCommand(FormatStr(
							"INSERT INTO {0} (EmailAccountID, Subject, Message) " & _
							"VALUES (@EmailAccountID, @Subject, @Message);SELECT SCOPE_IDENTITY()", TableName_Notification), cnMain, Transaction)
					cm.Parameters.Add("@EmailAccountID", SqlDbType.SmallInt).Value = Account.EmailAccountID
					cm.Parameters.Add("@Subject", SqlDbType.VarChar).Value = Msg.Subject
					cm.Parameters.Add("@Message", SqlDbType.Text).Value = Msg.Body
					Dim iID As Integer = cm.ExecuteScalar()

					cm = New SqlCommand(FormatStr(
							"INSERT INTO {0} (EmailNotificationID, RecipientName, Email) " & _
							"VALUES (@ID, @RecipientName, @Email)", TableName_Recipients), cnMain, Transaction)
					cm.Parameters.Add("@ID", SqlDbType.Int).Value = iID
					' These parameters are added once and given new values for each recipient.
					cm.Parameters.Add("@RecipientName", SqlDbType.VarChar)
					cm.Parameters.Add("@Email", SqlDbType.VarChar)
					For i As Integer = 0 To Msg.To.Count - 1
						cm.Parameters("@RecipientName").Value = Msg.To(i).DisplayName
						cm.Parameters("@Email").Value = Msg.To(i).Address
						cm.ExecuteNonQuery()
					Next

					' store bcc as separate messages, one email per recipient
					If Msg.Bcc.Count > 0 Then
						For i As Integer = 0 To Msg.Bcc.Count - 1
							cm = New SqlCommand(FormatStr(
									"INSERT INTO {0} (EmailAccountID, Subject, Message) " & _
									"VALUES (@EmailAccountID, @Subject, @Message);SELECT SCOPE_IDENTITY()", TableName_Notification), cnMain, Transaction)
							cm.Parameters.Add("@EmailAccountID", SqlDbType.SmallInt).Value = Account.EmailAccountID
							cm.Parameters.Add("@Subject", SqlDbType.VarChar).Value = Msg.Subject
							cm.Parameters.Add("@Message", SqlDbType.Text).Value = Msg.Body
							iID = cm.ExecuteScalar()

							cm = New SqlCommand(FormatStr(
									"INSERT INTO {0} (EmailNotificationID, RecipientName, Email) " & _
									"VALUES (@ID, @RecipientName, @Email)", TableName_Recipients), cnMain, Transaction)
							cm.Parameters.Add("@ID", SqlDbType.Int).Value = iID
							cm.Parameters.Add("@RecipientName", SqlDbType.VarChar).Value = Msg.Bcc(i).DisplayName
							cm.Parameters.Add("@Email", SqlDbType.VarChar).Value = Msg.Bcc(i).Address
							cm.ExecuteNonQuery()
						Next
					End If

				Else
					' or send it to the server
					If Not SendAsyncMode Then
						MailClient.Send(Msg)
					Else
						SendAsync(New AsyncMailInfo() With {.Message = Msg}, True)
					End If
				End If
			Catch ex As Exception
				' Send and database errors are swallowed unless RaiseExceptions is set.
				If RaiseExceptions Then Throw ex
			End Try
		End Sub

		Private Sub SendAsync(ByVal Info As AsyncMailInfo, ByVal IsFirstCall As Boolean)
			If MailClient Is Nothing Then MailClient = Account.GetMailClient()
			' The handler is attached only at the start of a chain, so it does not fire more than
			' once per completed send.
			If IsFirstCall Then AddHandler MailClient.SendCompleted, AddressOf MailClient_SendAsyncCompleted
			MailClient.SendAsync(Info.Message, Info)
		End Sub

		Private Sub MailClient_SendAsyncCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
			Try
				' UserState is the AsyncMailInfo passed to SendAsync.
				Dim Info As AsyncMailInfo = e.UserState
				' Batch 0 is the one that just finished sending, so it is dropped before the next
				' batch is loaded. A single message sent without batches has an empty list and
				' goes straight to cleanup.
				If Info.RecipientBatches.Count > 0 Then Info.RecipientBatches.RemoveAt(0)

				If Info.RecipientBatches.Count > 0 Then
					Info.Message.To.Clear()
					' Blind recipients are cleared for every later batch, as in the synchronous
					' loop.
					Info.Message.Bcc.Clear()
					Info.Message.CC.Clear()
					For iRecip As Integer = 0 To Info.RecipientBatches(0).Count - 1
						If Info.RecipientBatches(0)(iRecip).IsValidEmail Then Info.Message.To.Add(Info.RecipientBatches(0)(iRecip).ToAddress)
					Next
					' The client takes the next send only after this handler has returned, so the next
					' batch starts a moment later on the thread pool.
					Task.Delay(100).ContinueWith(Sub(t) SendAsync(Info, False))
				Else
					RemoveHandler MailClient.SendCompleted, AddressOf MailClient_SendAsyncCompleted
					' The client is disposed once the last batch completes, and a later send makes a
					' new one.
					MailClient.Dispose()
					MailClient = Nothing
				End If
			Catch ex As Exception
				' sink error
			End Try
		End Sub

		''' <summary>
		''' Class used in async mode
		''' </summary>
		Friend Class AsyncMailInfo
			Public Property Message As MailMessage = Nothing
			''' <summary>
			''' Index 0 is always the batch currently being sent.
			''' </summary>
			Public Property RecipientBatches As New List(Of List(Of EmailRecipient))
		End Class
	End Class
End Namespace
