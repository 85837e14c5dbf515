Namespace FilterEngines.CellEditors
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DateValueCell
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
        Me.OperatorSelector1 = New BrareNex.SharedControls.OperatorSelector
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.dtpFrom = New BrareNex.SharedControls.PRDateTimePicker
        Me.dtpTo = New BrareNex.SharedControls.PRDateTimePicker
        Me.Panel1.SuspendLayout()
        CType(Me.dtpFrom, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dtpTo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'OperatorSelector1
        '
        Me.OperatorSelector1.DataType = System.Data.SqlDbType.DateTime
        Me.OperatorSelector1.Dock = System.Windows.Forms.DockStyle.Left
        Me.OperatorSelector1.Location = New System.Drawing.Point(0, 0)
        Me.OperatorSelector1.Name = "OperatorSelector1"
        Me.OperatorSelector1.Size = New System.Drawing.Size(41, 41)
        Me.OperatorSelector1.TabIndex = 0
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.dtpTo)
        Me.Panel1.Controls.Add(Me.dtpFrom)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(41, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(119, 41)
        Me.Panel1.TabIndex = 1
        '
        'dtpFrom
        '
        Me.dtpFrom.AllowNull = False
        Me.dtpFrom.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.dtpFrom.Dock = System.Windows.Forms.DockStyle.Top
        Me.dtpFrom.Location = New System.Drawing.Point(0, 0)
        Me.dtpFrom.Name = "dtpFrom"
        Me.dtpFrom.ShowCheckbox = False
        Me.dtpFrom.Size = New System.Drawing.Size(119, 20)
        Me.dtpFrom.TabIndex = 0
        '
        'dtpTo
        '
        Me.dtpTo.AllowNull = False
        Me.dtpTo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.dtpTo.Dock = System.Windows.Forms.DockStyle.Top
        Me.dtpTo.Location = New System.Drawing.Point(0, 20)
        Me.dtpTo.Name = "dtpTo"
        Me.dtpTo.ShowCheckbox = False
        Me.dtpTo.Size = New System.Drawing.Size(119, 20)
        Me.dtpTo.TabIndex = 1
        '
        'DateValueCell
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.OperatorSelector1)
        Me.MaximumSize = New System.Drawing.Size(500, 41)
        Me.MinimumSize = New System.Drawing.Size(50, 20)
        Me.Name = "DateValueCell"
        Me.Size = New System.Drawing.Size(160, 41)
        Me.Panel1.ResumeLayout(False)
        CType(Me.dtpFrom, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dtpTo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents OperatorSelector1 As OperatorSelector
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents dtpFrom As PRDateTimePicker
    Friend WithEvents dtpTo As PRDateTimePicker

End Class
End Namespace
