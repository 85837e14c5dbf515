Namespace FilterEngines
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FilterEngine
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FilterEngine))
        Me.grdData = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.barFilter = New DevComponents.DotNetBar.Bar()
        Me.biOptions = New DevComponents.DotNetBar.ButtonItem()
        Me.biSelectDefaultFilter = New DevComponents.DotNetBar.ButtonItem()
        Me.biRefreshEngine = New DevComponents.DotNetBar.ButtonItem()
        Me.biApply = New DevComponents.DotNetBar.ButtonItem()
        CType(Me.grdData, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.barFilter, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grdData
        '
        Me.grdData.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Nodes
        Me.grdData.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.grdData.AutoSearch = C1.Win.C1FlexGrid.AutoSearchEnum.FromCursor
        Me.grdData.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
        Me.grdData.ColumnInfo = "2,0,0,0,0,95,Columns:0{Width:45;Style:""TextAlign:LeftCenter;ImageAlign:LeftCent" & _
            "er;"";}" & Global.Microsoft.VisualBasic.ChrW(9) & "1{Width:100;Style:""TextAlign:LeftCenter;"";}" & Global.Microsoft.VisualBasic.ChrW(9)
        Me.grdData.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdData.ExtendLastCol = True
        Me.grdData.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None
        Me.grdData.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.grdData.Location = New System.Drawing.Point(0, 0)
        Me.grdData.Name = "grdData"
        Me.grdData.Rows.Count = 6
        Me.grdData.Rows.DefaultSize = 17
        Me.grdData.Rows.Fixed = 0
        Me.grdData.Rows.MaxSize = 15
        Me.grdData.ShowButtons = C1.Win.C1FlexGrid.ShowButtonsEnum.WhenEditing
        Me.grdData.Size = New System.Drawing.Size(255, 339)
        Me.grdData.StyleInfo = resources.GetString("grdData.StyleInfo")
        Me.grdData.TabIndex = 9
        Me.grdData.Tree.Column = 0
        Me.grdData.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2007Blue
        '
        'barFilter
        '
        Me.barFilter.AntiAlias = True
        Me.barFilter.BarType = DevComponents.DotNetBar.eBarType.StatusBar
        Me.barFilter.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.barFilter.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.barFilter.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.biOptions, Me.biApply})
        Me.barFilter.Location = New System.Drawing.Point(0, 339)
        Me.barFilter.Name = "barFilter"
        Me.barFilter.Size = New System.Drawing.Size(255, 26)
        Me.barFilter.Stretch = True
        Me.barFilter.Style = CType(8, DevComponents.DotNetBar.eDotNetBarStyle)
        Me.barFilter.TabIndex = 11
        Me.barFilter.TabStop = False
        Me.barFilter.Text = "Bar1"
        '
        'biOptions
        '
        Me.biOptions.AutoExpandOnClick = True
        Me.biOptions.Name = "biOptions"
        Me.biOptions.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.biSelectDefaultFilter, Me.biRefreshEngine})
        Me.biOptions.Text = "Options"
        '
        'biSelectDefaultFilter
        '
        Me.biSelectDefaultFilter.Name = "biSelectDefaultFilter"
        Me.biSelectDefaultFilter.Text = "Reset Selection to Default"
        '
        'biRefreshEngine
        '
        Me.biRefreshEngine.Name = "biRefreshEngine"
        Me.biRefreshEngine.Text = "Refresh Filter Engine"
        '
        'biApply
        '
        Me.biApply.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.biApply.ItemAlignment = DevComponents.DotNetBar.eItemAlignment.Far
        Me.biApply.Name = "biApply"
        Me.biApply.Text = "&Apply  "
        '
        'FilterEngine
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.grdData)
        Me.Controls.Add(Me.barFilter)
        Me.Name = "FilterEngine"
        Me.Size = New System.Drawing.Size(255, 365)
        CType(Me.grdData, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.barFilter, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grdData As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents barFilter As DevComponents.DotNetBar.Bar
    Friend WithEvents biApply As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents biOptions As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents biSelectDefaultFilter As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents biRefreshEngine As DevComponents.DotNetBar.ButtonItem

End Class
End Namespace
