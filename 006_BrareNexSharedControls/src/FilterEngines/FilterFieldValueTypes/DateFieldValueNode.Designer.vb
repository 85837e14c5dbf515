Namespace FilterEngines.FilterFieldValueTypes
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DateFieldValueNode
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
        Me.cboOperator = New Syncfusion.Windows.Forms.Tools.ComboBoxAdv
        Me.panClose = New System.Windows.Forms.Panel
        Me.lnkClose = New System.Windows.Forms.LinkLabel
        Me.dtpValue1 = New Syncfusion.Windows.Forms.Tools.DateTimePickerAdv
        Me.dtpValue2 = New Syncfusion.Windows.Forms.Tools.DateTimePickerAdv
        CType(Me.cboOperator, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panClose.SuspendLayout()
        CType(Me.dtpValue1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dtpValue1.Calendar, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dtpValue2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dtpValue2.Calendar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cboOperator
        '
        Me.cboOperator.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(251, Byte), Integer))
        Me.cboOperator.Border3DStyle = System.Windows.Forms.Border3DStyle.Flat
        Me.cboOperator.Dock = System.Windows.Forms.DockStyle.Top
        Me.cboOperator.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboOperator.IgnoreThemeBackground = True
        Me.cboOperator.Location = New System.Drawing.Point(0, 0)
        Me.cboOperator.Name = "cboOperator"
        Me.cboOperator.Size = New System.Drawing.Size(102, 21)
        Me.cboOperator.Style = Syncfusion.Windows.Forms.VisualStyle.Office2010
        Me.cboOperator.TabIndex = 0
        '
        'panClose
        '
        Me.panClose.Controls.Add(Me.lnkClose)
        Me.panClose.Dock = System.Windows.Forms.DockStyle.Right
        Me.panClose.Location = New System.Drawing.Point(102, 0)
        Me.panClose.Name = "panClose"
        Me.panClose.Size = New System.Drawing.Size(18, 61)
        Me.panClose.TabIndex = 3
        '
        'lnkClose
        '
        Me.lnkClose.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lnkClose.Location = New System.Drawing.Point(0, 0)
        Me.lnkClose.Name = "lnkClose"
        Me.lnkClose.Size = New System.Drawing.Size(18, 18)
        Me.lnkClose.TabIndex = 0
        '
        'dtpValue1
        '
        Me.dtpValue1.Border3DStyle = System.Windows.Forms.Border3DStyle.Flat
        Me.dtpValue1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.dtpValue1.Calendar.AllowMultipleSelection = False
        Me.dtpValue1.Calendar.Culture = New System.Globalization.CultureInfo("en-ZA")
        Me.dtpValue1.Calendar.DaysFont = New System.Drawing.Font("Verdana", 8.0!)
        Me.dtpValue1.Calendar.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dtpValue1.Calendar.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dtpValue1.Calendar.ForeColor = System.Drawing.SystemColors.ControlText
        Me.dtpValue1.Calendar.GridLines = Syncfusion.Windows.Forms.Grid.GridBorderStyle.Solid
        Me.dtpValue1.Calendar.HeaderEndColor = System.Drawing.Color.FromArgb(CType(CType(231, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.dtpValue1.Calendar.HeaderFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.dtpValue1.Calendar.HeaderHeight = 20
        Me.dtpValue1.Calendar.HeaderStartColor = System.Drawing.Color.FromArgb(CType(CType(179, Byte), Integer), CType(CType(209, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.dtpValue1.Calendar.HeadForeColor = System.Drawing.SystemColors.ControlText
        Me.dtpValue1.Calendar.HeadGradient = True
        Me.dtpValue1.Calendar.Location = New System.Drawing.Point(0, 0)
        Me.dtpValue1.Calendar.Name = "monthCalendar"
        Me.dtpValue1.Calendar.ScrollButtonSize = New System.Drawing.Size(24, 24)
        Me.dtpValue1.Calendar.SelectedDates = New Date(-1) {}
        Me.dtpValue1.Calendar.Size = New System.Drawing.Size(206, 174)
        Me.dtpValue1.Calendar.SizeToFit = True
        Me.dtpValue1.Calendar.Style = Syncfusion.Windows.Forms.VisualStyle.Office2010
        Me.dtpValue1.Calendar.TabIndex = 0
        Me.dtpValue1.Calendar.WeekFont = New System.Drawing.Font("Verdana", 8.0!)
        Me.dtpValue1.Calendar.WeekInterior = New Syncfusion.Drawing.BrushInfo(Syncfusion.Drawing.GradientStyle.PathRectangle, System.Drawing.Color.PeachPuff, System.Drawing.Color.AntiqueWhite)
        Me.dtpValue1.Calendar.NoneButton.Appearance = Syncfusion.Windows.Forms.ButtonAppearance.Office2010
        Me.dtpValue1.Calendar.NoneButton.Location = New System.Drawing.Point(134, 0)
        Me.dtpValue1.Calendar.NoneButton.Size = New System.Drawing.Size(72, 20)
        Me.dtpValue1.Calendar.NoneButton.Text = "None"
        Me.dtpValue1.Calendar.NoneButton.UseVisualStyle = True
        Me.dtpValue1.Calendar.TodayButton.Appearance = Syncfusion.Windows.Forms.ButtonAppearance.Office2010
        Me.dtpValue1.Calendar.TodayButton.Location = New System.Drawing.Point(0, 0)
        Me.dtpValue1.Calendar.TodayButton.Size = New System.Drawing.Size(134, 20)
        Me.dtpValue1.Calendar.TodayButton.Text = "Today"
        Me.dtpValue1.Calendar.TodayButton.UseVisualStyle = True
        Me.dtpValue1.CalendarTitleBackColor = System.Drawing.Color.FromArgb(CType(CType(179, Byte), Integer), CType(CType(209, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.dtpValue1.CalendarTitleForeColor = System.Drawing.SystemColors.ControlText
        Me.dtpValue1.ClipboardFormat = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpValue1.CustomFormat = "yyyy-MM-dd"
        Me.dtpValue1.Dock = System.Windows.Forms.DockStyle.Top
        Me.dtpValue1.DropDownImage = Nothing
        Me.dtpValue1.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpValue1.Location = New System.Drawing.Point(0, 21)
        Me.dtpValue1.MinValue = New Date(CType(0, Long))
        Me.dtpValue1.Name = "dtpValue1"
        Me.dtpValue1.ShowCheckBox = False
        Me.dtpValue1.Size = New System.Drawing.Size(102, 20)
        Me.dtpValue1.Style = Syncfusion.Windows.Forms.VisualStyle.Office2010
        Me.dtpValue1.TabIndex = 1
        Me.dtpValue1.Value = New Date(2009, 1, 14, 23, 55, 20, 461)
        '
        'dtpValue2
        '
        Me.dtpValue2.Border3DStyle = System.Windows.Forms.Border3DStyle.Flat
        Me.dtpValue2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.dtpValue2.Calendar.AllowMultipleSelection = False
        Me.dtpValue2.Calendar.Culture = New System.Globalization.CultureInfo("en-ZA")
        Me.dtpValue2.Calendar.DaysFont = New System.Drawing.Font("Verdana", 8.0!)
        Me.dtpValue2.Calendar.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dtpValue2.Calendar.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dtpValue2.Calendar.ForeColor = System.Drawing.SystemColors.ControlText
        Me.dtpValue2.Calendar.GridLines = Syncfusion.Windows.Forms.Grid.GridBorderStyle.Solid
        Me.dtpValue2.Calendar.HeaderEndColor = System.Drawing.Color.FromArgb(CType(CType(231, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.dtpValue2.Calendar.HeaderFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.dtpValue2.Calendar.HeaderHeight = 20
        Me.dtpValue2.Calendar.HeaderStartColor = System.Drawing.Color.FromArgb(CType(CType(179, Byte), Integer), CType(CType(209, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.dtpValue2.Calendar.HeadForeColor = System.Drawing.SystemColors.ControlText
        Me.dtpValue2.Calendar.HeadGradient = True
        Me.dtpValue2.Calendar.Location = New System.Drawing.Point(0, 0)
        Me.dtpValue2.Calendar.Name = "monthCalendar"
        Me.dtpValue2.Calendar.ScrollButtonSize = New System.Drawing.Size(24, 24)
        Me.dtpValue2.Calendar.SelectedDates = New Date(-1) {}
        Me.dtpValue2.Calendar.Size = New System.Drawing.Size(206, 174)
        Me.dtpValue2.Calendar.SizeToFit = True
        Me.dtpValue2.Calendar.Style = Syncfusion.Windows.Forms.VisualStyle.Office2010
        Me.dtpValue2.Calendar.TabIndex = 0
        Me.dtpValue2.Calendar.WeekFont = New System.Drawing.Font("Verdana", 8.0!)
        Me.dtpValue2.Calendar.WeekInterior = New Syncfusion.Drawing.BrushInfo(Syncfusion.Drawing.GradientStyle.PathRectangle, System.Drawing.Color.PeachPuff, System.Drawing.Color.AntiqueWhite)
        Me.dtpValue2.Calendar.NoneButton.Appearance = Syncfusion.Windows.Forms.ButtonAppearance.Office2010
        Me.dtpValue2.Calendar.NoneButton.Location = New System.Drawing.Point(134, 0)
        Me.dtpValue2.Calendar.NoneButton.Size = New System.Drawing.Size(72, 20)
        Me.dtpValue2.Calendar.NoneButton.Text = "None"
        Me.dtpValue2.Calendar.NoneButton.UseVisualStyle = True
        Me.dtpValue2.Calendar.TodayButton.Appearance = Syncfusion.Windows.Forms.ButtonAppearance.Office2010
        Me.dtpValue2.Calendar.TodayButton.Location = New System.Drawing.Point(0, 0)
        Me.dtpValue2.Calendar.TodayButton.Size = New System.Drawing.Size(134, 20)
        Me.dtpValue2.Calendar.TodayButton.Text = "Today"
        Me.dtpValue2.Calendar.TodayButton.UseVisualStyle = True
        Me.dtpValue2.CalendarTitleBackColor = System.Drawing.Color.FromArgb(CType(CType(179, Byte), Integer), CType(CType(209, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.dtpValue2.CalendarTitleForeColor = System.Drawing.SystemColors.ControlText
        Me.dtpValue2.ClipboardFormat = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpValue2.CustomFormat = "yyyy-MM-dd"
        Me.dtpValue2.Dock = System.Windows.Forms.DockStyle.Top
        Me.dtpValue2.DropDownImage = Nothing
        Me.dtpValue2.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpValue2.Location = New System.Drawing.Point(0, 41)
        Me.dtpValue2.MinValue = New Date(CType(0, Long))
        Me.dtpValue2.Name = "dtpValue2"
        Me.dtpValue2.ShowCheckBox = False
        Me.dtpValue2.Size = New System.Drawing.Size(102, 20)
        Me.dtpValue2.Style = Syncfusion.Windows.Forms.VisualStyle.Office2010
        Me.dtpValue2.TabIndex = 2
        Me.dtpValue2.Value = New Date(2009, 1, 14, 23, 55, 20, 461)
        '
        'DateFieldValueNode
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.dtpValue2)
        Me.Controls.Add(Me.dtpValue1)
        Me.Controls.Add(Me.cboOperator)
        Me.Controls.Add(Me.panClose)
        Me.MaximumSize = New System.Drawing.Size(0, 61)
        Me.MinimumSize = New System.Drawing.Size(120, 61)
        Me.Name = "DateFieldValueNode"
        Me.Size = New System.Drawing.Size(120, 61)
        CType(Me.cboOperator, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panClose.ResumeLayout(False)
        CType(Me.dtpValue1.Calendar, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dtpValue1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dtpValue2.Calendar, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dtpValue2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cboOperator As Syncfusion.Windows.Forms.Tools.ComboBoxAdv
    Friend WithEvents panClose As System.Windows.Forms.Panel
    Friend WithEvents lnkClose As System.Windows.Forms.LinkLabel
    Friend WithEvents dtpValue1 As Syncfusion.Windows.Forms.Tools.DateTimePickerAdv
    Friend WithEvents dtpValue2 As Syncfusion.Windows.Forms.Tools.DateTimePickerAdv
End Class
End Namespace
