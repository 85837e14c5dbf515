<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class HtmlTextbox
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
        Me.components = New System.ComponentModel.Container
        Me.toolStripContainer1 = New System.Windows.Forms.ToolStripContainer
        Me.panel1 = New System.Windows.Forms.Panel
        Me.txtEditor = New C1.Win.C1Editor.C1Editor
        Me.tsMain = New C1.Win.C1Editor.ToolStrips.C1EditorToolStripMain
        Me.tsStyle = New C1.Win.C1Editor.ToolStrips.C1EditorToolStripStyle
        Me.tsInsertObjects = New C1.Win.C1Editor.ToolStrips.C1EditorToolStripObjects
        Me.tsTable = New C1.Win.C1Editor.ToolStrips.C1EditorToolStripTable
        Me.C1SpellChecker1 = New C1.Win.C1SpellChecker.C1SpellChecker(Me.components)
        Me.toolStripContainer1.ContentPanel.SuspendLayout()
        Me.toolStripContainer1.TopToolStripPanel.SuspendLayout()
        Me.toolStripContainer1.SuspendLayout()
        Me.panel1.SuspendLayout()
        CType(Me.txtEditor, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.C1SpellChecker1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'toolStripContainer1
        '
        Me.toolStripContainer1.BottomToolStripPanelVisible = False
        '
        'toolStripContainer1.ContentPanel
        '
        Me.toolStripContainer1.ContentPanel.Controls.Add(Me.panel1)
        Me.toolStripContainer1.ContentPanel.Size = New System.Drawing.Size(695, 239)
        Me.toolStripContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.toolStripContainer1.Location = New System.Drawing.Point(0, 0)
        Me.toolStripContainer1.Name = "toolStripContainer1"
        Me.toolStripContainer1.RightToolStripPanelVisible = False
        Me.toolStripContainer1.Size = New System.Drawing.Size(695, 314)
        Me.toolStripContainer1.TabIndex = 2
        Me.toolStripContainer1.Text = "toolStripContainer1"
        '
        'toolStripContainer1.TopToolStripPanel
        '
        Me.toolStripContainer1.TopToolStripPanel.Controls.Add(Me.tsMain)
        Me.toolStripContainer1.TopToolStripPanel.Controls.Add(Me.tsStyle)
        Me.toolStripContainer1.TopToolStripPanel.Controls.Add(Me.tsInsertObjects)
        Me.toolStripContainer1.TopToolStripPanel.Controls.Add(Me.tsTable)
        '
        'panel1
        '
        Me.panel1.Controls.Add(Me.txtEditor)
        Me.panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panel1.Location = New System.Drawing.Point(0, 0)
        Me.panel1.Name = "panel1"
        Me.panel1.Size = New System.Drawing.Size(695, 239)
        Me.panel1.TabIndex = 0
        '
        'txtEditor
        '
        Me.txtEditor.AllowDrop = False
        Me.txtEditor.BackColor = System.Drawing.SystemColors.Window
        Me.txtEditor.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtEditor.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtEditor.Location = New System.Drawing.Point(0, 0)
        Me.txtEditor.MinimumSize = New System.Drawing.Size(0, 0)
        Me.txtEditor.Name = "txtEditor"
        Me.txtEditor.Size = New System.Drawing.Size(695, 239)
        Me.txtEditor.TabIndex = 3
        '
        'tsMain
        '
        Me.tsMain.Dock = System.Windows.Forms.DockStyle.None
        Me.tsMain.Editor = Me.txtEditor
        Me.tsMain.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.tsMain.Location = New System.Drawing.Point(3, 0)
        Me.tsMain.Name = "tsMain"
        Me.tsMain.Size = New System.Drawing.Size(381, 25)
        Me.tsMain.TabIndex = 5
        Me.tsMain.Text = "xmlEditorToolStripMain1"
        '
        'tsStyle
        '
        Me.tsStyle.Dock = System.Windows.Forms.DockStyle.None
        Me.tsStyle.Editor = Me.txtEditor
        Me.tsStyle.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.tsStyle.Location = New System.Drawing.Point(3, 25)
        Me.tsStyle.Name = "tsStyle"
        Me.tsStyle.Size = New System.Drawing.Size(687, 25)
        Me.tsStyle.TabIndex = 7
        Me.tsStyle.Text = "xmlEditorToolStripStyle1"
        '
        'tsInsertObjects
        '
        Me.tsInsertObjects.Dock = System.Windows.Forms.DockStyle.None
        Me.tsInsertObjects.Editor = Me.txtEditor
        Me.tsInsertObjects.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.tsInsertObjects.Location = New System.Drawing.Point(3, 50)
        Me.tsInsertObjects.Name = "tsInsertObjects"
        Me.tsInsertObjects.Size = New System.Drawing.Size(127, 25)
        Me.tsInsertObjects.TabIndex = 8
        Me.tsInsertObjects.Text = "xmlEditorToolStripObjects1"
        '
        'tsTable
        '
        Me.tsTable.Dock = System.Windows.Forms.DockStyle.None
        Me.tsTable.Editor = Me.txtEditor
        Me.tsTable.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.tsTable.Location = New System.Drawing.Point(130, 50)
        Me.tsTable.Name = "tsTable"
        Me.tsTable.Size = New System.Drawing.Size(288, 25)
        Me.tsTable.TabIndex = 6
        Me.tsTable.Text = "xmlEditorToolStripTable1"
        '
        'HtmlTextbox
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Controls.Add(Me.toolStripContainer1)
        Me.Name = "HtmlTextbox"
        Me.Size = New System.Drawing.Size(695, 314)
        Me.toolStripContainer1.ContentPanel.ResumeLayout(False)
        Me.toolStripContainer1.TopToolStripPanel.ResumeLayout(False)
        Me.toolStripContainer1.TopToolStripPanel.PerformLayout()
        Me.toolStripContainer1.ResumeLayout(False)
        Me.toolStripContainer1.PerformLayout()
        Me.panel1.ResumeLayout(False)
        CType(Me.txtEditor, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.C1SpellChecker1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Private toolStripContainer1 As System.Windows.Forms.ToolStripContainer
    Private tsInsertObjects As C1.Win.C1Editor.ToolStrips.C1EditorToolStripObjects
    Private tsStyle As C1.Win.C1Editor.ToolStrips.C1EditorToolStripStyle
    Private tsTable As C1.Win.C1Editor.ToolStrips.C1EditorToolStripTable
    Private tsMain As C1.Win.C1Editor.ToolStrips.C1EditorToolStripMain
    Private panel1 As System.Windows.Forms.Panel
    Private txtEditor As C1.Win.C1Editor.C1Editor
    Friend WithEvents C1SpellChecker1 As C1.Win.C1SpellChecker.C1SpellChecker

End Class
