Imports System.Net
Imports System.Net.Sockets
Imports BrareNex.Libraries.Web.Emails
Imports BrareNex.Libraries.TransportObjects

''' <summary> A templated notification sent to an SMTP server on this machine (Debian's aiosmtpd, printing what it gets). </summary>
Public Class EmailTests

    <Fact>
    Public Sub TemplatedMail_ReachesTheSmtpServer()
        Dim Port As Integer
        Dim L As New TcpListener(IPAddress.Loopback, 0)
        L.Start() : Port = CType(L.LocalEndpoint, IPEndPoint).Port : L.Stop()

        Dim Psi As New ProcessStartInfo("/usr/bin/python3", "-m aiosmtpd -n -l 127.0.0.1:" & Port) With {
            .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True}
        Psi.EnvironmentVariables("PYTHONUNBUFFERED") = "1"
        Dim Received As New Text.StringBuilder
        Using Server As Process = Process.Start(Psi)
            AddHandler Server.OutputDataReceived, Sub(s, e)
                                                      SyncLock Received
                                                          Received.AppendLine(e.Data)
                                                      End SyncLock
                                                  End Sub
            Server.BeginOutputReadLine()
            Try
                WaitFor(Function() CanConnect(Port))

                Dim Account As New EmailAccount(1) With {.Host = "127.0.0.1", .Port = Port, .IsActive = True,
                                                         .EmailAddress = "agent@example.test", .DisplayName = "Agent"}
                Dim Handler As New EmailNotificationHandler(Nothing, Account) With {.RaiseExceptions = True}
                Dim Tags As New TagList
                Tags.TagsValues.Add(New DataFieldBase("Name", SqlDbType.VarChar, "Ann"))
                Tags.TagsValues.Add(New DataFieldBase("Due", SqlDbType.DateTime, New Date(2024, 7, 1)))
                Dim Template As New NotificationTemplate With {.Subject = "Reminder for [Name]", .IsHtml = False,
                    .Message = "Dear [Name], your task is due [Due|:yyyy-MM-dd]. Ref [Ref|;none]."}

                Handler.Send(Tags, {New EmailRecipient("ann@example.test", "Ann"), New EmailRecipient("not an address")}, Template:=Template)

                WaitFor(Function() Seen(Received, "Ref none."))
                Dim Mail As String
                SyncLock Received
                    Mail = Received.ToString()
                End SyncLock
                Assert.Contains("Subject: Reminder for Ann", Mail)
                Assert.Contains("Dear Ann, your task is due 2024-07-01. Ref none.", Mail)
                Assert.Contains("ann@example.test", Mail)
                Assert.DoesNotContain("not an address", Mail)
            Finally
                Server.Kill()
                Server.WaitForExit(5000)
            End Try
        End Using
    End Sub

    Private Shared Function Seen(Received As Text.StringBuilder, Text As String) As Boolean
        SyncLock Received
            Return Received.ToString().Contains(Text)
        End SyncLock
    End Function

    Private Shared Function CanConnect(Port As Integer) As Boolean
        Try
            Using C As New TcpClient("127.0.0.1", Port)
                Return True
            End Using
        Catch ex As SocketException
            Return False
        End Try
    End Function

    Private Shared Sub WaitFor(Condition As Func(Of Boolean))
        Dim Until As Date = Now.AddSeconds(20)
        While Not Condition()
            If Now > Until Then Throw New TimeoutException()
            Threading.Thread.Sleep(100)
        End While
    End Sub
End Class
