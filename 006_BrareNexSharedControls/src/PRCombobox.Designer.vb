<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PRCombobox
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
        Me.cboData = New DevComponents.DotNetBar.Controls.ComboBoxEx()
        Me.SuspendLayout()
        '
        'cboData
        '
        Me.cboData.DisplayMember = "Text"
        Me.cboData.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cboData.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboData.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboData.FormattingEnabled = True
        Me.cboData.ItemHeight = 14
        Me.cboData.Location = New System.Drawing.Point(0, 0)
        Me.cboData.Name = "cboData"
        Me.cboData.Size = New System.Drawing.Size(279, 20)
        Me.cboData.Style = CType(9, DevComponents.DotNetBar.eDotNetBarStyle)
        Me.cboData.TabIndex = 0
        '
        'PRCombobox
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.cboData)
        Me.Name = "PRCombobox"
        Me.Size = New System.Drawing.Size(279, 25)
        Me.ResumeLayout(False)

    End Sub
    Protected Friend WithEvents cboData As DevComponents.DotNetBar.Controls.ComboBoxEx

End Class
