Imports BrareNex.Libraries
Imports W = BrareNex.SharedControls.Web

Public Class DialogTests

    <Fact>
    Sub ScheduleControlLoadsAndStoresAScheduledTask()
        Dim S As New ScheduleControl
        Dim F = Host(S)
        ' A byte day and a time string give a Monthly task on day 15 that runs at 06:30, as the
        ' next three asserts check.
        S.LoadFromObject(New ScheduledTask(CByte(15), "06:30"))
        Assert.Equal(ScheduleIntervalEnum.Monthly, S.ExecutionInterval)
        ' DayOfMonth is a Short, hence the 15S literal.
        Assert.Equal(15S, S.DayOfMonth)
        Assert.Equal("06:30", S.RunAt)
        ' The interval is changed on the control and then copied into a new, empty task by
        ' UpdateObjectProperties.
        S.ExecutionInterval = ScheduleIntervalEnum.Every_4_Hours
        Dim T As New ScheduledTask
        S.UpdateObjectProperties(T)
        Assert.Equal(ScheduleIntervalEnum.Every_4_Hours, T.ExecuteWhen)
        ' ToString turns the enum name Every_4_Hours into the words "Every 4 Hours". For this
        ' interval dtmCustom stays empty.
        Assert.Equal("Every 4 Hours", T.ToString())
        Assert.Equal("", T.dtmCustom)
        F.Close()
    End Sub

    <Fact>
    Sub DeleteBoxReturnsTheChosenMethodAndReason()
        Dim Reasons As New DataTable
        Reasons.Columns.Add("ReasonID", GetType(Integer)) : Reasons.Columns.Add("Reason", GetType(String))
        ' The reason lookup has ReasonID and Reason columns. SelectItem(6) below picks "Left the
        ' company" by its ID.
        Reasons.Rows.Add(4, "Duplicate") : Reasons.Rows.Add(6, "Left the company")
        Dim Items As New List(Of ComboItem) From {New ComboItem(10, "Ada"), New ComboItem(11, "Alan")}
        Dim D As New DeleteBox("People", Items, True, True, False, Reasons)
        Dim Listed As New List(Of String)
        WithModal(Sub() D.ShowDialog(),
                  Sub(Dlg)
                      Dim L = Part(Of ListViews.PRListView)(Dlg, "lvwItems")
                      For n = 0 To L.Items.Count - 1
                          ' The dialog lists each item's text in its Description cell, in the
                          ' order of the list passed in.
                          Listed.Add(CStr(L.Items(n)("Description").Value))
                      Next
                      ' Checking biDelete chooses the method that MethodID reports as 0. Choosing
                      ' reason 6 is reported as the Short 6S.
                      Part(Of DevComponents.DotNetBar.ButtonItem)(Dlg, "biDelete").Checked = True
                      Part(Of PRCombobox)(Dlg, "cboReason").SelectItem(6)
                      Press(Dlg, "Delete")
                  End Sub)
        Assert.Equal(DialogResult.OK, D.DialogResult)
        Assert.Equal({"Ada", "Alan"}, Listed)
        Assert.Equal(0, D.MethodID)
        Assert.Equal(6S, D.ReasonID)
        ' The check runs after the dialog has closed. The form's parts stay reachable until
        ' Dispose, and biUndelete is disabled once Delete was chosen.
        Assert.False(Part(Of DevComponents.DotNetBar.ButtonItem)(D, "biUndelete").Enabled)
        D.Dispose()
    End Sub

    <Fact>
    Sub DialogsClosedByTheirOwnButtonsAnswerAndEnableTheirOwner()
        Dim Owner = Host(New HtmlTextbox)
        Dim D As New DeleteBox("People", New List(Of ComboItem) From {New ComboItem(10, "Ada")})
        ' ShowDialog(Owner) disables the owner while the dialog is open. The Owner.Enabled asserts
        ' after each dialog check that it is enabled again.
        WithModal(Sub() D.ShowDialog(Owner), Sub(Dlg) Press(Dlg, "Cancel"))
        Assert.Equal(DialogResult.Cancel, D.DialogResult)
        Assert.True(Owner.Enabled)
        D.Dispose()

        ' The hosted textbox is the owner form's first child, so it can be taken from Controls(0).
        Dim T = CType(Owner.Controls(0), HtmlTextbox)
        T.Text = "<html><body>old</body></html>"
        ' ZoomEditor opens a larger editor on the same HTML. Ok copies txtHtml back into T.
        WithModal(Sub() T.ZoomEditor(),
                  Sub(Dlg)
                      Part(Of HtmlTextbox)(Dlg, "txtHtml").Text = "<html><body>new</body></html>"
                      Press(Dlg, "Ok")
                  End Sub)
        Assert.Contains("new", T.InnerHtml)
        Assert.True(Owner.Enabled)

        Dim Link As String = Nothing
        ' With no argument, the typed address becomes both the href and the link text.
        WithModal(Sub() Link = TextEditors.Html_Hyperlink.PromptForLink(),
                  Sub(Dlg)
                      Part(Of PRTextbox)(Dlg, "txtAddress").Text = "http://example.org"
                      Press(Dlg, "Ok")
                  End Sub)
        Assert.Equal("<a href=""http://example.org"">http://example.org</a>", Link)
        Assert.True(Owner.Enabled)
        ' An existing link opens with its address, target, tooltip and text, and OK keeps them.
        Dim Old As String = "<a href=""http://example.org/a"" target = ""_blank"" title=""Home page"">Home</a>"
        ' Pressing Ok on an existing link returns the very same string. This includes the spaced
        ' "target = ", which is checked by exact equality.
        WithModal(Sub() Link = TextEditors.Html_Hyperlink.PromptForLink(Old), Sub(Dlg) Press(Dlg, "Ok"))
        Assert.Equal(Old, Link)
        Owner.Close()
    End Sub

    ''' <summary>
    ''' RenderControl writes the control's markup into an HtmlTextWriter over a StringWriter, with
    ''' no page needed. The collected text is returned.
    ''' </summary>
    Private Shared Function Render(ByVal C As System.Web.UI.Control) As String
        Dim SW As New StringWriter
        C.RenderControl(New System.Web.UI.HtmlTextWriter(SW))
        Return SW.ToString()
    End Function

    <Fact>
    Sub WebControlsRenderToHtml()
        Dim Title As New W.TitleBar With {.Text = "Reports", .ImageUrl = "img/rep.png", .NavigateUrl = "http://localhost/reports"}
        Dim Html = Render(Title)
        Assert.Contains("img/rep.png", Html)
        Assert.Contains(">Reports</a>", Html)

        Dim Legend As New W.LegendViewer With {.ColumnCount = 2}
        ' Visible = -1 is True in Visual Basic. Booked and Again share the same first two
        ' constructor arguments, and only Booked appears in the output.
        Legend.AddItem(New W.LegendItem(1, 1, "Booked", Color.Red) With {.Visible = -1})
        Legend.AddItem(New W.LegendItem(1, 1, "Again", Color.Blue) With {.Visible = -1})
        Legend.AddItem(New W.LegendItem(2, 1, "Free", Color.White) With {.Visible = -1})
        ' This item never sets Visible, and it is not rendered.
        Legend.AddItem(New W.LegendItem(3, 1, "Hidden", Color.Black))
        Html = Render(Legend)
        Assert.Contains("Booked", Html)
        Assert.DoesNotContain("Again", Html)
        Assert.DoesNotContain("Hidden", Html)
        ' The White item's colour name appears in a "White.color.ashx" image address in the
        ' markup.
        Assert.Contains("White.color.ashx", Html)

        Dim Item As New W.TextImageItem With {.ID = "itm", .Text = "Open", .ImageUrl = "open.png", .NavigateUrl = "http://localhost/open",
                                                 .TextImageRelation = TextImageRelation.ImageBeforeText}
        ' OnLoad is protected and no page life cycle runs here, so it is called through
        ' reflection. Its child cells must exist before rendering.
        Item.GetType().GetMethod("OnLoad", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(Item, {EventArgs.Empty})
        Html = Render(Item)
        ' The pattern expects one row holding the image cell (its id containing itm_tcImage, built
        ' from ID) before the text cell. This matches ImageBeforeText.
        Assert.Matches("(?s)<tr>\s*<td[^>]*itm_tcImage.*open\.png.*</td>\s*<td.*Open.*</td>\s*</tr>", Html)

        Dim State As New W.StateHandlingControl
        State("Page") = 3
        State("Sort") = "Name"
        ' Value carries the whole state. A new control given the same Value reads Page back, and
        ' CStr turns the 3 into "3".
        Assert.Equal("3", CStr(New W.StateHandlingControl With {.Value = State.Value}("Page")))
        Assert.Equal("Name", CStr(State.GetState().GetValue("Sort")))
        ' The two-argument indexer returns the given default for a key never set.
        Assert.Equal("none", CStr(State("Missing", "none")))
    End Sub

    ''' <summary>
    ''' Order supplies the tag values. OrderNo 1042 and Customer "Ada" replace [OrderNo] and
    ''' [Customer] in the template.
    ''' </summary>
    Private Class Order
        Implements BrareNex.Common.Transport.ITaggableObject
        Public Function GetTagsValues() As List(Of DataFieldBase) Implements BrareNex.Common.Transport.ITaggableObject.GetTagsValues
            Return New List(Of DataFieldBase) From {New DataField("OrderNo", SqlDbType.Int) With {.Value = 1042}, New DataField("Customer", SqlDbType.VarChar) With {.Value = "Ada"}}
        End Function
    End Class

    <Fact>
    Sub EmailNotificationsSendThroughSmtp()
        Dim Port = New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        ' Binding to port 0 lets the system choose a free port. The listener is stopped so the
        ' SMTP server can bind that port.
        Port.Start() : Dim P = CType(Port.LocalEndpoint, Net.IPEndPoint).Port : Port.Stop()
        ' python3 -u keeps output unbuffered, so the server's printout of each received message
        ' reaches the handler as it happens.
        Dim Smtp = Process.Start(New ProcessStartInfo("/usr/bin/python3", "-u -m aiosmtpd -n -l 127.0.0.1:" & P) With {
                                 .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True})
        Dim Out As New Text.StringBuilder
        ' Output lines arrive on another thread, so appends go through SyncLock on the builder.
        AddHandler Smtp.OutputDataReceived, Sub(s, e)
                                                SyncLock Out
                                                    Out.AppendLine(e.Data)
                                                End SyncLock
                                            End Sub
        Smtp.BeginOutputReadLine()
        Try
            ' The pause gives the server time to start listening before Send connects.
            Threading.Thread.Sleep(1500)
            Dim Acc As New W.Emails.EmailAccount With {.Host = "127.0.0.1", .Port = P, .EmailAddress = "agent@example.test", .DisplayName = "Agent"}
            ' RaiseExceptions = True makes the empty-recipient send below throw.
            Dim H As New W.Emails.EmailNotificationHandler(Nothing, Acc) With {.RaiseExceptions = True}
            H.Notification = New W.Emails.NotificationTemplate With {.Subject = "Order [OrderNo]", .Message = "Dear [Customer], done.", .IsHtml = False}
            H.Send(New Order, {New W.Emails.EmailRecipient("ada@example.test", "Ada")})
            Dim Deadline = Now.AddSeconds(10)
            ' Polling waits up to 10 seconds for the message body to appear in the server's
            ' output.
            Do Until Out.ToString().Contains("Dear Ada, done.") OrElse Now > Deadline
                Threading.Thread.Sleep(100)
            Loop
            Dim Got = Out.ToString()
            Assert.Contains("Subject: Order 1042", Got)
            Assert.Contains("ada@example.test", Got)
            Assert.Contains("Dear Ada, done.", Got)
            ' Assert.Throws(Of Exception) needs the exact base type. An empty recipient array
            ' throws with the message shown.
            Dim Ex = Assert.Throws(Of Exception)(Sub() H.Send(New Order, New W.Emails.EmailRecipient() {}))
            Assert.Equal("No recipients to send the message to", Ex.Message)
        Finally
            ' The server is killed in Finally, so it ends even when an assert fails.
            Smtp.Kill()
            Smtp.WaitForExit()
        End Try
    End Sub

End Class
