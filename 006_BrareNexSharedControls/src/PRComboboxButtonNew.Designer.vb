<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PRComboboxButtonNew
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
        Me.btnCombo = New DevComponents.DotNetBar.ButtonX()
        Me.lblHeading = New DevComponents.DotNetBar.LabelItem()
        Me.SuspendLayout()
        '
        'btnCombo
        '
        Me.btnCombo.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnCombo.AutoExpandOnClick = True
        Me.btnCombo.ColorTable = CType(3, DevComponents.DotNetBar.eButtonColor)
        Me.btnCombo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnCombo.Location = New System.Drawing.Point(0, 0)
        Me.btnCombo.Name = "btnCombo"
        Me.btnCombo.Size = New System.Drawing.Size(254, 22)
        Me.btnCombo.Style = CType(9, DevComponents.DotNetBar.eDotNetBarStyle)
        Me.btnCombo.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.lblHeading})
        Me.btnCombo.TabIndex = 40
        Me.btnCombo.Text = "Initial Text"
        Me.btnCombo.TextAlignment = DevComponents.DotNetBar.eButtonTextAlignment.Left
        '
        'lblHeading
        '
        Me.lblHeading.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblHeading.BorderSide = DevComponents.DotNetBar.eBorderSide.Bottom
        Me.lblHeading.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.lblHeading.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHeading.GlobalItem = False
        Me.lblHeading.Name = "lblHeading"
        Me.lblHeading.PaddingBottom = 2
        Me.lblHeading.PaddingLeft = 5
        Me.lblHeading.PaddingRight = 5
        Me.lblHeading.PaddingTop = 2
        Me.lblHeading.Text = "Heading Text"
        '
        'PRComboboxButtonNew
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.btnCombo)
        Me.Name = "PRComboboxButtonNew"
        Me.Size = New System.Drawing.Size(254, 22)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnCombo As DevComponents.DotNetBar.ButtonX
    Friend WithEvents lblHeading As DevComponents.DotNetBar.LabelItem

End Class
