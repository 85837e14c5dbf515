Namespace Reporting
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ExcelReportControl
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
        Me.tabMain = New Syncfusion.Windows.Forms.Tools.TabControlAdv()
        Me.cmsGrouping = New Syncfusion.Windows.Forms.Tools.ContextMenuStripEx()
        Me.tsmGroupOnThis = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsmClearGroupings = New System.Windows.Forms.ToolStripMenuItem()
        CType(Me.tabMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cmsGrouping.SuspendLayout()
        Me.SuspendLayout()
        '
        'tabMain
        '
        Me.tabMain.Alignment = System.Windows.Forms.TabAlignment.Bottom
        Me.tabMain.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.tabMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabMain.HotTrack = True
        Me.tabMain.LabelEdit = True
        Me.tabMain.Location = New System.Drawing.Point(0, 0)
        Me.tabMain.Name = "tabMain"
        Me.tabMain.ShowTabCloseButton = True
        Me.tabMain.Size = New System.Drawing.Size(455, 353)
        Me.tabMain.TabIndex = 8
        Me.tabMain.TabStyle = GetType(Syncfusion.Windows.Forms.Tools.TabRendererMetro)
        Me.tabMain.ThemesEnabled = True
        '
        'cmsGrouping
        '
        Me.cmsGrouping.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmGroupOnThis, Me.ToolStripSeparator1, Me.tsmClearGroupings})
        Me.cmsGrouping.MetroColor = System.Drawing.Color.FromArgb(CType(CType(17, Byte), Integer), CType(CType(158, Byte), Integer), CType(CType(218, Byte), Integer))
        Me.cmsGrouping.Name = "cmsGrouping"
        Me.cmsGrouping.Size = New System.Drawing.Size(191, 54)
        Me.cmsGrouping.Style = Syncfusion.Windows.Forms.Tools.ContextMenuStripEx.ContextMenuStyle.SAPExplorer
        '
        'tsmGroupOnThis
        '
        Me.tsmGroupOnThis.Name = "tsmGroupOnThis"
        Me.tsmGroupOnThis.Size = New System.Drawing.Size(190, 22)
        Me.tsmGroupOnThis.Text = "Group on this column"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(187, 6)
        '
        'tsmClearGroupings
        '
        Me.tsmClearGroupings.Name = "tsmClearGroupings"
        Me.tsmClearGroupings.Size = New System.Drawing.Size(190, 22)
        Me.tsmClearGroupings.Text = "Clear Groupings"
        '
        'ExcelReportControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.tabMain)
        Me.Name = "ExcelReportControl"
        Me.Size = New System.Drawing.Size(455, 353)
        CType(Me.tabMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cmsGrouping.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tabMain As Syncfusion.Windows.Forms.Tools.TabControlAdv
    Friend WithEvents cmsGrouping As Syncfusion.Windows.Forms.Tools.ContextMenuStripEx
    Friend WithEvents tsmGroupOnThis As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsmClearGroupings As System.Windows.Forms.ToolStripMenuItem
End Class
End Namespace
