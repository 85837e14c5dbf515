Namespace FilterEngines
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PRFilterEngine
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
        Dim TreeNodeAdvStyleInfo1 As Syncfusion.Windows.Forms.Tools.TreeNodeAdvStyleInfo = New Syncfusion.Windows.Forms.Tools.TreeNodeAdvStyleInfo
        Me.tvwData = New Syncfusion.Windows.Forms.Tools.TreeViewAdv
        Me.tbrFilter = New Syncfusion.Windows.Forms.Tools.ToolStripEx
        Me.tsbApply = New System.Windows.Forms.ToolStripSplitButton
        Me.tsmRefreshFilter = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmSelectDefaultFilter = New System.Windows.Forms.ToolStripMenuItem
        CType(Me.tvwData, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tbrFilter.SuspendLayout()
        Me.SuspendLayout()
        '
        'tvwData
        '
        Me.tvwData.AllowMouseBasedSelection = True
        TreeNodeAdvStyleInfo1.CheckState = System.Windows.Forms.CheckState.Unchecked
        TreeNodeAdvStyleInfo1.EnsureDefaultOptionedChild = True
        TreeNodeAdvStyleInfo1.InteractiveCheckBox = False
        TreeNodeAdvStyleInfo1.ShowCheckBox = True
        TreeNodeAdvStyleInfo1.ThemesEnabled = True
        Me.tvwData.BaseStylePairs.AddRange(New Syncfusion.Windows.Forms.Tools.StyleNamePair() {New Syncfusion.Windows.Forms.Tools.StyleNamePair("Standard", TreeNodeAdvStyleInfo1)})
        Me.tvwData.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvwData.HelpTextControl.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tvwData.HelpTextControl.Location = New System.Drawing.Point(0, 0)
        Me.tvwData.HelpTextControl.Name = "helpText"
        Me.tvwData.HelpTextControl.Size = New System.Drawing.Size(55, 16)
        Me.tvwData.HelpTextControl.TabIndex = 0
        Me.tvwData.HelpTextControl.Text = "help text"
        Me.tvwData.Location = New System.Drawing.Point(0, 0)
        Me.tvwData.Name = "tvwData"
        Me.tvwData.Office2007ScrollBars = True
        Me.tvwData.Office2007ScrollBarsColorScheme = CType(1, Syncfusion.Windows.Forms.Office2007ColorScheme)
        Me.tvwData.SelectedNodeBackground = New Syncfusion.Drawing.BrushInfo(System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(49, Byte), Integer), CType(CType(106, Byte), Integer), CType(CType(197, Byte), Integer)))
        Me.tvwData.SelectedNodeForeColor = System.Drawing.SystemColors.WindowText
        Me.tvwData.SelectionMode = CType(1, Syncfusion.Windows.Forms.Tools.TreeSelectionMode)
        Me.tvwData.ShowCheckBoxes = True
        Me.tvwData.Size = New System.Drawing.Size(172, 125)
        Me.tvwData.TabIndex = 0
        Me.tvwData.Text = "Filter Engine"
        Me.tvwData.ThemesEnabled = True
        Me.tvwData.ToolTipControl.BackColor = System.Drawing.SystemColors.Info
        Me.tvwData.ToolTipControl.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tvwData.ToolTipControl.Location = New System.Drawing.Point(0, 0)
        Me.tvwData.ToolTipControl.Name = "toolTip"
        Me.tvwData.ToolTipControl.Size = New System.Drawing.Size(46, 16)
        Me.tvwData.ToolTipControl.TabIndex = 1
        Me.tvwData.ToolTipControl.Text = "toolTip"
        '
        'tbrFilter
        '
        Me.tbrFilter.CanOverflow = False
        Me.tbrFilter.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.tbrFilter.ForeColor = System.Drawing.Color.MidnightBlue
        Me.tbrFilter.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tbrFilter.Image = Nothing
        Me.tbrFilter.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbApply})
        Me.tbrFilter.Location = New System.Drawing.Point(0, 125)
        Me.tbrFilter.Name = "tbrFilter"
        Me.tbrFilter.OfficeColorScheme = CType(2, Syncfusion.Windows.Forms.Tools.ToolStripEx.ColorScheme)
        Me.tbrFilter.ShowCaption = False
        Me.tbrFilter.Size = New System.Drawing.Size(172, 25)
        Me.tbrFilter.TabIndex = 3
        '
        'tsbApply
        '
        Me.tsbApply.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.tsbApply.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmRefreshFilter, Me.tsmSelectDefaultFilter})
        Me.tsbApply.Name = "tsbApply"
        Me.tsbApply.Size = New System.Drawing.Size(54, 22)
        Me.tsbApply.Text = "Apply"
        '
        'tsmRefreshFilter
        '
        Me.tsmRefreshFilter.Name = "tsmRefreshFilter"
        Me.tsmRefreshFilter.Size = New System.Drawing.Size(208, 22)
        Me.tsmRefreshFilter.Text = "&Refresh Filter Engine"
        '
        'tsmSelectDefaultFilter
        '
        Me.tsmSelectDefaultFilter.Name = "tsmSelectDefaultFilter"
        Me.tsmSelectDefaultFilter.Size = New System.Drawing.Size(208, 22)
        Me.tsmSelectDefaultFilter.Text = "Reset Selection to Default"
        '
        'PRFilterEngine
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.tvwData)
        Me.Controls.Add(Me.tbrFilter)
        Me.MinimumSize = New System.Drawing.Size(150, 150)
        Me.Name = "PRFilterEngine"
        Me.Size = New System.Drawing.Size(172, 150)
        CType(Me.tvwData, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tbrFilter.ResumeLayout(False)
        Me.tbrFilter.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tvwData As Syncfusion.Windows.Forms.Tools.TreeViewAdv
    Friend WithEvents tbrFilter As Syncfusion.Windows.Forms.Tools.ToolStripEx
    Friend WithEvents tsbApply As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents tsmRefreshFilter As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmSelectDefaultFilter As System.Windows.Forms.ToolStripMenuItem
End Class
End Namespace
