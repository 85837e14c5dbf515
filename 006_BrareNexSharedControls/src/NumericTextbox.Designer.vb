<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class NumericTextbox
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
        Me.txtMain = New DevComponents.DotNetBar.Controls.TextBoxX
        Me.SuspendLayout()
        '
        'txtMain
        '
        Me.txtMain.Border.Class = "TextBoxBorder"
        Me.txtMain.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.txtMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtMain.Location = New System.Drawing.Point(0, 0)
        Me.txtMain.Name = "txtMain"
        Me.txtMain.Size = New System.Drawing.Size(112, 20)
        Me.txtMain.TabIndex = 1
        Me.txtMain.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtMain.WatermarkBehavior = DevComponents.DotNetBar.eWatermarkBehavior.HideNonEmpty
        '
        'NumericTextbox
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.txtMain)
        Me.Name = "NumericTextbox"
        Me.Size = New System.Drawing.Size(112, 20)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents txtMain As DevComponents.DotNetBar.Controls.TextBoxX

End Class
