<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PRComboboxExt
    Inherits BrareNex.SharedControls.PRCombobox

    'Component overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.btnActions = New ComponentFactory.Krypton.Toolkit.KryptonDropButton
        CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cboData
        '
        Me.cboData.Size = New System.Drawing.Size(242, 21)
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.Transparent
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel1.Location = New System.Drawing.Point(242, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(5, 20)
        Me.Panel1.TabIndex = 4
        '
        'btnActions
        '
        Me.btnActions.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnActions.DropDownOrientation = ComponentFactory.Krypton.Toolkit.VisualOrientation.Right
        Me.btnActions.Location = New System.Drawing.Point(247, 0)
        Me.btnActions.Name = "btnActions"
        Me.btnActions.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.Office2007Black
        Me.btnActions.Size = New System.Drawing.Size(32, 20)
        Me.btnActions.Splitter = False
        Me.btnActions.StateCommon.Content.Padding = New System.Windows.Forms.Padding(0, -2, -2, -2)
        Me.btnActions.StateCommon.Content.ShortText.ImageAlign = ComponentFactory.Krypton.Toolkit.PaletteRectangleAlign.Control
        Me.btnActions.StateCommon.Content.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.btnActions.TabIndex = 3
        Me.btnActions.Values.Text = "..."
        '
        'PRComboboxExt
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.btnActions)
        Me.Name = "PRComboboxExt"
        Me.Controls.SetChildIndex(Me.btnActions, 0)
        Me.Controls.SetChildIndex(Me.Panel1, 0)
        Me.Controls.SetChildIndex(Me.cboData, 0)
        CType(Me, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents btnActions As ComponentFactory.Krypton.Toolkit.KryptonDropButton
End Class
