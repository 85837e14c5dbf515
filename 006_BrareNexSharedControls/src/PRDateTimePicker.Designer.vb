Imports BrareNex.SharedControls.PRDateTimePicker

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PRDateTimePicker
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.dtp = New DevComponents.Editors.DateTimeAdv.DateTimeInput()
        Me.popCalendar = New Syncfusion.Windows.Forms.PopupControlContainer(Me.components)
        Me.calBrowse = New System.Windows.Forms.MonthCalendar()
        CType(Me.dtp, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.popCalendar.SuspendLayout()
        Me.SuspendLayout()
        '
        'dtp
        '
        Me.dtp.AutoAdvance = True
        '
        '
        '
        Me.dtp.BackgroundStyle.Class = "DateTimeInputBackground"
        Me.dtp.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.dtp.ButtonClear.DisplayPosition = -1
        Me.dtp.ButtonClear.Shortcut = DevComponents.DotNetBar.eShortcut.Del
        Me.dtp.ButtonClear.Visible = True
        '
        '
        '
        Me.dtp.ButtonDropDown.Shortcut = DevComponents.DotNetBar.eShortcut.F4
        Me.dtp.ButtonDropDown.Visible = True
        Me.dtp.CustomFormat = "yyyy-MM-dd"
        Me.dtp.DateTimeSelectorVisibility = DevComponents.Editors.DateTimeAdv.eDateTimeSelectorVisibility.Both
        Me.dtp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dtp.Format = DevComponents.Editors.eDateTimePickerFormat.Custom
        Me.dtp.IsPopupCalendarOpen = False
        Me.dtp.Location = New System.Drawing.Point(0, 0)
        '
        '
        '
        Me.dtp.MonthCalendar.AnnuallyMarkedDates = New Date(-1) {}
        '
        '
        '
        Me.dtp.MonthCalendar.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.dtp.MonthCalendar.CalendarDimensions = New System.Drawing.Size(1, 1)
        Me.dtp.MonthCalendar.ClearButtonVisible = True
        '
        '
        '
        Me.dtp.MonthCalendar.CommandsBackgroundStyle.BackColor2SchemePart = DevComponents.DotNetBar.eColorSchemePart.BarBackground2
        Me.dtp.MonthCalendar.CommandsBackgroundStyle.BackColorGradientAngle = 90
        Me.dtp.MonthCalendar.CommandsBackgroundStyle.BackColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarBackground
        Me.dtp.MonthCalendar.CommandsBackgroundStyle.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.dtp.MonthCalendar.CommandsBackgroundStyle.BorderTopColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemSeparator
        Me.dtp.MonthCalendar.CommandsBackgroundStyle.BorderTopWidth = 1
        Me.dtp.MonthCalendar.CommandsBackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.dtp.MonthCalendar.DayClickAutoClosePopup = False
        Me.dtp.MonthCalendar.DisplayMonth = New Date(2013, 12, 1, 0, 0, 0, 0)
        Me.dtp.MonthCalendar.MarkedDates = New Date(-1) {}
        Me.dtp.MonthCalendar.MonthlyMarkedDates = New Date(-1) {}
        '
        '
        '
        Me.dtp.MonthCalendar.NavigationBackgroundStyle.BackColor2SchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.dtp.MonthCalendar.NavigationBackgroundStyle.BackColorGradientAngle = 90
        Me.dtp.MonthCalendar.NavigationBackgroundStyle.BackColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.dtp.MonthCalendar.NavigationBackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.dtp.MonthCalendar.TodayButtonVisible = True
        Me.dtp.MonthCalendar.WeeklyMarkedDays = New System.DayOfWeek(-1) {}
        Me.dtp.Name = "dtp"
        Me.dtp.SelectNextInputCharacters = "-/"
        Me.dtp.ShowUpDown = True
        Me.dtp.Size = New System.Drawing.Size(146, 20)
        Me.dtp.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.dtp.TabIndex = 0
        Me.dtp.TimeSelectorTimeFormat = DevComponents.Editors.DateTimeAdv.eTimeSelectorFormat.Time24H
        Me.dtp.Value = New Date(2013, 12, 10, 0, 47, 13, 668)
        Me.dtp.WatermarkText = "Not Specified"
        '
        'popCalendar
        '
        Me.popCalendar.BackColor = System.Drawing.Color.Transparent
        Me.popCalendar.Controls.Add(Me.calBrowse)
        Me.popCalendar.Location = New System.Drawing.Point(168, 64)
        Me.popCalendar.Name = "popCalendar"
        Me.popCalendar.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.popCalendar.Size = New System.Drawing.Size(227, 162)
        Me.popCalendar.TabIndex = 7
        Me.popCalendar.Visible = False
        '
        'calBrowse
        '
        Me.calBrowse.Location = New System.Drawing.Point(0, 0)
        Me.calBrowse.MaxSelectionCount = 1
        Me.calBrowse.Name = "calBrowse"
        Me.calBrowse.TabIndex = 0
        '
        'PRDateTimePicker
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.popCalendar)
        Me.Controls.Add(Me.dtp)
        Me.MaximumSize = New System.Drawing.Size(1920, 20)
        Me.MinimumSize = New System.Drawing.Size(100, 20)
        Me.Name = "PRDateTimePicker"
        Me.Size = New System.Drawing.Size(146, 20)
        CType(Me.dtp, System.ComponentModel.ISupportInitialize).EndInit()
        Me.popCalendar.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents dtp As DevComponents.Editors.DateTimeAdv.DateTimeInput
    Friend WithEvents popCalendar As Syncfusion.Windows.Forms.PopupControlContainer
    Friend WithEvents calBrowse As System.Windows.Forms.MonthCalendar

End Class
