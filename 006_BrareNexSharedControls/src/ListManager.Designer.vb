Partial Class ListManager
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
        Me.biNew = New DevComponents.DotNetBar.ButtonItem()
        Me.biAdd = New DevComponents.DotNetBar.ButtonItem()
        Me.biEdit = New DevComponents.DotNetBar.ButtonItem()
        Me.biDelete = New DevComponents.DotNetBar.ButtonItem()
        Me.biRemove = New DevComponents.DotNetBar.ButtonItem()
        Me.biMoveUp = New DevComponents.DotNetBar.ButtonItem()
        Me.biMoveDown = New DevComponents.DotNetBar.ButtonItem()
        Me.biPrint = New DevComponents.DotNetBar.ButtonItem()
        Me.biExport = New DevComponents.DotNetBar.ButtonItem()
        Me.biRefresh = New DevComponents.DotNetBar.ButtonItem()
        Me.rbrMain = New DevComponents.DotNetBar.RibbonBar()
        Me.lvwData = New BrareNex.SharedControls.ListViews.PRListView()
        Me.barStatus = New DevComponents.DotNetBar.Bar()
        Me.lblCount = New DevComponents.DotNetBar.LabelItem()
        CType(Me.barStatus, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'biNew
        '
        Me.biNew.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.biNew.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.biNew.Name = "biNew"
        Me.biNew.Text = "New"
        '
        'biAdd
        '
        Me.biAdd.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.biAdd.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.biAdd.Name = "biAdd"
        Me.biAdd.Text = "Add"
        '
        'biEdit
        '
        Me.biEdit.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.biEdit.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.biEdit.Name = "biEdit"
        Me.biEdit.Text = "Edit"
        '
        'biDelete
        '
        Me.biDelete.BeginGroup = True
        Me.biDelete.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.biDelete.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.biDelete.Name = "biDelete"
        Me.biDelete.Text = "Delete"
        '
        'biRemove
        '
        Me.biRemove.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.biRemove.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.biRemove.Name = "biRemove"
        Me.biRemove.Text = "Remove"
        '
        'biMoveUp
        '
        Me.biMoveUp.BeginGroup = True
        Me.biMoveUp.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.biMoveUp.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.biMoveUp.Name = "biMoveUp"
        Me.biMoveUp.Text = "Move Up"
        '
        'biMoveDown
        '
        Me.biMoveDown.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.biMoveDown.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.biMoveDown.Name = "biMoveDown"
        Me.biMoveDown.Text = "Down"
        '
        'biPrint
        '
        Me.biPrint.BeginGroup = True
        Me.biPrint.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.biPrint.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.biPrint.Name = "biPrint"
        Me.biPrint.Text = "Print"
        '
        'biExport
        '
        Me.biExport.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.biExport.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.biExport.Name = "biExport"
        Me.biExport.Text = "Export"
        '
        'biRefresh
        '
        Me.biRefresh.BeginGroup = True
        Me.biRefresh.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.biRefresh.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.biRefresh.Name = "biRefresh"
        Me.biRefresh.Text = "Refresh"
        '
        'rbrMain
        '
        Me.rbrMain.AutoOverflowEnabled = True
        Me.rbrMain.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.rbrMain.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.rbrMain.ContainerControlProcessDialogKey = True
        Me.rbrMain.Dock = System.Windows.Forms.DockStyle.Top
        Me.rbrMain.DragDropSupport = True
        Me.rbrMain.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.biNew, Me.biAdd, Me.biEdit, Me.biDelete, Me.biRemove, Me.biMoveUp, Me.biMoveDown, Me.biPrint, Me.biExport, Me.biRefresh})
        Me.rbrMain.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.rbrMain.Location = New System.Drawing.Point(0, 0)
        Me.rbrMain.Name = "rbrMain"
        Me.rbrMain.Size = New System.Drawing.Size(604, 43)
        Me.rbrMain.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.rbrMain.TabIndex = 6
        Me.rbrMain.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.rbrMain.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.rbrMain.TitleVisible = False
        '
        'lvwData
        '
        Me.lvwData.BackColorFrozen = System.Drawing.Color.Gainsboro
        Me.lvwData.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lvwData.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvwData.IsBusy = False
        Me.lvwData.Location = New System.Drawing.Point(0, 43)
        Me.lvwData.MultiSelect = True
        Me.lvwData.Name = "lvwData"
        Me.lvwData.PrimaryKeyColumn.Align = System.Drawing.ContentAlignment.TopLeft
        Me.lvwData.PrimaryKeyColumn.CanImport = False
        Me.lvwData.PrimaryKeyColumn.DataType = System.Data.SqlDbType.Int
        Me.lvwData.PrimaryKeyColumn.DefaultValue = Nothing
        Me.lvwData.PrimaryKeyColumn.ID = -1
        Me.lvwData.PrimaryKeyColumn.Key = ""
        Me.lvwData.PrimaryKeyColumn.LookupTableNo = -1
        Me.lvwData.PrimaryKeyColumn.Tag = Nothing
        Me.lvwData.PrimaryKeyColumn.Value = ""
        Me.lvwData.PrimaryKeyColumn.Visible = False
        Me.lvwData.Size = New System.Drawing.Size(604, 367)
        Me.lvwData.TabIndex = 4
        '
        'barStatus
        '
        Me.barStatus.AntiAlias = True
        Me.barStatus.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.barStatus.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.barStatus.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.lblCount})
        Me.barStatus.Location = New System.Drawing.Point(0, 410)
        Me.barStatus.Name = "barStatus"
        Me.barStatus.Size = New System.Drawing.Size(604, 21)
        Me.barStatus.Stretch = True
        Me.barStatus.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.barStatus.TabIndex = 7
        Me.barStatus.TabStop = False
        Me.barStatus.Text = "Bar1"
        '
        'lblCount
        '
        Me.lblCount.ItemAlignment = DevComponents.DotNetBar.eItemAlignment.Far
        Me.lblCount.Name = "lblCount"
        Me.lblCount.PaddingBottom = 1
        Me.lblCount.PaddingTop = 1
        Me.lblCount.Text = "0 Items Listed"
        '
        'ListManager
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lvwData)
        Me.Controls.Add(Me.barStatus)
        Me.Controls.Add(Me.rbrMain)
        Me.Name = "ListManager"
        Me.Size = New System.Drawing.Size(604, 431)
        CType(Me.barStatus, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lvwData As ListViews.PRListView
    Friend WithEvents biNew As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents biAdd As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents biEdit As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents biDelete As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents biRemove As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents biMoveUp As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents biMoveDown As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents biPrint As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents biExport As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents biRefresh As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents rbrMain As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents barStatus As DevComponents.DotNetBar.Bar
    Friend WithEvents lblCount As DevComponents.DotNetBar.LabelItem

End Class
