<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DocumentUploader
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
        Me.lblFileSize = New System.Windows.Forms.Label
        Me.btnAction = New DevComponents.DotNetBar.ButtonX
        Me.biPreview = New DevComponents.DotNetBar.ButtonItem
        Me.biExport = New DevComponents.DotNetBar.ButtonItem
        Me.biLoadFromFile = New DevComponents.DotNetBar.ButtonItem
        Me.biPaste = New DevComponents.DotNetBar.ButtonItem
        Me.biDelete = New DevComponents.DotNetBar.ButtonItem
        Me.LabelX1 = New DevComponents.DotNetBar.LabelX
        Me.LabelX2 = New DevComponents.DotNetBar.LabelX
        Me.txtContent = New BrareNex.SharedControls.PRTextbox
        Me.txtDocumentName = New BrareNex.SharedControls.PRTextbox
        CType(Me.txtContent, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtDocumentName, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblFileSize
        '
        Me.lblFileSize.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblFileSize.Location = New System.Drawing.Point(304, 0)
        Me.lblFileSize.Name = "lblFileSize"
        Me.lblFileSize.Size = New System.Drawing.Size(60, 20)
        Me.lblFileSize.TabIndex = 4
        Me.lblFileSize.Text = "0 kb"
        Me.lblFileSize.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnAction
        '
        Me.btnAction.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnAction.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAction.AutoExpandOnClick = True
        Me.btnAction.ColorTable = DevComponents.DotNetBar.eButtonColor.Office2007WithBackground
        Me.btnAction.Location = New System.Drawing.Point(278, 0)
        Me.btnAction.Name = "btnAction"
        Me.btnAction.Size = New System.Drawing.Size(30, 20)
        Me.btnAction.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.btnAction.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.biPreview, Me.biExport, Me.biLoadFromFile, Me.biPaste, Me.biDelete})
        Me.btnAction.TabIndex = 1
        Me.btnAction.Text = "..."
        '
        'biPreview
        '
        Me.biPreview.GlobalItem = False
        Me.biPreview.Name = "biPreview"
        Me.biPreview.Text = "Preview<br /><font color=""gray"">Save to a temp file and open it</font>"
        '
        'biExport
        '
        Me.biExport.GlobalItem = False
        Me.biExport.Name = "biExport"
        Me.biExport.Text = "Save Document to File"
        '
        'biLoadFromFile
        '
        Me.biLoadFromFile.BeginGroup = True
        Me.biLoadFromFile.GlobalItem = False
        Me.biLoadFromFile.Name = "biLoadFromFile"
        Me.biLoadFromFile.Text = "Load Document from File"
        '
        'biPaste
        '
        Me.biPaste.GlobalItem = False
        Me.biPaste.Name = "biPaste"
        Me.biPaste.Text = "Paste from Clipboard"
        '
        'biDelete
        '
        Me.biDelete.BeginGroup = True
        Me.biDelete.GlobalItem = False
        Me.biDelete.Name = "biDelete"
        Me.biDelete.Text = "Delete"
        '
        'LabelX1
        '
        Me.LabelX1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX1.Location = New System.Drawing.Point(0, 0)
        Me.LabelX1.Name = "LabelX1"
        Me.LabelX1.Size = New System.Drawing.Size(117, 20)
        Me.LabelX1.TabIndex = 7
        Me.LabelX1.Text = "Filename"
        '
        'LabelX2
        '
        Me.LabelX2.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX2.Location = New System.Drawing.Point(0, 26)
        Me.LabelX2.Name = "LabelX2"
        Me.LabelX2.Size = New System.Drawing.Size(117, 20)
        Me.LabelX2.TabIndex = 8
        Me.LabelX2.Text = "Document Name"
        '
        'txtContent
        '
        Me.txtContent.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtContent.BackColor = System.Drawing.Color.GhostWhite
        Me.txtContent.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.txtContent.ForeColor = System.Drawing.Color.Red
        Me.txtContent.HiddenValue = Nothing
        Me.txtContent.Location = New System.Drawing.Point(123, 0)
        Me.txtContent.MaxLength = 200
        Me.txtContent.Name = "txtContent"
        Me.txtContent.ReadOnly = True
        Me.txtContent.Size = New System.Drawing.Size(149, 20)
        Me.txtContent.TabIndex = 0
        Me.txtContent.Text = "Not Loaded"
        '
        'txtDocumentName
        '
        Me.txtDocumentName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDocumentName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtDocumentName.HiddenValue = Nothing
        Me.txtDocumentName.Location = New System.Drawing.Point(123, 26)
        Me.txtDocumentName.MaxLength = 150
        Me.txtDocumentName.Name = "txtDocumentName"
        Me.txtDocumentName.Size = New System.Drawing.Size(244, 20)
        Me.txtDocumentName.TabIndex = 2
        '
        'DocumentUploader
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.LabelX2)
        Me.Controls.Add(Me.LabelX1)
        Me.Controls.Add(Me.btnAction)
        Me.Controls.Add(Me.lblFileSize)
        Me.Controls.Add(Me.txtContent)
        Me.Controls.Add(Me.txtDocumentName)
        Me.MinimumSize = New System.Drawing.Size(300, 50)
        Me.Name = "DocumentUploader"
        Me.Size = New System.Drawing.Size(367, 50)
        CType(Me.txtContent, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtDocumentName, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblFileSize As System.Windows.Forms.Label
    Friend WithEvents btnAction As DevComponents.DotNetBar.ButtonX
    Friend WithEvents biPreview As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents biExport As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents biLoadFromFile As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents biPaste As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents biDelete As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents LabelX1 As DevComponents.DotNetBar.LabelX
    Friend WithEvents LabelX2 As DevComponents.DotNetBar.LabelX
    Public WithEvents txtContent As BrareNex.SharedControls.PRTextbox
    Public WithEvents txtDocumentName As BrareNex.SharedControls.PRTextbox

End Class
