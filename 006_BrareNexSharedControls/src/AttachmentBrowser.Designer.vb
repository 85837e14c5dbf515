<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AttachmentBrowser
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AttachmentBrowser))
        Me.Bar1 = New DevComponents.DotNetBar.Bar()
        Me.lblCount = New DevComponents.DotNetBar.LabelItem()
        Me.lblFilename = New DevComponents.DotNetBar.LabelItem()
        Me.lblFileSize = New DevComponents.DotNetBar.LabelItem()
        Me.lblDateChanged = New DevComponents.DotNetBar.LabelItem()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.tsList = New Syncfusion.Windows.Forms.Tools.ToolStripEx()
        Me.tsbNew = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbDelete = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbExport = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbRefresh = New System.Windows.Forms.ToolStripButton()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.tsSelected = New Syncfusion.Windows.Forms.Tools.ToolStripEx()
        Me.tsbPreview = New System.Windows.Forms.ToolStripButton()
        Me.tsbSaveTo = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbLoadFrom = New System.Windows.Forms.ToolStripButton()
        Me.tsbPaste = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbOk = New System.Windows.Forms.ToolStripButton()
        Me.tsbCancel = New System.Windows.Forms.ToolStripButton()
        Me.PanelEx1 = New DevComponents.DotNetBar.PanelEx()
        Me.txtDescription = New PRTextbox()
        Me.cboStatus = New PRCombobox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtDocumentName = New PRTextbox()
        Me.cboCategory = New PRCombobox()
        Me.cboDocumentType = New PRCombobox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lblCategory = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lvwData = New BrareNex.SharedControls.ListViews.PRListView()
        Me.errInfo = New ErrorProviderExt(Me.components)
        CType(Me.Bar1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.tsList.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.tsSelected.SuspendLayout()
        Me.PanelEx1.SuspendLayout()
        CType(Me.txtDescription,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.cboStatus,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.txtDocumentName,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.cboCategory,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.cboDocumentType,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.errInfo,System.ComponentModel.ISupportInitialize).BeginInit
        Me.SuspendLayout
        '
        'Bar1
        '
        Me.Bar1.AntiAlias = true
        Me.Bar1.BarType = DevComponents.DotNetBar.eBarType.StatusBar
        Me.Bar1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Bar1.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.lblCount, Me.lblFilename, Me.lblFileSize, Me.lblDateChanged})
        Me.Bar1.ItemSpacing = 5
        Me.Bar1.Location = New System.Drawing.Point(0, 330)
        Me.Bar1.Name = "Bar1"
        Me.Bar1.Size = New System.Drawing.Size(688, 23)
        Me.Bar1.Stretch = true
        Me.Bar1.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.Bar1.TabIndex = 2
        Me.Bar1.TabStop = false
        Me.Bar1.Text = "Bar1"
        '
        'lblCount
        '
        Me.lblCount.Name = "lblCount"
        Me.lblCount.Text = "0 Documents Listed"
        '
        'lblFilename
        '
        Me.lblFilename.BeginGroup = true
        Me.lblFilename.BorderSide = DevComponents.DotNetBar.eBorderSide.Left
        Me.lblFilename.BorderType = DevComponents.DotNetBar.eBorderType.DoubleLine
        Me.lblFilename.Name = "lblFilename"
        Me.lblFilename.PaddingRight = 2
        Me.lblFilename.Stretch = true
        Me.lblFilename.Text = "File not loaded"
        Me.lblFilename.TextAlignment = System.Drawing.StringAlignment.Far
        Me.lblFilename.Tooltip = "Original name of the file that is loaded"
        '
        'lblFileSize
        '
        Me.lblFileSize.BorderSide = DevComponents.DotNetBar.eBorderSide.Left
        Me.lblFileSize.BorderType = DevComponents.DotNetBar.eBorderType.DoubleLine
        Me.lblFileSize.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64,Byte),Integer), CType(CType(64,Byte),Integer), CType(CType(64,Byte),Integer))
        Me.lblFileSize.Name = "lblFileSize"
        Me.lblFileSize.PaddingRight = 2
        Me.lblFileSize.Text = "0 kb"
        Me.lblFileSize.Tooltip = "Size of the loaded document"
        '
        'lblDateChanged
        '
        Me.lblDateChanged.ForeColor = System.Drawing.Color.Black
        Me.lblDateChanged.Name = "lblDateChanged"
        Me.lblDateChanged.Text = "<Never>"
        Me.lblDateChanged.Tooltip = "Date and Time when this document was last updated"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.tsList)
        Me.Panel1.Controls.Add(Me.Panel2)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(688, 57)
        Me.Panel1.TabIndex = 3
        '
        'tsList
        '
        Me.tsList.BorderStyle = Syncfusion.Windows.Forms.Tools.ToolStripBorderStyle.Office2007
        Me.tsList.CaptionAlignment = Syncfusion.Windows.Forms.Tools.CaptionAlignment.Office2007_Horizontal
        Me.tsList.CaptionStyle = Syncfusion.Windows.Forms.Tools.CaptionStyle.Office2007
        Me.tsList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tsList.ForeColor = System.Drawing.Color.MidnightBlue
        Me.tsList.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tsList.Image = Nothing
        Me.tsList.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbNew, Me.ToolStripSeparator2, Me.tsbDelete, Me.ToolStripSeparator3, Me.tsbExport, Me.ToolStripSeparator4, Me.tsbRefresh})
        Me.tsList.Location = New System.Drawing.Point(0, 0)
        Me.tsList.Name = "tsList"
        Me.tsList.OfficeColorScheme = Syncfusion.Windows.Forms.Tools.ToolStripEx.ColorScheme.Black
        Me.tsList.ShowItemToolTips = true
        Me.tsList.ShowLauncher = false
        Me.tsList.Size = New System.Drawing.Size(368, 57)
        Me.tsList.TabIndex = 0
        Me.tsList.Text = "Documents && Attachments"
        '
        'tsbNew
        '
        Me.tsbNew.AutoSize = false
        Me.tsbNew.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbNew.Name = "tsbNew"
        Me.tsbNew.Size = New System.Drawing.Size(42, 38)
        Me.tsbNew.Text = "New"
        Me.tsbNew.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.tsbNew.ToolTipText = "Create a new item"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 38)
        '
        'tsbDelete
        '
        Me.tsbDelete.AutoSize = false
        Me.tsbDelete.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbDelete.Name = "tsbDelete"
        Me.tsbDelete.Size = New System.Drawing.Size(42, 38)
        Me.tsbDelete.Text = "Delete"
        Me.tsbDelete.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.tsbDelete.ToolTipText = "Delete the selected item"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 38)
        '
        'tsbExport
        '
        Me.tsbExport.AutoSize = false
        Me.tsbExport.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbExport.Name = "tsbExport"
        Me.tsbExport.Size = New System.Drawing.Size(42, 38)
        Me.tsbExport.Text = "Export"
        Me.tsbExport.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.tsbExport.ToolTipText = "Export this list to Excel"
        Me.tsbExport.Visible = false
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 38)
        Me.ToolStripSeparator4.Visible = false
        '
        'tsbRefresh
        '
        Me.tsbRefresh.AutoSize = false
        Me.tsbRefresh.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbRefresh.Name = "tsbRefresh"
        Me.tsbRefresh.Size = New System.Drawing.Size(45, 38)
        Me.tsbRefresh.Text = "Refresh"
        Me.tsbRefresh.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.tsSelected)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel2.Location = New System.Drawing.Point(368, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(320, 57)
        Me.Panel2.TabIndex = 5
        '
        'tsSelected
        '
        Me.tsSelected.BorderStyle = Syncfusion.Windows.Forms.Tools.ToolStripBorderStyle.Office2007
        Me.tsSelected.CaptionAlignment = Syncfusion.Windows.Forms.Tools.CaptionAlignment.Office2007_Horizontal
        Me.tsSelected.CaptionStyle = Syncfusion.Windows.Forms.Tools.CaptionStyle.Office2007
        Me.tsSelected.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tsSelected.ForeColor = System.Drawing.Color.MidnightBlue
        Me.tsSelected.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tsSelected.Image = Nothing
        Me.tsSelected.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbPreview, Me.tsbSaveTo, Me.ToolStripSeparator5, Me.tsbLoadFrom, Me.tsbPaste, Me.ToolStripSeparator6, Me.tsbOk, Me.tsbCancel})
        Me.tsSelected.Location = New System.Drawing.Point(0, 0)
        Me.tsSelected.Name = "tsSelected"
        Me.tsSelected.OfficeColorScheme = Syncfusion.Windows.Forms.Tools.ToolStripEx.ColorScheme.Black
        Me.tsSelected.ShowItemToolTips = true
        Me.tsSelected.ShowLauncher = false
        Me.tsSelected.Size = New System.Drawing.Size(320, 57)
        Me.tsSelected.TabIndex = 0
        Me.tsSelected.Text = "Actions for Selected Document"
        '
        'tsbPreview
        '
        Me.tsbPreview.AutoSize = false
        Me.tsbPreview.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbPreview.Name = "tsbPreview"
        Me.tsbPreview.Size = New System.Drawing.Size(50, 38)
        Me.tsbPreview.Text = "Preview"
        Me.tsbPreview.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.tsbPreview.ToolTipText = "Export this document to a temporary file and open it"
        '
        'tsbSaveTo
        '
        Me.tsbSaveTo.AutoSize = false
        Me.tsbSaveTo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbSaveTo.Name = "tsbSaveTo"
        Me.tsbSaveTo.Size = New System.Drawing.Size(48, 38)
        Me.tsbSaveTo.Text = "Export"
        Me.tsbSaveTo.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.tsbSaveTo.ToolTipText = "Save / Export this document to a file"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(6, 38)
        '
        'tsbLoadFrom
        '
        Me.tsbLoadFrom.AutoSize = false
        Me.tsbLoadFrom.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbLoadFrom.Name = "tsbLoadFrom"
        Me.tsbLoadFrom.Size = New System.Drawing.Size(66, 38)
        Me.tsbLoadFrom.Text = "Load From"
        Me.tsbLoadFrom.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.tsbLoadFrom.ToolTipText = "Browse for a document on your computer / network to load into the database"
        '
        'tsbPaste
        '
        Me.tsbPaste.AutoSize = false
        Me.tsbPaste.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbPaste.Name = "tsbPaste"
        Me.tsbPaste.Size = New System.Drawing.Size(45, 38)
        Me.tsbPaste.Text = "Paste"
        Me.tsbPaste.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.tsbPaste.ToolTipText = "Paste a document loaded in the clipboard"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(6, 38)
        '
        'tsbOk
        '
        Me.tsbOk.AutoSize = false
        Me.tsbOk.Font = New System.Drawing.Font("Segoe UI", 9!, System.Drawing.FontStyle.Bold)
        Me.tsbOk.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbOk.Name = "tsbOk"
        Me.tsbOk.Size = New System.Drawing.Size(45, 38)
        Me.tsbOk.Text = "Save"
        Me.tsbOk.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.tsbOk.ToolTipText = "Save / Update this document in the database"
        '
        'tsbCancel
        '
        Me.tsbCancel.AutoSize = false
        Me.tsbCancel.Font = New System.Drawing.Font("Segoe UI", 9!, System.Drawing.FontStyle.Bold)
        Me.tsbCancel.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbCancel.Name = "tsbCancel"
        Me.tsbCancel.Size = New System.Drawing.Size(48, 38)
        Me.tsbCancel.Text = "Cancel"
        Me.tsbCancel.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.tsbCancel.ToolTipText = "Cancel changes made to this document so far"
        '
        'PanelEx1
        '
        Me.PanelEx1.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelEx1.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.PanelEx1.Controls.Add(Me.txtDescription)
        Me.PanelEx1.Controls.Add(Me.cboStatus)
        Me.PanelEx1.Controls.Add(Me.Label1)
        Me.PanelEx1.Controls.Add(Me.txtDocumentName)
        Me.PanelEx1.Controls.Add(Me.cboCategory)
        Me.PanelEx1.Controls.Add(Me.cboDocumentType)
        Me.PanelEx1.Controls.Add(Me.Label3)
        Me.PanelEx1.Controls.Add(Me.lblCategory)
        Me.PanelEx1.Controls.Add(Me.Label2)
        Me.PanelEx1.Dock = System.Windows.Forms.DockStyle.Right
        Me.PanelEx1.Location = New System.Drawing.Point(397, 57)
        Me.PanelEx1.Name = "PanelEx1"
        Me.PanelEx1.Size = New System.Drawing.Size(291, 273)
        Me.PanelEx1.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelEx1.Style.BackColor1.Color = System.Drawing.Color.Transparent
        Me.PanelEx1.Style.BackColor2.Color = System.Drawing.Color.FromArgb(CType(CType(227,Byte),Integer), CType(CType(239,Byte),Integer), CType(CType(255,Byte),Integer))
        Me.PanelEx1.Style.BackgroundImage = CType(resources.GetObject("PanelEx1.Style.BackgroundImage"),System.Drawing.Image)
        Me.PanelEx1.Style.BackgroundImagePosition = DevComponents.DotNetBar.eBackgroundImagePosition.BottomLeft
        Me.PanelEx1.Style.Border = DevComponents.DotNetBar.eBorderType.RoundRectangleShadow
        Me.PanelEx1.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemBorder
        Me.PanelEx1.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemText
        Me.PanelEx1.Style.GradientAngle = 90
        Me.PanelEx1.TabIndex = 1
        '
        'txtDescription
        '
        Me.txtDescription.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.txtDescription.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtDescription.Location = New System.Drawing.Point(6, 160)
        Me.txtDescription.Multiline = true
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtDescription.Size = New System.Drawing.Size(279, 52)
        Me.txtDescription.TabIndex = 4
        Me.txtDescription.WatermarkText = "Detailed document description can be entered here"
        '
        'cboStatus
        '
        Me.cboStatus.Location = New System.Drawing.Point(110, 90)
        Me.cboStatus.Name = "cboStatus"
        Me.cboStatus.Size = New System.Drawing.Size(175, 21)
        Me.cboStatus.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(6, 90)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(87, 21)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Status"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtDocumentName
        '
        Me.txtDocumentName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.txtDocumentName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtDocumentName.Location = New System.Drawing.Point(6, 24)
        Me.txtDocumentName.Name = "txtDocumentName"
        Me.txtDocumentName.Size = New System.Drawing.Size(279, 20)
        Me.txtDocumentName.TabIndex = 0
        '
        'cboCategory
        '
        Me.cboCategory.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.cboCategory.Location = New System.Drawing.Point(6, 133)
        Me.cboCategory.Name = "cboCategory"
        Me.cboCategory.Size = New System.Drawing.Size(279, 21)
        Me.cboCategory.TabIndex = 3
        '
        'cboDocumentType
        '
        Me.cboDocumentType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.cboDocumentType.Location = New System.Drawing.Point(6, 63)
        Me.cboDocumentType.Name = "cboDocumentType"
        Me.cboDocumentType.Size = New System.Drawing.Size(279, 21)
        Me.cboDocumentType.TabIndex = 1
        '
        'Label3
        '
        Me.Label3.AutoSize = true
        Me.Label3.Location = New System.Drawing.Point(6, 8)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(153, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Enter a name for the document"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblCategory
        '
        Me.lblCategory.Location = New System.Drawing.Point(6, 117)
        Me.lblCategory.Name = "lblCategory"
        Me.lblCategory.Size = New System.Drawing.Size(166, 13)
        Me.lblCategory.TabIndex = 2
        Me.lblCategory.Text = "Category"
        Me.lblCategory.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(6, 47)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(87, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Document Type"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lvwData
        '
        Me.lvwData.AllowColumnSorting = BrareNex.SharedControls.ListViews.PRListView.ColumnSortingEnum.SingleColumn
        Me.lvwData.BackColorFrozen = System.Drawing.SystemColors.Control
        Me.lvwData.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvwData.IsBusy = false
        Me.lvwData.Location = New System.Drawing.Point(0, 57)
        Me.lvwData.MultiSelect = false
        Me.lvwData.Name = "lvwData"
        Me.lvwData.PrimaryKeyColumn.Align = System.Drawing.ContentAlignment.TopLeft
        Me.lvwData.PrimaryKeyColumn.CanImport = false
        Me.lvwData.PrimaryKeyColumn.DataType = System.Data.SqlDbType.Int
        Me.lvwData.PrimaryKeyColumn.DefaultValue = Nothing
        Me.lvwData.PrimaryKeyColumn.ID = -1
        Me.lvwData.PrimaryKeyColumn.Key = ""
        Me.lvwData.PrimaryKeyColumn.LookupTableNo = -1
        Me.lvwData.PrimaryKeyColumn.Tag = Nothing
        Me.lvwData.PrimaryKeyColumn.Updatable = BrareNex.Libraries.DataField.FieldUpdatableEnum.InsertOnly
        Me.lvwData.PrimaryKeyColumn.Value = ""
        Me.lvwData.PrimaryKeyColumn.Visible = false
        Me.lvwData.Size = New System.Drawing.Size(397, 273)
        Me.lvwData.TabIndex = 0
        Me.lvwData.VisualStyle = BrareNex.SharedControls.ListViews.PRListView.VisualStyleEnum.BrareNexBlue
        '
        'errInfo
        '
        Me.errInfo.ContainerControl = Me
        Me.errInfo.IconAlignment = System.Windows.Forms.ErrorIconAlignment.MiddleLeft
        '
        'AttachmentBrowser
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 13!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lvwData)
        Me.Controls.Add(Me.PanelEx1)
        Me.Controls.Add(Me.Bar1)
        Me.Controls.Add(Me.Panel1)
        Me.Name = "AttachmentBrowser"
        Me.Size = New System.Drawing.Size(688, 353)
        CType(Me.Bar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(false)
        Me.Panel1.PerformLayout
        Me.tsList.ResumeLayout(false)
        Me.tsList.PerformLayout
        Me.Panel2.ResumeLayout(false)
        Me.Panel2.PerformLayout
        Me.tsSelected.ResumeLayout(false)
        Me.tsSelected.PerformLayout
        Me.PanelEx1.ResumeLayout(false)
        Me.PanelEx1.PerformLayout
        CType(Me.txtDescription,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.cboStatus,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.txtDocumentName,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.cboCategory,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.cboDocumentType,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.errInfo,System.ComponentModel.ISupportInitialize).EndInit
        Me.ResumeLayout(false)

    End Sub

    Friend WithEvents lvwData As BrareNex.SharedControls.ListViews.PRListView
    Friend WithEvents Bar1 As DevComponents.DotNetBar.Bar
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents PanelEx1 As DevComponents.DotNetBar.PanelEx
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cboDocumentType As PRCombobox
    Friend WithEvents txtDocumentName As PRTextbox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents tsList As Syncfusion.Windows.Forms.Tools.ToolStripEx
    Friend WithEvents tsbNew As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbDelete As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbExport As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbRefresh As System.Windows.Forms.ToolStripButton
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents tsSelected As Syncfusion.Windows.Forms.Tools.ToolStripEx
    Friend WithEvents tsbPreview As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbSaveTo As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbLoadFrom As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbPaste As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbOk As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbCancel As System.Windows.Forms.ToolStripButton
    Friend WithEvents cboStatus As PRCombobox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cboCategory As PRCombobox
    Friend WithEvents lblCategory As System.Windows.Forms.Label
    Friend WithEvents txtDescription As PRTextbox
    Private WithEvents lblCount As DevComponents.DotNetBar.LabelItem
    Private WithEvents lblFilename As DevComponents.DotNetBar.LabelItem
    Private WithEvents lblFileSize As DevComponents.DotNetBar.LabelItem
    Private WithEvents lblDateChanged As DevComponents.DotNetBar.LabelItem
    Friend WithEvents errInfo As ErrorProviderExt

End Class
