<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ScheduleControl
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
        Me.lblCustom = New System.Windows.Forms.Label()
        Me.nudDayOfMonth = New System.Windows.Forms.NumericUpDown()
        Me.cboInterval = New BrareNex.SharedControls.PRCombobox()
        Me.dtpRunAt = New BrareNex.SharedControls.PRDateTimePicker()
        Me.dtpCustom = New BrareNex.SharedControls.PRDateTimePicker()
        CType(Me.nudDayOfMonth, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboInterval, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dtpRunAt, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dtpCustom, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblCustom
        '
        Me.lblCustom.AutoSize = True
        Me.lblCustom.Location = New System.Drawing.Point(161, 4)
        Me.lblCustom.Name = "lblCustom"
        Me.lblCustom.Size = New System.Drawing.Size(71, 13)
        Me.lblCustom.TabIndex = 2
        Me.lblCustom.Text = "Day of Month"
        Me.lblCustom.Visible = False
        '
        'nudDayOfMonth
        '
        Me.nudDayOfMonth.Location = New System.Drawing.Point(238, 1)
        Me.nudDayOfMonth.Maximum = New Decimal(New Integer() {31, 0, 0, 0})
        Me.nudDayOfMonth.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudDayOfMonth.Name = "nudDayOfMonth"
        Me.nudDayOfMonth.Size = New System.Drawing.Size(66, 20)
        Me.nudDayOfMonth.TabIndex = 1
        Me.nudDayOfMonth.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.nudDayOfMonth.Value = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudDayOfMonth.Visible = False
        '
        'cboInterval
        '
        Me.cboInterval.Location = New System.Drawing.Point(0, 0)
        Me.cboInterval.Name = "cboInterval"
        Me.cboInterval.Size = New System.Drawing.Size(149, 21)
        Me.cboInterval.TabIndex = 0
        '
        'dtpRunAt
        '
        Me.dtpRunAt.AllowNull = False
        Me.dtpRunAt.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.dtpRunAt.DisplayFormat = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpRunAt.DisplayFormatCustom = "HH:mm"
        Me.dtpRunAt.Location = New System.Drawing.Point(0, 27)
        Me.dtpRunAt.Name = "dtpRunAt"
        Me.dtpRunAt.Size = New System.Drawing.Size(70, 20)
        Me.dtpRunAt.TabIndex = 2
        '
        'dtpCustom
        '
        Me.dtpCustom.AllowNull = False
        Me.dtpCustom.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.dtpCustom.DisplayFormat = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpCustom.DisplayFormatCustom = "d-MMM"
        Me.dtpCustom.Location = New System.Drawing.Point(238, 0)
        Me.dtpCustom.Name = "dtpCustom"
        Me.dtpCustom.Size = New System.Drawing.Size(80, 21)
        Me.dtpCustom.TabIndex = 1
        Me.dtpCustom.Visible = False
        '
        'ScheduleControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.dtpCustom)
        Me.Controls.Add(Me.dtpRunAt)
        Me.Controls.Add(Me.cboInterval)
        Me.Controls.Add(Me.nudDayOfMonth)
        Me.Controls.Add(Me.lblCustom)
        Me.MinimumSize = New System.Drawing.Size(300, 47)
        Me.Name = "ScheduleControl"
        Me.Size = New System.Drawing.Size(318, 47)
        CType(Me.nudDayOfMonth, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboInterval, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dtpRunAt, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dtpCustom, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblCustom As System.Windows.Forms.Label
    Friend WithEvents nudDayOfMonth As System.Windows.Forms.NumericUpDown
    Friend WithEvents cboInterval As BrareNex.SharedControls.PRCombobox
    Friend WithEvents dtpRunAt As BrareNex.SharedControls.PRDateTimePicker
    Friend WithEvents dtpCustom As BrareNex.SharedControls.PRDateTimePicker

End Class
