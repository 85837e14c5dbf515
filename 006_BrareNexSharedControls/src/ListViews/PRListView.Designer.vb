Namespace ListViews
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PRListView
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PRListView))
        Me.mnuColumnSize = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.AutoSizeAllColumnsToolstripItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.AutoSizeToolstripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ResetSizeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.txtColSize = New System.Windows.Forms.ToolStripTextBox()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.AutosizeRowsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ResetRowheightToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.txtRowHeight = New System.Windows.Forms.ToolStripTextBox()
        Me.grdData = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.mnuColumnSize.SuspendLayout()
        CType(Me.grdData, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'mnuColumnSize
        '
        Me.mnuColumnSize.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AutoSizeAllColumnsToolstripItem, Me.ToolStripSeparator2, Me.AutoSizeToolstripMenuItem, Me.ResetSizeToolStripMenuItem, Me.ToolStripSeparator1, Me.AutosizeRowsToolStripMenuItem, Me.ResetRowheightToolStripMenuItem})
        Me.mnuColumnSize.Name = "mnuColumnSize"
        Me.mnuColumnSize.Size = New System.Drawing.Size(188, 126)
        '
        'AutoSizeAllColumnsToolstripItem
        '
        Me.AutoSizeAllColumnsToolstripItem.Name = "AutoSizeAllColumnsToolstripItem"
        Me.AutoSizeAllColumnsToolstripItem.Size = New System.Drawing.Size(187, 22)
        Me.AutoSizeAllColumnsToolstripItem.Text = "Autosize All Columns"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(184, 6)
        '
        'AutoSizeToolstripMenuItem
        '
        Me.AutoSizeToolstripMenuItem.Name = "AutoSizeToolstripMenuItem"
        Me.AutoSizeToolstripMenuItem.Size = New System.Drawing.Size(187, 22)
        Me.AutoSizeToolstripMenuItem.Text = "Autosize Column"
        '
        'ResetSizeToolStripMenuItem
        '
        Me.ResetSizeToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.txtColSize})
        Me.ResetSizeToolStripMenuItem.Name = "ResetSizeToolStripMenuItem"
        Me.ResetSizeToolStripMenuItem.Size = New System.Drawing.Size(187, 22)
        Me.ResetSizeToolStripMenuItem.Text = "Reset Column Size"
        '
        'txtColSize
        '
        Me.txtColSize.AutoSize = False
        Me.txtColSize.MaxLength = 4
        Me.txtColSize.Name = "txtColSize"
        Me.txtColSize.Size = New System.Drawing.Size(50, 21)
        Me.txtColSize.Text = "150"
        Me.txtColSize.TextBoxTextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(184, 6)
        '
        'AutosizeRowsToolStripMenuItem
        '
        Me.AutosizeRowsToolStripMenuItem.Name = "AutosizeRowsToolStripMenuItem"
        Me.AutosizeRowsToolStripMenuItem.Size = New System.Drawing.Size(187, 22)
        Me.AutosizeRowsToolStripMenuItem.Text = "Autosize Rows"
        '
        'ResetRowheightToolStripMenuItem
        '
        Me.ResetRowheightToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.txtRowHeight})
        Me.ResetRowheightToolStripMenuItem.Name = "ResetRowheightToolStripMenuItem"
        Me.ResetRowheightToolStripMenuItem.Size = New System.Drawing.Size(187, 22)
        Me.ResetRowheightToolStripMenuItem.Text = "Reset Row Sizes"
        '
        'txtRowHeight
        '
        Me.txtRowHeight.AutoSize = False
        Me.txtRowHeight.MaxLength = 2
        Me.txtRowHeight.Name = "txtRowHeight"
        Me.txtRowHeight.Size = New System.Drawing.Size(50, 21)
        Me.txtRowHeight.Text = "20"
        Me.txtRowHeight.TextBoxTextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'grdData
        '
        Me.grdData.AutoClipboard = True
        Me.grdData.ClipboardCopyMode = C1.Win.C1FlexGrid.ClipboardCopyModeEnum.DataOnly
        Me.grdData.ColumnInfo = "5,0,0,0,0,85,Columns:"
        Me.grdData.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdData.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.grdData.Location = New System.Drawing.Point(0, 0)
        Me.grdData.Name = "grdData"
        Me.grdData.Rows.Count = 5
        Me.grdData.Rows.DefaultSize = 19
        Me.grdData.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.RowRange
        Me.grdData.ShowThemedHeaders = C1.Win.C1FlexGrid.ShowThemedHeadersEnum.HeadersAndIndicators
        Me.grdData.Size = New System.Drawing.Size(572, 319)
        Me.grdData.StyleInfo = resources.GetString("grdData.StyleInfo")
        Me.grdData.TabIndex = 0
        Me.grdData.UseCompatibleTextRendering = True
        Me.grdData.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue
        '
        'PRListView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.grdData)
        Me.Name = "PRListView"
        Me.Size = New System.Drawing.Size(572, 319)
        Me.mnuColumnSize.ResumeLayout(False)
        CType(Me.grdData, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents mnuColumnSize As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents AutoSizeToolstripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ResetSizeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents AutosizeRowsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ResetRowheightToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents txtRowHeight As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents txtColSize As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents AutoSizeAllColumnsToolstripItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents grdData As C1.Win.C1FlexGrid.C1FlexGrid

End Class
End Namespace
