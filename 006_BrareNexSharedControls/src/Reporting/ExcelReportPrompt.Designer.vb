Namespace Reporting
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ExcelReportPrompt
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
        Me.wbxMain = New BrareNex.SharedControls.WizardResultBox
        Me.btnCancel = New BrareNex.SharedControls.DialogButton
        Me.btnPreviewExcel = New BrareNex.SharedControls.DialogButton
        Me.btnSave = New BrareNex.SharedControls.DialogButton
        Me.btnSaveAndOpen = New BrareNex.SharedControls.DialogButton
        Me.dlgSave = New System.Windows.Forms.SaveFileDialog
        Me.wbxMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'wbxMain
        '
        Me.wbxMain.Controls.Add(Me.btnSaveAndOpen)
        Me.wbxMain.Controls.Add(Me.btnSave)
        Me.wbxMain.Controls.Add(Me.btnPreviewExcel)
        Me.wbxMain.Controls.Add(Me.btnCancel)
        Me.wbxMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.wbxMain.ErrorString = "An error occurred while performing the requested actions:"
        Me.wbxMain.Location = New System.Drawing.Point(0, 0)
        Me.wbxMain.MinimumSize = New System.Drawing.Size(424, 161)
        Me.wbxMain.Name = "wbxMain"
        Me.wbxMain.Result = BrareNex.SharedControls.WizardResultBox.WizardResultEnum.Success
        Me.wbxMain.Size = New System.Drawing.Size(459, 223)
        Me.wbxMain.SuccessString = "The Excel Report has been generated.  What would you like to do now?"
        Me.wbxMain.TabIndex = 0
        Me.wbxMain.Text = "WizardResultBox1"
        Me.wbxMain.Title = "Excel Report Actions"
        Me.wbxMain.WarningString = "The wizard has completed, but one or more warnings have occurred."
        '
        'btnCancel
        '
        Me.btnCancel.AllowResize = True
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.ButtonType = BrareNex.SharedControls.DialogButton.ButtonTypeEnum.Cancel
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(337, 183)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Office2007ColorScheme = Syncfusion.Windows.Forms.Office2007Theme.Blue
        Me.btnCancel.Size = New System.Drawing.Size(110, 28)
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = ""
        '
        'btnPreviewExcel
        '
        Me.btnPreviewExcel.AllowResize = True
        Me.btnPreviewExcel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnPreviewExcel.ButtonType = BrareNex.SharedControls.DialogButton.ButtonTypeEnum.Execute
        Me.btnPreviewExcel.Location = New System.Drawing.Point(12, 183)
        Me.btnPreviewExcel.Name = "btnPreviewExcel"
        Me.btnPreviewExcel.Office2007ColorScheme = Syncfusion.Windows.Forms.Office2007Theme.Blue
        Me.btnPreviewExcel.Size = New System.Drawing.Size(202, 28)
        Me.btnPreviewExcel.TabIndex = 2
        Me.btnPreviewExcel.Text = "&Preview with Excel (temp file)"
        '
        'btnSave
        '
        Me.btnSave.AllowResize = True
        Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSave.ButtonType = BrareNex.SharedControls.DialogButton.ButtonTypeEnum.Save
        Me.btnSave.Location = New System.Drawing.Point(12, 149)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Office2007ColorScheme = Syncfusion.Windows.Forms.Office2007Theme.Blue
        Me.btnSave.Size = New System.Drawing.Size(202, 28)
        Me.btnSave.TabIndex = 1
        Me.btnSave.Text = "&Save to File"
        '
        'btnSaveAndOpen
        '
        Me.btnSaveAndOpen.AllowResize = True
        Me.btnSaveAndOpen.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSaveAndOpen.ButtonType = BrareNex.SharedControls.DialogButton.ButtonTypeEnum.Execute
        Me.btnSaveAndOpen.Location = New System.Drawing.Point(12, 115)
        Me.btnSaveAndOpen.Name = "btnSaveAndOpen"
        Me.btnSaveAndOpen.Office2007ColorScheme = Syncfusion.Windows.Forms.Office2007Theme.Blue
        Me.btnSaveAndOpen.Size = New System.Drawing.Size(202, 28)
        Me.btnSaveAndOpen.TabIndex = 0
        Me.btnSaveAndOpen.Text = "Save to File && Open"
        '
        'dlgSave
        '
        Me.dlgSave.Filter = "Excel Workbooks|*.xls"
        Me.dlgSave.Title = "Save Excel Report As..."
        '
        'ExcelReportPrompt
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(459, 223)
        Me.Controls.Add(Me.wbxMain)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ExcelReportPrompt"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Excel Report"
        Me.wbxMain.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents wbxMain As WizardResultBox
    Friend WithEvents btnSave As DialogButton
    Friend WithEvents btnCancel As DialogButton
    Friend WithEvents dlgSave As System.Windows.Forms.SaveFileDialog
    Friend WithEvents btnSaveAndOpen As DialogButton
    Friend WithEvents btnPreviewExcel As DialogButton
End Class
End Namespace
