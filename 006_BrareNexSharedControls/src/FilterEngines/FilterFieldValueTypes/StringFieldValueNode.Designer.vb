Namespace FilterEngines.FilterFieldValueTypes

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class StringFieldValueNode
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
        Me.panClose = New System.Windows.Forms.Panel
        Me.lnkClose = New System.Windows.Forms.LinkLabel
        Me.txtData = New Syncfusion.Windows.Forms.Tools.TextBoxExt
        Me.OperatorSelector1 = New BrareNex.SharedControls.OperatorSelector
        Me.panClose.SuspendLayout()
        CType(Me.txtData, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'panClose
        '
        Me.panClose.BackColor = System.Drawing.Color.Transparent
        Me.panClose.Controls.Add(Me.lnkClose)
        Me.panClose.Dock = System.Windows.Forms.DockStyle.Right
        Me.panClose.Location = New System.Drawing.Point(122, 0)
        Me.panClose.Name = "panClose"
        Me.panClose.Size = New System.Drawing.Size(18, 20)
        Me.panClose.TabIndex = 4
        '
        'lnkClose
        '
        Me.lnkClose.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lnkClose.Location = New System.Drawing.Point(0, 0)
        Me.lnkClose.Name = "lnkClose"
        Me.lnkClose.Size = New System.Drawing.Size(18, 18)
        Me.lnkClose.TabIndex = 0
        '
        'txtData
        '
        Me.txtData.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtData.Location = New System.Drawing.Point(41, 0)
        Me.txtData.Name = "txtData"
        Me.txtData.OverflowIndicatorToolTipText = Nothing
        Me.txtData.Size = New System.Drawing.Size(81, 20)
        Me.txtData.TabIndex = 1
        '
        'OperatorSelector1
        '
        Me.OperatorSelector1.Dock = System.Windows.Forms.DockStyle.Left
        Me.OperatorSelector1.Location = New System.Drawing.Point(0, 0)
        Me.OperatorSelector1.Name = "OperatorSelector1"
        Me.OperatorSelector1.DataType = System.Data.SqlDbType.VarChar
        Me.OperatorSelector1.SelectedOperator = BrareNex.Libraries.OperatorExt.StartsWith
        Me.OperatorSelector1.Size = New System.Drawing.Size(41, 20)
        Me.OperatorSelector1.TabIndex = 5
        '
        'StringFieldValueNode
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.txtData)
        Me.Controls.Add(Me.panClose)
        Me.Controls.Add(Me.OperatorSelector1)
        Me.MaximumSize = New System.Drawing.Size(250, 21)
        Me.MinimumSize = New System.Drawing.Size(120, 21)
        Me.Name = "StringFieldValueNode"
        Me.Padding = New System.Windows.Forms.Padding(0, 0, 0, 1)
        Me.Size = New System.Drawing.Size(140, 21)
        Me.panClose.ResumeLayout(False)
        CType(Me.txtData, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents panClose As System.Windows.Forms.Panel
    Friend WithEvents lnkClose As System.Windows.Forms.LinkLabel
    Friend WithEvents txtData As Syncfusion.Windows.Forms.Tools.TextBoxExt
    Friend WithEvents OperatorSelector1 As BrareNex.SharedControls.OperatorSelector

End Class

End Namespace
