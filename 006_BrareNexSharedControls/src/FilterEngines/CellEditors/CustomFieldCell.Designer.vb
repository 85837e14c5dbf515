Namespace FilterEngines.CellEditors
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CustomFieldCell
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
        Me.lnkAdd = New System.Windows.Forms.LinkLabel
        Me.lnkClear = New System.Windows.Forms.LinkLabel
        Me.chkFieldName = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'lnkAdd
        '
        Me.lnkAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lnkAdd.AutoSize = True
        Me.lnkAdd.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Italic)
        Me.lnkAdd.ActiveLinkColor = System.Drawing.Color.Red
        Me.lnkAdd.Location = New System.Drawing.Point(111, 0)
        Me.lnkAdd.Name = "lnkAdd"
        Me.lnkAdd.Size = New System.Drawing.Size(26, 14)
        Me.lnkAdd.TabIndex = 0
        Me.lnkAdd.TabStop = True
        Me.lnkAdd.Text = "Add"
        '
        'lnkClear
        '
        Me.lnkClear.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lnkClear.AutoSize = True
        Me.lnkClear.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Italic)
        Me.lnkClear.ActiveLinkColor = System.Drawing.Color.Red
        Me.lnkClear.Location = New System.Drawing.Point(136, 0)
        Me.lnkClear.Name = "lnkClear"
        Me.lnkClear.Size = New System.Drawing.Size(22, 14)
        Me.lnkClear.TabIndex = 0
        Me.lnkClear.TabStop = True
        Me.lnkClear.Text = "Clr"
        '
        'chkFieldName
        '
        Me.chkFieldName.AutoSize = True
        Me.chkFieldName.Location = New System.Drawing.Point(0, 0)
        Me.chkFieldName.Name = "chkFieldName"
        Me.chkFieldName.Size = New System.Drawing.Size(81, 17)
        Me.chkFieldName.TabIndex = 2
        Me.chkFieldName.Text = "CheckBox1"
        Me.chkFieldName.UseVisualStyleBackColor = True
        '
        'CustomFieldCell
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.Controls.Add(Me.chkFieldName)
        Me.Controls.Add(Me.lnkClear)
        Me.Controls.Add(Me.lnkAdd)
        Me.Name = "CustomFieldCell"
        Me.Size = New System.Drawing.Size(158, 16)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lnkAdd As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkClear As System.Windows.Forms.LinkLabel
    Friend WithEvents chkFieldName As System.Windows.Forms.CheckBox

End Class
End Namespace
