Imports System.Net
Imports System.Net.Sockets
Imports BrareNex.Libraries.Web.Emails
Imports BrareNex.Libraries.TransportObjects

''' <summary> A templated notification sent to an SMTP server on this machine (Debian's aiosmtpd, printing what it gets). </summary>
Public Class EmailTests

    <Fact>
    Public Sub TemplatedMail_ReachesTheSmtpServer()
        WithSmtpServer(
            Sub(Account, Received)
                Dim Handler As New EmailNotificationHandler(Nothing, Account) With {.RaiseExceptions = True}
                Dim Tags As New TagList
                ' The tag names Name and Due fill the bracketed [Name] and [Due] placeholders of
                ' the template.
                Tags.TagsValues.Add(New DataFieldBase("Name", SqlDbType.VarChar, "Ann"))
                Tags.TagsValues.Add(New DataFieldBase("Due", SqlDbType.DateTime, New Date(2024, 7, 1)))
                ' Per the asserts, [Name] takes the tag's value and [Due|:yyyy-MM-dd] formats the
                ' date with the text after |:, while [Ref|;none] has no Ref tag and falls back to
                ' the text after |;.
                Dim Template As New NotificationTemplate With {.Subject = "Reminder for [Name]", .IsHtml = False,
                    .Message = "Dear [Name], your task is due [Due|:yyyy-MM-dd]. Ref [Ref|;none]."}

                ' The second recipient is not an address; the test expects it never to reach the
                ' server while the valid one still does.
                Handler.Send(Tags, {New EmailRecipient("ann@example.test", "Ann"), New EmailRecipient("not an address")}, Template:=Template)

                ' The server prints asynchronously, so the test polls until the end of the body
                ' has arrived before reading anything.
                WaitFor(Function() Seen(Received, "Ref none."))
                Dim Mail As String
                ' The output handler appends on another thread, so reads take the same lock.
                SyncLock Received
                    Mail = Received.ToString()
                End SyncLock
                Assert.Contains("Subject: Reminder for Ann", Mail)
                Assert.Contains("Dear Ann, your task is due 2024-07-01. Ref none.", Mail)
                Assert.Contains("ann@example.test", Mail)
                Assert.DoesNotContain("not an address", Mail)
            End Sub)
    End Sub

    <Fact>
    Public Sub AsyncMail_SendsEveryBatch()
        WithSmtpServer(
            Sub(Account, Received)
                ' With one recipient per batch, the three recipients below go as three separate
                ' messages, hence one To: line waited for per address.
                Dim Handler As New EmailNotificationHandler(Nothing, Account) With {.SendAsyncMode = True, .TargetCountSplit = 1}
                Dim Template As New NotificationTemplate With {.Subject = "Batch", .IsHtml = False, .Message = "Hello"}

                Handler.Send(New TagList, {New EmailRecipient("a@example.test"), New EmailRecipient("b@example.test"),
                                           New EmailRecipient("c@example.test")}, Template:=Template)

                WaitFor(Function() Seen(Received, "To: a@example.test") AndAlso Seen(Received, "To: b@example.test") AndAlso
                                   Seen(Received, "To: c@example.test"))
            End Sub)
    End Sub

    ''' <summary> Runs Test with an account on an SMTP server started for it, and what that server printed; stops the server after. </summary>
    Private Shared Sub WithSmtpServer(Test As Action(Of EmailAccount, Text.StringBuilder))
        Dim Port As Integer
        Dim Received As New Text.StringBuilder
        ' StartSmtpServer fills Port, which the account below then uses.
        Using Server As Process = StartSmtpServer(Port, Received)
            Try
                ' The server needs time to start listening, so connections are polled first.
                WaitFor(Function() CanConnect(Port))
                Test(New EmailAccount(1) With {.Host = "127.0.0.1", .Port = Port, .IsActive = True,
                                              .EmailAddress = "agent@example.test", .DisplayName = "Agent"}, Received)
            Finally
                ' Kill sits in Finally so the server stops even when the test throws; the wait for
                ' exit is capped at five seconds.
                Server.Kill()
                Server.WaitForExit(5000)
            End Try
        End Using
    End Sub

    ''' <summary> Starts aiosmtpd on a free port of 127.0.0.1; what it prints goes into Received. </summary>
    Private Shared Function StartSmtpServer(ByRef Port As Integer, Received As Text.StringBuilder) As Process
        Dim L As New TcpListener(IPAddress.Loopback, 0)
        ' Binding to port 0 lets the system pick a free port; the listener is stopped so the SMTP
        ' server can bind that port itself.
        L.Start() : Port = CType(L.LocalEndpoint, IPEndPoint).Port : L.Stop()

        Dim Psi As New ProcessStartInfo("/usr/bin/python3", "-m aiosmtpd -n -l 127.0.0.1:" & Port) With {
            .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True}
        ' Unbuffered output makes the server print each message as it arrives; buffered output
        ' might not show up before WaitFor times out.
        Psi.EnvironmentVariables("PYTHONUNBUFFERED") = "1"
        Dim Server As Process = Process.Start(Psi)
        ' The handler is attached before BeginOutputReadLine so no line is missed; the null Data
        ' at the end of the stream is appended as an empty line.
        AddHandler Server.OutputDataReceived, Sub(s, e)
                                                  SyncLock Received
                                                      Received.AppendLine(e.Data)
                                                  End SyncLock
                                              End Sub
        Server.BeginOutputReadLine()
        Return Server
    End Function

    Private Shared Function Seen(Received As Text.StringBuilder, Text As String) As Boolean
        SyncLock Received
            Return Received.ToString().Contains(Text)
        End SyncLock
    End Function

    Private Shared Function CanConnect(Port As Integer) As Boolean
        Try
            ' The TcpClient constructor connects at once, and the connection is closed right away;
            ' it only shows that the port is open.
            Using C As New TcpClient("127.0.0.1", Port)
                Return True
            End Using
        Catch ex As SocketException
            Return False
        End Try
    End Function

    Private Shared Sub WaitFor(Condition As Func(Of Boolean))
        ' Polls every 100 ms and fails with TimeoutException after 20 seconds.
        Dim Until As Date = Now.AddSeconds(20)
        While Not Condition()
            If Now > Until Then Throw New TimeoutException()
            Threading.Thread.Sleep(100)
        End While
    End Sub
End Class
