<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PRTextboxExt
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
        Dim EllipsButtonItem1 As BrareNex.SharedControls.InnerControls.EllipsButtonItem = New BrareNex.SharedControls.InnerControls.EllipsButtonItem(DialogButton.ButtonTypeEnum.Browse)
        Dim EllipsButtonItem2 As BrareNex.SharedControls.InnerControls.EllipsButtonItem = New BrareNex.SharedControls.InnerControls.EllipsButtonItem(DialogButton.ButtonTypeEnum.Delete)
        Me.txtData = New BrareNex.SharedControls.PRTextbox
        Me.btnActions = New BrareNex.SharedControls.EllipsButton
        Me.Panel1 = New System.Windows.Forms.Panel
        CType(Me.txtData, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnActions, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'txtData
        '
        Me.txtData.BackColor = System.Drawing.Color.GhostWhite
        Me.txtData.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtData.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtData.HiddenValue = Nothing
        Me.txtData.Location = New System.Drawing.Point(0, 0)
        Me.txtData.Name = "txtData"
        Me.txtData.ReadOnly = True
        Me.txtData.Size = New System.Drawing.Size(149, 20)
        Me.txtData.TabIndex = 0
        Me.txtData.WatermarkText = "<No value selected>"
        '
        'btnActions
        '
        Me.btnActions.BackColor = System.Drawing.Color.Transparent
        Me.btnActions.Dock = System.Windows.Forms.DockStyle.Right
        EllipsButtonItem1.BeginGroup = False
        EllipsButtonItem1.ButtonType = DialogButton.ButtonTypeEnum.Browse
        EllipsButtonItem1.CommandParameter = ""
        EllipsButtonItem1.Text = "Select / Browse"
        EllipsButtonItem2.BeginGroup = True
        EllipsButtonItem2.ButtonType = DialogButton.ButtonTypeEnum.Delete
        EllipsButtonItem2.CommandParameter = ""
        EllipsButtonItem2.Text = "Clear"
        Me.btnActions.Items.Add(EllipsButtonItem1)
        Me.btnActions.Items.Add(EllipsButtonItem2)
        Me.btnActions.Location = New System.Drawing.Point(154, 0)
        Me.btnActions.MaximumSize = New System.Drawing.Size(200, 24)
        Me.btnActions.MinimumSize = New System.Drawing.Size(26, 20)
        Me.btnActions.Name = "btnActions"
        Me.btnActions.Size = New System.Drawing.Size(26, 20)
        Me.btnActions.TabIndex = 1
        '
        'Panel1
        '
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel1.Location = New System.Drawing.Point(149, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(5, 20)
        Me.Panel1.TabIndex = 2
        '
        'PRTextboxExt
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.txtData)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.btnActions)
        Me.MaximumSize = New System.Drawing.Size(1920, 20)
        Me.MinimumSize = New System.Drawing.Size(0, 20)
        Me.Name = "PRTextboxExt"
        Me.Size = New System.Drawing.Size(180, 20)
        CType(Me.txtData, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnActions, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents txtData As BrareNex.SharedControls.PRTextbox
    Friend WithEvents btnActions As BrareNex.SharedControls.EllipsButton
    Friend WithEvents Panel1 As System.Windows.Forms.Panel

End Class
