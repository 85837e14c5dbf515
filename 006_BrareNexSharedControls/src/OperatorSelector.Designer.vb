<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class OperatorSelector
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
        Me.btnOperator = New ComponentFactory.Krypton.Toolkit.KryptonDropButton()
        Me.cmsOperators = New ComponentFactory.Krypton.Toolkit.KryptonContextMenu()
        Me.KryptonContextMenuHeading1 = New ComponentFactory.Krypton.Toolkit.KryptonContextMenuHeading()
        Me.mnuOperators = New ComponentFactory.Krypton.Toolkit.KryptonContextMenuItems()
        Me.KryptonContextMenuItem3 = New ComponentFactory.Krypton.Toolkit.KryptonContextMenuItem()
        Me.KryptonContextMenuItem5 = New ComponentFactory.Krypton.Toolkit.KryptonContextMenuItem()
        Me.KryptonContextMenuItem1 = New ComponentFactory.Krypton.Toolkit.KryptonContextMenuItem()
        Me.KryptonContextMenuItem4 = New ComponentFactory.Krypton.Toolkit.KryptonContextMenuItem()
        Me.KryptonContextMenuItem2 = New ComponentFactory.Krypton.Toolkit.KryptonContextMenuItem()
        Me.KryptonContextMenuItem6 = New ComponentFactory.Krypton.Toolkit.KryptonContextMenuItem()
        Me.SuspendLayout()
        '
        'btnOperator
        '
        Me.btnOperator.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnOperator.DropDownOrientation = ComponentFactory.Krypton.Toolkit.VisualOrientation.Right
        Me.btnOperator.KryptonContextMenu = Me.cmsOperators
        Me.btnOperator.Location = New System.Drawing.Point(0, 0)
        Me.btnOperator.Name = "btnOperator"
        Me.btnOperator.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.Office2010Blue
        Me.btnOperator.Size = New System.Drawing.Size(61, 36)
        Me.btnOperator.Splitter = False
        Me.btnOperator.StateCommon.Content.Padding = New System.Windows.Forms.Padding(-2)
        Me.btnOperator.StateCommon.Content.ShortText.Font = New System.Drawing.Font("Arial Rounded MT Bold", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnOperator.TabIndex = 0
        Me.btnOperator.Values.Text = ""
        '
        'cmsOperators
        '
        Me.cmsOperators.Items.AddRange(New ComponentFactory.Krypton.Toolkit.KryptonContextMenuItemBase() {Me.KryptonContextMenuHeading1, Me.mnuOperators})
        '
        'cmsOperators.StateCommon.ItemTextAlternate
        '
        Me.cmsOperators.StateCommon.ItemTextAlternate.LongText.Color1 = System.Drawing.Color.Gray
        Me.cmsOperators.StateCommon.ItemTextAlternate.LongText.Color2 = System.Drawing.Color.Gray
        '
        'cmsOperators.StateCommon.ItemTextStandard
        '
        Me.cmsOperators.StateCommon.ItemTextStandard.LongText.Color1 = System.Drawing.Color.Gray
        Me.cmsOperators.StateCommon.ItemTextStandard.LongText.Color2 = System.Drawing.Color.Gray
        '
        'KryptonContextMenuHeading1
        '
        Me.KryptonContextMenuHeading1.ExtraText = ""
        Me.KryptonContextMenuHeading1.Text = "Available Operators"
        '
        'mnuOperators
        '
        Me.mnuOperators.Items.AddRange(New ComponentFactory.Krypton.Toolkit.KryptonContextMenuItemBase() {Me.KryptonContextMenuItem3, Me.KryptonContextMenuItem5, Me.KryptonContextMenuItem1, Me.KryptonContextMenuItem4, Me.KryptonContextMenuItem2, Me.KryptonContextMenuItem6})
        '
        'KryptonContextMenuItem3
        '
        Me.KryptonContextMenuItem3.ExtraText = "Starts with"
        Me.KryptonContextMenuItem3.Text = "*..."
        '
        'KryptonContextMenuItem5
        '
        Me.KryptonContextMenuItem5.ExtraText = "Contains"
        Me.KryptonContextMenuItem5.Text = "..*.."
        '
        'KryptonContextMenuItem1
        '
        Me.KryptonContextMenuItem1.ExtraText = "Equals exactly"
        Me.KryptonContextMenuItem1.Text = "="
        '
        'KryptonContextMenuItem4
        '
        Me.KryptonContextMenuItem4.ExtraText = "Ends with"
        Me.KryptonContextMenuItem4.Text = "...*"
        '
        'KryptonContextMenuItem2
        '
        Me.KryptonContextMenuItem2.ExtraText = "Not equal to"
        Me.KryptonContextMenuItem2.Text = "< >"
        '
        'KryptonContextMenuItem6
        '
        Me.KryptonContextMenuItem6.ExtraText = "Use custom wildcards"
        Me.KryptonContextMenuItem6.Text = "*/?"
        '
        'OperatorSelector
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.btnOperator)
        Me.Name = "OperatorSelector"
        Me.Size = New System.Drawing.Size(61, 36)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnOperator As ComponentFactory.Krypton.Toolkit.KryptonDropButton
    Friend WithEvents cmsOperators As ComponentFactory.Krypton.Toolkit.KryptonContextMenu
    Friend WithEvents KryptonContextMenuHeading1 As ComponentFactory.Krypton.Toolkit.KryptonContextMenuHeading
    Friend WithEvents mnuOperators As ComponentFactory.Krypton.Toolkit.KryptonContextMenuItems
    Friend WithEvents KryptonContextMenuItem3 As ComponentFactory.Krypton.Toolkit.KryptonContextMenuItem
    Friend WithEvents KryptonContextMenuItem1 As ComponentFactory.Krypton.Toolkit.KryptonContextMenuItem
    Friend WithEvents KryptonContextMenuItem2 As ComponentFactory.Krypton.Toolkit.KryptonContextMenuItem
    Friend WithEvents KryptonContextMenuItem4 As ComponentFactory.Krypton.Toolkit.KryptonContextMenuItem
    Friend WithEvents KryptonContextMenuItem5 As ComponentFactory.Krypton.Toolkit.KryptonContextMenuItem
    Friend WithEvents KryptonContextMenuItem6 As ComponentFactory.Krypton.Toolkit.KryptonContextMenuItem
End Class
