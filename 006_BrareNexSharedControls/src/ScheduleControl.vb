Imports BrareNex.Libraries
Imports BrareNex.Common

<System.Drawing.ToolboxBitmap("E:\Projects.NET\BrareNex.NET\SharedControls\Resources\ScheduledControl.png")> _
Public Class ScheduleControl

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' fill the intervals combobox
        cboInterval.Items.Clear()
        cboInterval.Items.Add(New ComboItem(ScheduleIntervalEnum.NotScheduled, "<Not Scheduled>"))
        cboInterval.Items.Add(New ComboItem(ScheduleIntervalEnum.Daily, "Daily"))
        cboInterval.Items.Add(New ComboItem(ScheduleIntervalEnum.Sunday, "Sundays"))
        cboInterval.Items.Add(New ComboItem(ScheduleIntervalEnum.Monday, "Mondays"))
        cboInterval.Items.Add(New ComboItem(ScheduleIntervalEnum.Tuesday, "Tuesdays"))
        cboInterval.Items.Add(New ComboItem(ScheduleIntervalEnum.Wednesday, "Wednesdays"))
        cboInterval.Items.Add(New ComboItem(ScheduleIntervalEnum.Thursday, "Thursdays"))
        cboInterval.Items.Add(New ComboItem(ScheduleIntervalEnum.Friday, "Fridays"))
        cboInterval.Items.Add(New ComboItem(ScheduleIntervalEnum.Saturday, "Saturdays"))
        cboInterval.Items.Add(New ComboItem(ScheduleIntervalEnum.Monthly, "Monthly"))
        cboInterval.Items.Add(New ComboItem(ScheduleIntervalEnum.Custom, "Custom"))
        cboInterval.Items.Add(New ComboItem(ScheduleIntervalEnum.Every_12_Hours, "Every 12 Hours"))
        cboInterval.Items.Add(New ComboItem(ScheduleIntervalEnum.Every_8_Hours, "Every 8 Hours"))
        cboInterval.Items.Add(New ComboItem(ScheduleIntervalEnum.Every_4_Hours, "Every 4 Hours"))
        cboInterval.Items.Add(New ComboItem(ScheduleIntervalEnum.Every_2_Hours, "Every 2 Hours"))
        cboInterval.Items.Add(New ComboItem(ScheduleIntervalEnum.Every_60_Minutes, "Every 60 Minutes"))
        cboInterval.Items.Add(New ComboItem(ScheduleIntervalEnum.Every_30_Minutes, "Every 30 Minutes"))
        cboInterval.Items.Add(New ComboItem(ScheduleIntervalEnum.Every_20_Minutes, "Every 20 Minutes"))
        cboInterval.Items.Add(New ComboItem(ScheduleIntervalEnum.Every_10_Minutes, "Every 10 Minutes"))

        ' Setting the index raises SelectedIndexChanged, so the extra controls start hidden to
        ' match "<Not Scheduled>".
        cboInterval.SelectedIndex = 0
        ' Only the time is shown. The fixed date matches the one RunAt's setter builds.
        dtpRunAt.Value = New DateTime(2000, 1, 1, 18, 0, 0)
        dtpCustom.Value = Today()
    End Sub

