<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class HtmlEditorZoom
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.btnCancel = New BrareNex.SharedControls.DialogButton
        Me.btnOk = New BrareNex.SharedControls.DialogButton
        Me.txtHtml = New BrareNex.SharedControls.HtmlTextbox
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.btnCancel)
        Me.Panel1.Controls.Add(Me.btnOk)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 398)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(624, 44)
        Me.Panel1.TabIndex = 1
        '
        'btnCancel
        '
        Me.btnCancel.ButtonType = BrareNex.SharedControls.DialogButton.ButtonTypeEnum.Cancel
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(12, 8)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Office2007ColorScheme = Syncfusion.Windows.Forms.Office2007Theme.Blue
        Me.btnCancel.Size = New System.Drawing.Size(90, 28)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = ""
        '
        'btnOk
        '
        Me.btnOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOk.ButtonType = BrareNex.SharedControls.DialogButton.ButtonTypeEnum.Ok
        Me.btnOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOk.Location = New System.Drawing.Point(522, 8)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Office2007ColorScheme = Syncfusion.Windows.Forms.Office2007Theme.Blue
        Me.btnOk.Size = New System.Drawing.Size(90, 28)
        Me.btnOk.TabIndex = 0
        Me.btnOk.Text = ""
        '
        'txtHtml
        '
        Me.txtHtml.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtHtml.Location = New System.Drawing.Point(0, 0)
        Me.txtHtml.Name = "txtHtml"
        Me.txtHtml.ShowToolbars = True
        Me.txtHtml.Size = New System.Drawing.Size(624, 398)
        Me.txtHtml.TabIndex = 0
        '
        'HtmlEditorZoom
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(624, 442)
        Me.Controls.Add(Me.txtHtml)
        Me.Controls.Add(Me.Panel1)
        Me.Name = "HtmlEditorZoom"
        Me.Text = "HTML Text Editor"
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents btnCancel As BrareNex.SharedControls.DialogButton
    Friend WithEvents btnOk As BrareNex.SharedControls.DialogButton
    Friend WithEvents txtHtml As BrareNex.SharedControls.HtmlTextbox
End Class
