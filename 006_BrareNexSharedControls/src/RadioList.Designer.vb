<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RadioList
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
        Me.components = New System.ComponentModel.Container
        Me.flowMain = New Syncfusion.Windows.Forms.Tools.FlowLayout(Me.components)
        CType(Me.flowMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'flowMain
        '
        Me.flowMain.Alignment = CType(1, Syncfusion.Windows.Forms.Tools.FlowAlignment)
        Me.flowMain.BottomMargin = -2
        Me.flowMain.ContainerControl = Me
        Me.flowMain.HGap = 0
        Me.flowMain.TopMargin = -2
        Me.flowMain.VGap = -4
        '
        'RadioList
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Margin = New System.Windows.Forms.Padding(0)
        Me.Name = "RadioList"
        Me.Size = New System.Drawing.Size(245, 18)
        CType(Me.flowMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents flowMain As Syncfusion.Windows.Forms.Tools.FlowLayout

End Class