#Region " Events & Functions "
    Private Sub cboInterval_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboInterval.SelectedIndexChanged
        ' An item must be selected and it must be a LookupValue. With nothing selected, the cast
        ' gives Nothing and reading ID throws.
        Dim intValue As ScheduleIntervalEnum = CType(CType(cboInterval.SelectedItem, LookupValue).ID, ScheduleIntervalEnum)
        lblCustom.Visible = CBool(intValue = ScheduleIntervalEnum.Custom)
        dtpCustom.Visible = CBool(intValue = ScheduleIntervalEnum.Custom)

        ' This overrides the line above, so the label shows for both Monthly and Custom. Its text
        ' names the input beside it.
        lblCustom.Visible = CBool(intValue = ScheduleIntervalEnum.Monthly) Or CBool(intValue = ScheduleIntervalEnum.Custom)
        If intValue = ScheduleIntervalEnum.Monthly Then
            lblCustom.Text = "Day of Month"
        ElseIf intValue = ScheduleIntervalEnum.Custom Then
            lblCustom.Text = "Day of Year"
        End If

        nudDayOfMonth.Visible = CBool(intValue = ScheduleIntervalEnum.Monthly)
        ' The time picker shows only for enum values up to Custom. The Every-N intervals are
        ' hidden only because their values sort above Custom.
        dtpRunAt.Visible = CBool(Not intValue = ScheduleIntervalEnum.NotScheduled) And CBool(intValue <= ScheduleIntervalEnum.Custom)
    End Sub

    ''' <summary>
    ''' Gets or sets the ScheduleIntervalEnum value based on the selected item in combobox
    ''' </summary>
    ''' <value>ScheduleIntervalEnum</value>
    Public Property ExecutionInterval() As ScheduleIntervalEnum
        Get
            Return CType(CType(cboInterval.SelectedItem, LookupValue).ID, ScheduleIntervalEnum)
        End Get
        Set(ByVal value As ScheduleIntervalEnum)
            Dim i As Integer
            ' If no item has this ID, the previous selection stays unchanged.
            For i = 0 To cboInterval.Items.Count - 1
                If CType(cboInterval.Items(i), LookupValue).ID = value Then
                    cboInterval.SelectedIndex = i
                    Exit For
                End If
            Next
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the day of month value based on the Day of Month numeric up and down control
    ''' </summary>
    ''' <returns>Day of Month</returns>
    Public Property DayOfMonth() As Int16
        Get
            Return Convert.ToInt16(nudDayOfMonth.Value)
        End Get
        Set(ByVal value As Int16)
            ' Values below 1 are clamped. Values above 31 are not, and NumericUpDown throws
            ' ArgumentOutOfRangeException outside Minimum..Maximum.
            If value < 1 Then value = 1
            nudDayOfMonth.Value = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the dtmCustom value based on the custom date time picker control
    ''' </summary>
    ''' <value>dtmCustom</value>
    ''' <returns>Custom dtmCustom</returns>
    Public Property dtmCustom() As String
        Get
            If Me.ExecutionInterval = ScheduleIntervalEnum.Custom Then
                ' Day and month only, for example 1 March gives "03-01".
                Return dtpCustom.Value.ToString("MM-dd", "")
            Else
                ' Every non-Custom interval saves "", which the setter ignores on load.
                Return ""
            End If
        End Get
        Set(ByVal value As String)
            If Not value = "" Then
                ' The current year is prefixed, so "03-01" parses as "<this year>-03-01".
                dtpCustom.Value = New DateTime_Nullable(Today().Year.ToString().Trim() & "-" & value, "yyyy-MM-dd", -10)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the run at hour value based on the Run at DateTimePicker control
    ''' </summary>
    ''' <value>string</value>
    ''' <returns>Hour value of type string</returns>
    Public Property RunAt() As String
        Get
            ' 24-hour text, for example "18:00".
            Return CStr(dtpRunAt.Value.ToString("HH:mm", ""))
        End Get
        Set(ByVal value As String)
            ' Expects "HH:mm". "18:30" becomes "2000-01-01 18:30:00". An empty or malformed value
            ' throws InvalidCastException.
            dtpRunAt.Value = New DateTime_Nullable(CType(("2000-01-01 " & value & ":00"), Date))
        End Set
    End Property

    ''' <summary>
    ''' Sets the Schedule control properties based on properties from the ScheduledTask object
    ''' </summary>
    Public Sub LoadFromObject(ByVal Obj As ScheduledTask)
        ' Obj must not be Nothing.
        ExecutionInterval = Obj.ExecuteWhen
        DayOfMonth = Obj.DayOfMonth
        dtmCustom = Obj.dtmCustom
        RunAt = Obj.RunAt
    End Sub

    ''' <summary>
    ''' Sets the ScheduledTask object property values based on values from Schedule control properties
    ''' </summary>
    Public Sub UpdateObjectProperties(ByRef Obj As ScheduledTask)
        Obj.ExecuteWhen = ExecutionInterval
        Obj.DayOfMonth = DayOfMonth
        ' Saving any interval other than Custom overwrites the stored day of year with "".
        Obj.dtmCustom = dtmCustom
        Obj.RunAt = RunAt
    End Sub

#End Region

End Class
