''' <summary>
''' Describes a recurring or one-off run schedule and decides, each time ExecuteNow is polled,
''' whether a job is due. ExecuteWhen picks the kind of schedule: not scheduled, daily, weekday,
''' monthly on DayOfMonth, a yearly MM-dd date in dtmCustom, or interval values of 30 and above
''' whose enum names encode a repeat period. RunAt holds the HH:mm time for the non-interval kinds,
''' and dtmLastExecuted stops the same occurrence from firing twice. ExecuteNow never updates
''' dtmLastExecuted, so the caller must record each run. The DataRow helpers load and store the
''' settings using the columns that AddColumnsToTable defines.
''' </summary>
<Serializable()>
Public Class ScheduledTask
    Private _ExecuteWhen As ScheduleIntervalEnum
    Public Property ExecuteWhen() As ScheduleIntervalEnum
        Get
            Return _ExecuteWhen
        End Get
        Set(ByVal Value As ScheduleIntervalEnum)
            _ExecuteWhen = Value
            ' Interval values of 10 or below need neither a day of month nor a custom date, so
            ' both are cleared. Custom and Monthly each clear only the field the other kind uses.
            ' DayOfMonth is not touched for Monthly, so the task keeps whatever day it already
            ' had.
            If Value <= 10 Then
                _DayOfMonth = 0
                _dtmCustom = ""
            ElseIf Value = ScheduleIntervalEnum.Custom Then
                _DayOfMonth = 0
            ElseIf Value = ScheduleIntervalEnum.Monthly Then
                _dtmCustom = ""
            End If
        End Set
    End Property

    Private _dtmCustom As String
    Private _DayOfMonth As Byte
    Private _RunAt As String

    Public Property RunAt() As String
        Get
            Return _RunAt
        End Get
        Set(ByVal value As String)
            ' The length, the colon and the hour and minute limits are checked here.
            If value.Length <> 5 OrElse value(2) <> ":" OrElse Val(Left(value, 2)) > 23 OrElse Val(Right(value, 2)) > 59 Then
                Throw New InvalidCastException("Invalid time format. (Use HH:mm)")
            Else
                _RunAt = value
            End If
        End Set
    End Property
    Public Property dtmCustom() As String
        Get
            Return _dtmCustom
        End Get
        Set(ByVal value As String)
            ' The MM-dd text is checked by putting the current year in front of it, so "02-29"
            ' passes only in a leap year. An empty value returns without changing the stored date
            ' instead of throwing.
            If value.Length <> 5 OrElse Not IsDate(Today.ToString("yyyy") & "-" & value) Then
                If value.Length = 0 Then
                    Return
                End If
                Throw New InvalidCastException("Invalid date format. (Use MM-dd)")
            Else
                _dtmCustom = value
            End If
        End Set
    End Property
    Public Property DayOfMonth() As Byte
        Get
            Return _DayOfMonth
        End Get
        Set(ByVal value As Byte)
            ' The cap of 28 means the chosen day exists in every month. An out-of-range value such
            ' as 31 becomes 1 for a Monthly task and 0 otherwise, so ExecuteWhen should be set
            ' before this property.
            If value > 0 And value <= 28 Then
                _DayOfMonth = value
            Else
                If _ExecuteWhen = ScheduleIntervalEnum.Monthly Then
                    _DayOfMonth = 1
                Else
                    _DayOfMonth = 0
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' A null value means the task has never run, which ExecuteNow treats as due at once for
    ''' interval schedules.
    ''' </summary>
    Public Property dtmLastExecuted() As DateTime_Nullable = System.DBNull.Value

    ''' <summary>
    ''' Makes ExecuteNow return True whatever the schedule. It is read from the RunASAP column, but
    ''' WriteToDataRow always stores 0.
    ''' </summary>
    Public Property RunASAP() As Boolean = False

    Public Sub New()
        ClearObject()
    End Sub
    ''' <summary>
    ''' These constructors assign the backing fields directly, so RunAt, dtmCustom and DayOfMonth
    ''' skip the checks their setters perform.
    ''' </summary>
    Public Sub New(ByVal mExecWhen As ScheduleIntervalEnum, ByVal mExecAt As String)
        _ExecuteWhen = mExecWhen
        _RunAt = mExecAt
        _dtmCustom = ""
        _DayOfMonth = 0
        _dtmLastExecuted = System.DBNull.Value
    End Sub
    Public Sub New(ByVal mExecDate As String, ByVal mExecAt As String)
        _ExecuteWhen = ScheduleIntervalEnum.Custom
        _RunAt = mExecAt
        _dtmCustom = mExecDate
        _DayOfMonth = 0
        _dtmLastExecuted = System.DBNull.Value
    End Sub
    ''' <summary>
    ''' This overload is chosen by a Byte first argument, while a String first argument selects the
    ''' Custom-date constructor.
    ''' </summary>
    Public Sub New(ByVal mDayOfMonth As Byte, ByVal mExecAt As String)
        _ExecuteWhen = ScheduleIntervalEnum.Monthly
        _RunAt = mExecAt
        _dtmCustom = ""
        _DayOfMonth = mDayOfMonth
        _dtmLastExecuted = System.DBNull.Value
    End Sub
    Public Sub New(ByVal Row As System.Data.DataRow)
        LoadFromDataRow(Row)
    End Sub

    ''' <summary>
    ''' The defaults are inactive, 20:00, no day, no custom date and never executed.
    ''' </summary>
    Public Overridable Sub ClearObject()
        _ExecuteWhen = ScheduleIntervalEnum.NotScheduled
        _dtmCustom = ""
        _RunAt = "20:00"
        _DayOfMonth = 0
        _dtmLastExecuted = System.DBNull.Value
        _RunASAP = False
    End Sub

    Public Shared Function FormatString(ByVal s As String) As String
        Dim DTM As Date
        Dim sNewString As String
        DTM = Now
        ' Now is read once, so every token reflects the same moment. Longer tokens go before their
        ' prefixes: if @yy ran first, "@yyyy" would become the two-digit year followed by a
        ' literal "yy".
        sNewString = s.Replace("@yyyy", DTM.ToString("yyyy")).Replace("@yy", DTM.ToString("yy"))
        sNewString = sNewString.Replace("@MMMM", DTM.ToString("MMMM")).Replace("@MMM", DTM.ToString("MMM")).Replace("@MM", DTM.ToString("MM"))
        ' The % makes the single d a custom day-without-leading-zero format instead of the
        ' standard short-date pattern.
        sNewString = sNewString.Replace("@dddd", DTM.ToString("dddd")).Replace("@ddd", DTM.ToString("ddd")).Replace("@dd", DTM.ToString("dd")).Replace("@d", DTM.ToString("%d"))
        sNewString = sNewString.Replace("@HH", DTM.ToString("HH")).Replace("@hh", DTM.ToString("hh"))
        ' Replace is case-sensitive, so @mm (minutes) and @MM (months) stay distinct.
        sNewString = sNewString.Replace("@mm", DTM.ToString("mm"))
        sNewString = sNewString.Replace("@ss", DTM.ToString("ss"))
        sNewString = sNewString.Replace("@tt", DTM.ToString("tt"))

        sNewString = sNewString.Replace("[yyyy]", DTM.ToString("yyyy")).Replace("[yy]", DTM.ToString("yy"))
        sNewString = sNewString.Replace("[MMMM]", DTM.ToString("MMMM")).Replace("[MMM]", DTM.ToString("MMM")).Replace("[MM]", DTM.ToString("MM"))
        sNewString = sNewString.Replace("[dddd]", DTM.ToString("dddd")).Replace("[ddd]", DTM.ToString("ddd")).Replace("[dd]", DTM.ToString("dd")).Replace("[d]", DTM.ToString("%d"))
        sNewString = sNewString.Replace("[HH]", DTM.ToString("HH")).Replace("[hh]", DTM.ToString("hh"))
        sNewString = sNewString.Replace("[mm]", DTM.ToString("mm"))
        sNewString = sNewString.Replace("[ss]", DTM.ToString("ss"))
        sNewString = sNewString.Replace("[tt]", DTM.ToString("tt"))

        Return sNewString
    End Function

    Public Overrides Function ToString() As String
        If _ExecuteWhen = ScheduleIntervalEnum.NotScheduled Then
            Return "Inactive"
        ElseIf _ExecuteWhen = ScheduleIntervalEnum.Daily Then
            Return "Every day @ " & _RunAt
        ElseIf _ExecuteWhen = ScheduleIntervalEnum.Monthly Then
            Dim dayth As String = "th"
            ' The suffix follows English ordinals up to 28, so 11 gives "11th" and 22 gives
            ' "22nd".
            Select Case _DayOfMonth
                Case 1, 21
                    dayth = "st"
                Case 2, 22
                    dayth = "nd"
                Case 3, 23
                    dayth = "rd"
            End Select
            Return _DayOfMonth.ToString.Trim & dayth & " of Every Month @ " & _RunAt
        ElseIf _ExecuteWhen = ScheduleIntervalEnum.Custom Then
            ' The leap year 2000 only lets the MM-dd text parse into a date for formatting.
            Dim d As Date = CDate("2000-" & _dtmCustom)
            Dim sNewDate As String = Format(d, "dd") & " " & Format(d, "MMMM") & " @ " & _RunAt
            Return sNewDate
        ElseIf _ExecuteWhen >= 30 Then
            Return _ExecuteWhen.ToString.Replace("_", " ")
        Else
            Return _ExecuteWhen.ToString & "s @ " & _RunAt
        End If
    End Function

    Public Overridable Function ExecuteNow() As Boolean
        Dim bRunNow As Boolean = False
        Dim bSameMinute As Boolean = False
        If _RunASAP Then Return True
        If _ExecuteWhen = ScheduleIntervalEnum.NotScheduled Then
            'Do NOT run
        ElseIf _ExecuteWhen = ScheduleIntervalEnum.Monthly AndAlso Now.Day = DayOfMonth Then
            bSameMinute = True
        ElseIf _ExecuteWhen = ScheduleIntervalEnum.Custom Then
            ' The month comes from the first two characters of the MM-dd text and the day from the
            ' last two.
            If Val(_dtmCustom.Substring(0, 2)) = Now.Month And _
                Val(Right(_dtmCustom, 2)) = Now.Day Then
                bSameMinute = True
            End If
        ElseIf _ExecuteWhen = Now.DayOfWeek Or _
            _ExecuteWhen = ScheduleIntervalEnum.Daily Or _
            _ExecuteWhen >= 30 Then
            bSameMinute = True
        End If

        ' bSameMinute actually means that today qualifies. The time test below runs only when it
        ' is set.
        If Not bSameMinute Then
            Return bRunNow
        End If

        'Compare current time with activation time
        If _ExecuteWhen < 30 Then
            Dim activationDTM As DateTime_Nullable = New DateTime(Now.Year, Now.Month, Now.Day, _
                                                                  CInt(Val(Left(_RunAt, 2))), _
                                                                  CInt(Val(Right(_RunAt, 2))), 0, 0)

            ' With RunAt "20:00" this becomes true from 20:00 today onward, as long as the last
            ' run was not after 20:00. Once a run is recorded after that time, later polls today
            ' return False.
            If activationDTM.CompareTo(Now) <= 0 AndAlso activationDTM.CompareTo(_dtmLastExecuted) >= 0 Then
                bRunNow = True
            End If
        Else
            Dim interval As Int32 = 0
            ' The period is parsed from the enum name. A name of the form Every_4_Hours is
            ' lowercased, loses "every_" and "_hours", and leaves 4; names not ending in "hours"
            ' are read as minutes instead.
            Dim isHours As Boolean = _ExecuteWhen.ToString.ToLower.Trim.EndsWith("hours")
            Dim WhenText As String = _ExecuteWhen.ToString.Trim.ToLower.Replace("every_", "")

            ' A task that has never run is due at once rather than waiting a full period.
            If dtmLastExecuted.IsNull Then 'Task has never been executed
                bRunNow = True
            ElseIf isHours Then
                interval = Val(WhenText.Replace("_hours", ""))
                bRunNow = Now.Subtract(dtmLastExecuted.Value).TotalHours >= interval
            Else
                interval = Val(WhenText.Replace("_minutes", ""))
                bRunNow = Now.Subtract(dtmLastExecuted.Value).TotalMinutes >= interval
            End If
        End If

        Return bRunNow
    End Function

    Protected Overridable Sub LoadFromDataRow(ByVal Row As System.Data.DataRow)
        _ExecuteWhen = Row("ExecutionInterval")
        _dtmCustom = Row("dtmCustom").ToString
        _DayOfMonth = Row("DayOfMonth")
        _RunAt = Row("RunAt").ToString
        _RunASAP = Not Val(Row("RunASAP")) = 0
        _dtmLastExecuted.SetValue(Row("dtmLastExecuted"))
    End Sub
    Protected Overridable Sub WriteToDataRow(ByRef Row As System.Data.DataRow)
        Row("ExecutionInterval") = CShort(_ExecuteWhen)
        Row("dtmCustom") = _dtmCustom
        Row("DayOfMonth") = _DayOfMonth
        Row("RunAt") = _RunAt
        Row("RunASAP") = 0
    End Sub
    Protected Sub AddColumnsToTable(ByRef Tbl As DataTable)
        Tbl.Columns.Add("ExecutionInterval", GetType(Int16))
        Tbl.Columns.Add("dtmCustom", GetType(String))
        Tbl.Columns.Add("DayOfMonth", GetType(Byte))
        Tbl.Columns.Add("RunAt", GetType(String))
        Tbl.Columns.Add("RunASAP", GetType(Byte))
        Tbl.Columns.Add("dtmLastExecuted", GetType(DateTime_Nullable))
    End Sub
End Class
