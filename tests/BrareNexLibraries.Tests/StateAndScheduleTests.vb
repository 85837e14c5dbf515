''' <summary> Name/value state kept as text or as an encrypted key, and the schedule rules of background jobs. </summary>
Public Class StateAndScheduleTests

    <Fact>
    Public Sub StateSerializer_RoundTripsThroughTextAndKeys()
        Dim State As New StateSerializer
        State.SetValue("Page", 3)
        State.SetValue("Filter", "Name = 'x'")
        ' Setting Page again replaces the value, so the text below holds 4.
        State.SetValue("Page", 4)

        Dim Back As New StateSerializer(State.ToString())
        Assert.Equal("4", Back.GetValue("Page"))
        ' A missing name gives the default passed as the second argument.
        Assert.Equal("none", Back.GetValue("Missing", "none"))
        ' The text form is [name]=value pairs separated by |, and the value keeps its spaces and
        ' quotes.
        Assert.Equal("Name = 'x'", StateSerializer.CreateFromString("[Page]=4|[Filter]=Name = 'x'").GetValue("Filter"))

        Dim FromKey = StateSerializer.CreateFromKey(State.ToKey("pw"), "pw")
        Assert.Equal("4", FromKey.GetValue("Page"))
        ' A key read with a different password throws UnauthorizedAccessException.
        Assert.Throws(Of UnauthorizedAccessException)(Sub() StateSerializer.CreateFromKey(State.ToKey("pw"), "other"))

        Dim Rij As New StateSerializer
        ' A key made with a second argument must be read with the same one.
        Rij.FromKey(State.ToKey("pw", "init"), "pw", "init")
        Assert.Equal("Name = 'x'", Rij.GetValue("Filter"))

        Dim Note As New StateSerializer
        ' A line break inside a value survives the text round trip.
        Note.SetValue("Note", "two" & vbCrLf & "lines")
        Assert.Equal("two" & vbCrLf & "lines", New StateSerializer(Note.ToString()).GetValue("Note"))
    End Sub

    <Fact>
    Public Sub ScheduledTask_DueByIntervalDayAndTime()
        Dim Every2h As New ScheduledTask(ScheduleIntervalEnum.Every_2_Hours, "00:00")
        Assert.Equal("Every 2 Hours", Every2h.ToString())
        ' A task that has never run is due at once.
        Assert.True(Every2h.ExecuteNow())
        ' 90 minutes since the last run is under two hours, so the task is not due; at 121 minutes
        ' it is.
        Every2h.dtmLastExecuted = Now.AddMinutes(-90)
        Assert.False(Every2h.ExecuteNow())
        Every2h.dtmLastExecuted = Now.AddMinutes(-121)
        Assert.True(Every2h.ExecuteNow())

        Dim Daily As New ScheduledTask(ScheduleIntervalEnum.Daily, "00:00") With {.dtmLastExecuted = Today.AddDays(-1)}
        Assert.True(Daily.ExecuteNow())
        Daily.dtmLastExecuted = Now
        Assert.False(Daily.ExecuteNow())

        ' Casts tomorrow's weekday number to the enum: on a Saturday (6), (6 + 1) Mod 7 is 0,
        ' Sunday, so the enum is expected to number weekdays as DayOfWeek does, and that task is
        ' not due today.
        Dim OtherDay As New ScheduledTask(CType((CInt(Today.DayOfWeek) + 1) Mod 7, ScheduleIntervalEnum), "00:00")
        Assert.False(OtherDay.ExecuteNow())
        Assert.Equal("Every day @ 00:00", Daily.ToString())
        ' RunAt accepts only an HH:mm time, so 8pm and 25:00 are rejected with
        ' InvalidCastException.
        Assert.Throws(Of InvalidCastException)(Sub() Daily.RunAt = "8pm")
        Assert.Throws(Of InvalidCastException)(Sub() Daily.RunAt = "25:00")
        ' FormatString replaces [d] with today's day of the month.
        Assert.Equal("day " & Now.Day.ToString(), ScheduledTask.FormatString("day [d]"))
    End Sub
End Class
