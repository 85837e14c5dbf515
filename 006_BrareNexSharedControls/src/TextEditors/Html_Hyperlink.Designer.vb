Namespace TextEditors
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Html_Hyperlink
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Html_Hyperlink))
        Me.txtAddress = New BrareNex.SharedControls.PRTextbox()
        Me.LabelX1 = New DevComponents.DotNetBar.LabelX()
        Me.txtDisplayText = New BrareNex.SharedControls.PRTextbox()
        Me.LabelX2 = New DevComponents.DotNetBar.LabelX()
        Me.txtTooltip = New BrareNex.SharedControls.PRTextbox()
        Me.LabelX3 = New DevComponents.DotNetBar.LabelX()
        Me.cboTarget = New BrareNex.SharedControls.PRCombobox()
        Me.LabelX4 = New DevComponents.DotNetBar.LabelX()
        Me.btnOk = New BrareNex.SharedControls.DialogButton()
        Me.btnCancel = New BrareNex.SharedControls.DialogButton()
        CType(Me.txtAddress, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtDisplayText, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtTooltip, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboTarget, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'txtAddress
        '
        Me.txtAddress.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtAddress.ForeColor = System.Drawing.Color.Blue
        Me.txtAddress.HiddenValue = Nothing
        Me.txtAddress.Location = New System.Drawing.Point(113, 12)
        Me.txtAddress.Name = "txtAddress"
        Me.txtAddress.Size = New System.Drawing.Size(207, 20)
        Me.txtAddress.TabIndex = 0
        '
        'LabelX1
        '
        Me.LabelX1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX1.Location = New System.Drawing.Point(12, 12)
        Me.LabelX1.Name = "LabelX1"
        Me.LabelX1.Size = New System.Drawing.Size(94, 20)
        Me.LabelX1.TabIndex = 1
        Me.LabelX1.Text = "Link Address"
        '
        'txtDisplayText
        '
        Me.txtDisplayText.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDisplayText.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtDisplayText.HiddenValue = Nothing
        Me.txtDisplayText.Location = New System.Drawing.Point(113, 38)
        Me.txtDisplayText.Name = "txtDisplayText"
        Me.txtDisplayText.Size = New System.Drawing.Size(207, 20)
        Me.txtDisplayText.TabIndex = 1
        '
        'LabelX2
        '
        Me.LabelX2.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX2.Location = New System.Drawing.Point(12, 38)
        Me.LabelX2.Name = "LabelX2"
        Me.LabelX2.Size = New System.Drawing.Size(94, 20)
        Me.LabelX2.TabIndex = 1
        Me.LabelX2.Text = "Display Text"
        '
        'txtTooltip
        '
        Me.txtTooltip.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTooltip.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtTooltip.HiddenValue = Nothing
        Me.txtTooltip.Location = New System.Drawing.Point(113, 64)
        Me.txtTooltip.Name = "txtTooltip"
        Me.txtTooltip.Size = New System.Drawing.Size(328, 20)
        Me.txtTooltip.TabIndex = 2
        '
        'LabelX3
        '
        Me.LabelX3.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX3.Location = New System.Drawing.Point(12, 64)
        Me.LabelX3.Name = "LabelX3"
        Me.LabelX3.Size = New System.Drawing.Size(94, 20)
        Me.LabelX3.TabIndex = 1
        Me.LabelX3.Text = "Tooltip Text"
        '
        'cboTarget
        '
        Me.cboTarget.Location = New System.Drawing.Point(113, 90)
        Me.cboTarget.Name = "cboTarget"
        Me.cboTarget.Size = New System.Drawing.Size(135, 21)
        Me.cboTarget.TabIndex = 3
        '
        'LabelX4
        '
        Me.LabelX4.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX4.Location = New System.Drawing.Point(12, 90)
        Me.LabelX4.Name = "LabelX4"
        Me.LabelX4.Size = New System.Drawing.Size(94, 21)
        Me.LabelX4.TabIndex = 1
        Me.LabelX4.Text = "Target Frame"
        '
        'btnOk
        '
        Me.btnOk.ButtonType = BrareNex.SharedControls.DialogButton.ButtonTypeEnum.Ok
        Me.btnOk.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnOk.Location = New System.Drawing.Point(351, 127)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(90, 28)
        Me.btnOk.TabIndex = 4
        Me.btnOk.Text = ""
        '
        'btnCancel
        '
        Me.btnCancel.ButtonType = BrareNex.SharedControls.DialogButton.ButtonTypeEnum.Cancel
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(12, 127)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(90, 28)
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.Text = ""
        '
        'Html_Hyperlink
        '
        Me.AcceptButton = Me.btnOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(453, 167)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.cboTarget)
        Me.Controls.Add(Me.LabelX4)
        Me.Controls.Add(Me.LabelX3)
        Me.Controls.Add(Me.LabelX2)
        Me.Controls.Add(Me.LabelX1)
        Me.Controls.Add(Me.txtTooltip)
        Me.Controls.Add(Me.txtDisplayText)
        Me.Controls.Add(Me.txtAddress)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Html_Hyperlink"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Add / Edit Hyperlink"
        CType(Me.txtAddress, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtDisplayText, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtTooltip, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboTarget, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents txtAddress As PRTextbox
    Friend WithEvents LabelX1 As DevComponents.DotNetBar.LabelX
    Friend WithEvents txtDisplayText As PRTextbox
    Friend WithEvents LabelX2 As DevComponents.DotNetBar.LabelX
    Friend WithEvents txtTooltip As PRTextbox
    Friend WithEvents LabelX3 As DevComponents.DotNetBar.LabelX
    Friend WithEvents cboTarget As PRCombobox
    Friend WithEvents LabelX4 As DevComponents.DotNetBar.LabelX
    Friend WithEvents btnOk As DialogButton
    Friend WithEvents btnCancel As DialogButton
End Class
End Namespace
