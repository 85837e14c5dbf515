<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DeleteBox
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DeleteBox))
        Me.khgDeleteOption = New ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup()
        Me.lblReason = New DevComponents.DotNetBar.LabelX()
        Me.panOptions = New DevComponents.DotNetBar.ItemPanel()
        Me.biDelete = New DevComponents.DotNetBar.ButtonItem()
        Me.biSetInactive = New DevComponents.DotNetBar.ButtonItem()
        Me.biUndelete = New DevComponents.DotNetBar.ButtonItem()
        Me.khgItems = New ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.btnCancel = New BrareNex.SharedControls.DialogButton()
        Me.btnOk = New BrareNex.SharedControls.DialogButton()
        Me.StyleManager1 = New DevComponents.DotNetBar.StyleManager(Me.components)
        Me.LabelX1 = New DevComponents.DotNetBar.LabelX()
        Me.panBanner = New BrareNex.SharedControls.BannerForEditorNew()
        Me.LabelX2 = New DevComponents.DotNetBar.LabelX()
        Me.lvwItems = New BrareNex.SharedControls.ListViews.PRListView()
        Me.cboReason = New BrareNex.SharedControls.PRCombobox()
        CType(Me.khgDeleteOption, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.khgDeleteOption.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.khgDeleteOption.Panel.SuspendLayout()
        Me.khgDeleteOption.SuspendLayout()
        CType(Me.khgItems, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.khgItems.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.khgItems.Panel.SuspendLayout()
        Me.khgItems.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.panBanner.SuspendLayout()
        CType(Me.cboReason, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'khgDeleteOption
        '
        Me.khgDeleteOption.Dock = System.Windows.Forms.DockStyle.Top
        Me.khgDeleteOption.HeaderVisibleSecondary = False
        Me.khgDeleteOption.Location = New System.Drawing.Point(6, 0)
        Me.khgDeleteOption.Name = "khgDeleteOption"
        '
        'khgDeleteOption.Panel
        '
        Me.khgDeleteOption.Panel.Controls.Add(Me.cboReason)
        Me.khgDeleteOption.Panel.Controls.Add(Me.lblReason)
        Me.khgDeleteOption.Panel.Controls.Add(Me.panOptions)
        Me.khgDeleteOption.Size = New System.Drawing.Size(450, 105)
        Me.khgDeleteOption.StateCommon.HeaderPrimary.Content.ShortText.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.khgDeleteOption.TabIndex = 0
        Me.khgDeleteOption.ValuesPrimary.Heading = "Please specify action to be taken"
        Me.khgDeleteOption.ValuesPrimary.Image = Nothing
        '
        'lblReason
        '
        Me.lblReason.BackColor = System.Drawing.Color.White
        Me.lblReason.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.lblReason.Location = New System.Drawing.Point(5, 59)
        Me.lblReason.Name = "lblReason"
        Me.lblReason.Size = New System.Drawing.Size(132, 20)
        Me.lblReason.TabIndex = 0
        Me.lblReason.Text = "Reason"
        '
        'panOptions
        '
        '
        '
        '
        Me.panOptions.BackgroundStyle.Class = "ItemPanel"
        Me.panOptions.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.panOptions.ContainerControlProcessDialogKey = True
        Me.panOptions.Dock = System.Windows.Forms.DockStyle.Top
        Me.panOptions.DragDropSupport = True
        Me.panOptions.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.biDelete, Me.biSetInactive, Me.biUndelete})
        Me.panOptions.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.panOptions.Location = New System.Drawing.Point(0, 0)
        Me.panOptions.Name = "panOptions"
        Me.panOptions.Size = New System.Drawing.Size(448, 58)
        Me.panOptions.TabIndex = 0
        Me.panOptions.Text = "ItemPanel1"
        '
        'biDelete
        '
        Me.biDelete.AutoCheckOnClick = True
        Me.biDelete.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.biDelete.CommandParameter = "0"
        Me.biDelete.FixedSize = New System.Drawing.Size(140, 52)
        Me.biDelete.Image = CType(resources.GetObject("biDelete.Image"), System.Drawing.Image)
        Me.biDelete.Name = "biDelete"
        Me.biDelete.OptionGroup = "Delete"
        Me.biDelete.Text = "Delete <br />Permanently"
        '
        'biSetInactive
        '
        Me.biSetInactive.AutoCheckOnClick = True
        Me.biSetInactive.BeginGroup = True
        Me.biSetInactive.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.biSetInactive.Checked = True
        Me.biSetInactive.CommandParameter = "2"
        Me.biSetInactive.FixedSize = New System.Drawing.Size(140, 52)
        Me.biSetInactive.Image = CType(resources.GetObject("biSetInactive.Image"), System.Drawing.Image)
        Me.biSetInactive.Name = "biSetInactive"
        Me.biSetInactive.OptionGroup = "Delete"
        Me.biSetInactive.Text = "Hide / <br />Set Inactive"
        '
        'biUndelete
        '
        Me.biUndelete.AutoCheckOnClick = True
        Me.biUndelete.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.biUndelete.CommandParameter = "1"
        Me.biUndelete.FixedSize = New System.Drawing.Size(140, 52)
        Me.biUndelete.Image = CType(resources.GetObject("biUndelete.Image"), System.Drawing.Image)
        Me.biUndelete.Name = "biUndelete"
        Me.biUndelete.OptionGroup = "Delete"
        Me.biUndelete.Text = "Restore /<br />Undelete"
        '
        'khgItems
        '
        Me.khgItems.Dock = System.Windows.Forms.DockStyle.Fill
        Me.khgItems.HeaderVisibleSecondary = False
        Me.khgItems.Location = New System.Drawing.Point(6, 111)
        Me.khgItems.Name = "khgItems"
        '
        'khgItems.Panel
        '
        Me.khgItems.Panel.Controls.Add(Me.lvwItems)
        Me.khgItems.Size = New System.Drawing.Size(450, 152)
        Me.khgItems.StateCommon.HeaderPrimary.Content.ShortText.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.khgItems.TabIndex = 1
        Me.khgItems.ValuesPrimary.Heading = "Review the records to be deleted"
        Me.khgItems.ValuesPrimary.Image = Nothing
        '
        'Panel1
        '
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 53)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(462, 6)
        Me.Panel1.TabIndex = 3
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.khgItems)
        Me.Panel2.Controls.Add(Me.Panel4)
        Me.Panel2.Controls.Add(Me.khgDeleteOption)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(0, 59)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Padding = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Panel2.Size = New System.Drawing.Size(462, 263)
        Me.Panel2.TabIndex = 0
        '
        'Panel4
        '
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel4.Location = New System.Drawing.Point(6, 105)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(450, 6)
        Me.Panel4.TabIndex = 4
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.btnCancel)
        Me.Panel3.Controls.Add(Me.btnOk)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel3.Location = New System.Drawing.Point(0, 322)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(462, 40)
        Me.Panel3.TabIndex = 1
        '
        'btnCancel
        '
        Me.btnCancel.ButtonType = BrareNex.SharedControls.DialogButton.ButtonTypeEnum.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(7, 6)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(90, 28)
        Me.btnCancel.TabIndex = 1
        '
        'btnOk
        '
        Me.btnOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOk.ButtonType = BrareNex.SharedControls.DialogButton.ButtonTypeEnum.Delete
        Me.btnOk.Location = New System.Drawing.Point(366, 6)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(90, 28)
        Me.btnOk.TabIndex = 0
        '
        'StyleManager1
        '
        Me.StyleManager1.ManagerStyle = DevComponents.DotNetBar.eStyle.Office2013
        Me.StyleManager1.MetroColorParameters = New DevComponents.DotNetBar.Metro.ColorTables.MetroColorGeneratorParameters(System.Drawing.Color.White, System.Drawing.Color.FromArgb(CType(CType(43, Byte), Integer), CType(CType(87, Byte), Integer), CType(CType(154, Byte), Integer)))
        '
        'LabelX1
        '
        Me.LabelX1.BackColor = System.Drawing.Color.White
        Me.LabelX1.BackgroundStyle.BackColor = System.Drawing.Color.Transparent
        Me.LabelX1.BackgroundStyle.BackColor2 = System.Drawing.Color.Transparent
        Me.LabelX1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX1.Location = New System.Drawing.Point(5, 27)
        Me.LabelX1.Name = "LabelX1"
        Me.LabelX1.Size = New System.Drawing.Size(344, 18)
        Me.LabelX1.TabIndex = 1
        Me.LabelX1.Text = "Are you sure you want to delete the selected item(s)?"
        Me.LabelX1.TextLineAlignment = System.Drawing.StringAlignment.Near
        '
        'panBanner
        '
        Me.panBanner.BannerField1.Caption = ""
        Me.panBanner.BannerField1.DefaultValue = "<Not known yet>"
        Me.panBanner.BannerField1.ResetOnNew = False
        Me.panBanner.BannerField1.Value = "-1"
        Me.panBanner.BannerField2.Caption = ""
        Me.panBanner.BannerField2.DefaultValue = "<Not known yet>"
        Me.panBanner.BannerField2.ResetOnNew = False
        Me.panBanner.BannerField2.Value = "-1"
        Me.panBanner.BannerField3.Caption = ""
        Me.panBanner.BannerField3.DefaultValue = "<Not known yet>"
        Me.panBanner.BannerField3.ResetOnNew = False
        Me.panBanner.BannerField3.Value = "-1"
        Me.panBanner.Caption_Edit = "Delete"
        Me.panBanner.CaptionFont = New System.Drawing.Font("Tahoma", 8.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle))
        Me.panBanner.CaptionForeColor = System.Drawing.Color.Navy
        Me.panBanner.Controls.Add(Me.LabelX2)
        Me.panBanner.Dock = System.Windows.Forms.DockStyle.Top
        Me.panBanner.Image_Edit = CType(resources.GetObject("panBanner.Image_Edit"), System.Drawing.Image)
        Me.panBanner.Image_New = CType(resources.GetObject("panBanner.Image_New"), System.Drawing.Image)
        Me.panBanner.Location = New System.Drawing.Point(0, 0)
        Me.panBanner.Name = "panBanner"
        Me.panBanner.Size = New System.Drawing.Size(462, 53)
        Me.panBanner.TabIndex = 4
        Me.panBanner.Text = "BannerForEditorNew1"
        Me.panBanner.ValueFont = New System.Drawing.Font("Tahoma", 8.25!)
        Me.panBanner.ValueForeColor = System.Drawing.Color.Black
        Me.panBanner.Watermark = Nothing
        '
        'LabelX2
        '
        Me.LabelX2.BackColor = System.Drawing.Color.White
        Me.LabelX2.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX2.Location = New System.Drawing.Point(7, 25)
        Me.LabelX2.Name = "LabelX2"
        Me.LabelX2.Size = New System.Drawing.Size(358, 20)
        Me.LabelX2.TabIndex = 1
        Me.LabelX2.Text = "Are you sure you want to delete the selected item(s)?"
        '
        'lvwItems
        '
        Me.lvwItems.BackColorFrozen = System.Drawing.SystemColors.Control
        Me.lvwItems.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lvwItems.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvwItems.IsBusy = False
        Me.lvwItems.Location = New System.Drawing.Point(0, 0)
        Me.lvwItems.MultiSelect = True
        Me.lvwItems.Name = "lvwItems"
        Me.lvwItems.PrimaryKeyColumn.Align = System.Drawing.ContentAlignment.TopLeft
        Me.lvwItems.PrimaryKeyColumn.CanImport = False
        Me.lvwItems.PrimaryKeyColumn.DataType = System.Data.SqlDbType.Int
        Me.lvwItems.PrimaryKeyColumn.DefaultValue = Nothing
        Me.lvwItems.PrimaryKeyColumn.ID = -1
        Me.lvwItems.PrimaryKeyColumn.Key = ""
        Me.lvwItems.PrimaryKeyColumn.LookupTableNo = -1
        Me.lvwItems.PrimaryKeyColumn.Tag = Nothing
        Me.lvwItems.PrimaryKeyColumn.Value = ""
        Me.lvwItems.PrimaryKeyColumn.Visible = False
        Me.lvwItems.Size = New System.Drawing.Size(448, 129)
        Me.lvwItems.TabIndex = 0
        '
        'cboReason
        '
        Me.cboReason.BackColor = System.Drawing.Color.Transparent
        Me.cboReason.Location = New System.Drawing.Point(143, 59)
        Me.cboReason.Name = "cboReason"
        Me.cboReason.Size = New System.Drawing.Size(298, 20)
        Me.cboReason.TabIndex = 1
        '
        'DeleteBox
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(462, 362)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.panBanner)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DeleteBox"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Delete Item(s)"
        CType(Me.khgDeleteOption.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.khgDeleteOption.Panel.ResumeLayout(False)
        CType(Me.khgDeleteOption, System.ComponentModel.ISupportInitialize).EndInit()
        Me.khgDeleteOption.ResumeLayout(False)
        CType(Me.khgItems.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.khgItems.Panel.ResumeLayout(False)
        CType(Me.khgItems, System.ComponentModel.ISupportInitialize).EndInit()
        Me.khgItems.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.panBanner.ResumeLayout(False)
        CType(Me.cboReason, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LabelX1 As DevComponents.DotNetBar.LabelX
    Friend WithEvents khgDeleteOption As ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup
    Friend WithEvents khgItems As ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents btnCancel As BrareNex.SharedControls.DialogButton
    Friend WithEvents btnOk As BrareNex.SharedControls.DialogButton
    Friend WithEvents StyleManager1 As DevComponents.DotNetBar.StyleManager
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents lblReason As DevComponents.DotNetBar.LabelX
    Friend WithEvents panOptions As DevComponents.DotNetBar.ItemPanel
    Friend WithEvents biDelete As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents biSetInactive As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents biUndelete As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents panBanner As BannerForEditorNew
    Friend WithEvents LabelX2 As DevComponents.DotNetBar.LabelX
    Friend WithEvents cboReason As PRCombobox
    Friend WithEvents lvwItems As BrareNex.SharedControls.ListViews.PRListView
End Class
