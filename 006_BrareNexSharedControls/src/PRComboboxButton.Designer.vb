<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PRComboboxButton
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
        Me.btnCombo = New ComponentFactory.Krypton.Toolkit.KryptonDropButton
        Me.cmDropdown = New ComponentFactory.Krypton.Toolkit.KryptonContextMenu
        Me.lblHeading = New ComponentFactory.Krypton.Toolkit.KryptonContextMenuHeading
        Me.mnuItems = New ComponentFactory.Krypton.Toolkit.KryptonContextMenuItems
        Me.SuspendLayout()
        '
        'btnCombo
        '
        Me.btnCombo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnCombo.KryptonContextMenu = Me.cmDropdown
        Me.btnCombo.Location = New System.Drawing.Point(0, 0)
        Me.btnCombo.Name = "btnCombo"
        Me.btnCombo.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.Office2007Black
        Me.btnCombo.Size = New System.Drawing.Size(254, 22)
        Me.btnCombo.Splitter = False
        Me.btnCombo.StateCommon.Content.Image.ImageH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.btnCombo.StateCommon.Content.Padding = New System.Windows.Forms.Padding(2, -2, -2, -2)
        Me.btnCombo.StateCommon.Content.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.btnCombo.TabIndex = 39
        Me.btnCombo.Tag = "0"
        Me.btnCombo.Values.Text = "Initial Text"
        '
        'cmDropdown
        '
        Me.cmDropdown.Items.AddRange(New ComponentFactory.Krypton.Toolkit.KryptonContextMenuItemBase() {Me.lblHeading, Me.mnuItems})
        '
        'lblHeading
        '
        Me.lblHeading.ExtraText = ""
        '
        'PRComboboxButton
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.btnCombo)
        Me.Name = "PRComboboxButton"
        Me.Size = New System.Drawing.Size(254, 22)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnCombo As ComponentFactory.Krypton.Toolkit.KryptonDropButton
    Friend WithEvents cmDropdown As ComponentFactory.Krypton.Toolkit.KryptonContextMenu
    Friend WithEvents lblHeading As ComponentFactory.Krypton.Toolkit.KryptonContextMenuHeading
    Friend WithEvents mnuItems As ComponentFactory.Krypton.Toolkit.KryptonContextMenuItems

End Class
