<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EllipsButton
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
        Me.btnItem = New DevComponents.DotNetBar.ButtonX()
        Me.SuspendLayout()
        '
        'btnItem
        '
        Me.btnItem.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnItem.AutoExpandOnClick = True
        Me.btnItem.ColorTable = DevComponents.DotNetBar.eButtonColor.Flat
        Me.btnItem.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnItem.ImageTextSpacing = -4
        Me.btnItem.Location = New System.Drawing.Point(0, 0)
        Me.btnItem.Name = "btnItem"
        Me.btnItem.Size = New System.Drawing.Size(26, 20)
        Me.btnItem.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.btnItem.SubItemsExpandWidth = 10
        Me.btnItem.Symbol = ""
        Me.btnItem.SymbolColor = System.Drawing.Color.Black
        Me.btnItem.SymbolSize = 11.0!
        Me.btnItem.TabIndex = 0
        Me.btnItem.TextAlignment = DevComponents.DotNetBar.eButtonTextAlignment.Right
        '
        'EllipsButton
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.btnItem)
        Me.MaximumSize = New System.Drawing.Size(200, 24)
        Me.MinimumSize = New System.Drawing.Size(26, 20)
        Me.Name = "EllipsButton"
        Me.Size = New System.Drawing.Size(26, 20)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnItem As DevComponents.DotNetBar.ButtonX

End Class
