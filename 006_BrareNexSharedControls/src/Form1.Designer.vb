<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.DialogButton1 = New BrareNex.SharedControls.DialogButton()
        Me.BannerForEditor1 = New BrareNex.SharedControls.BannerForEditor()
        Me.C1Editor1 = New C1.Win.C1Editor.C1Editor()
        Me.C1EditorToolStripMain1 = New C1.Win.C1Editor.ToolStrips.C1EditorToolStripMain()
        Me.C1EditorToolStripObjects1 = New C1.Win.C1Editor.ToolStrips.C1EditorToolStripObjects()
        Me.C1EditorToolStripStyle1 = New C1.Win.C1Editor.ToolStrips.C1EditorToolStripStyle()
        Me.C1EditorToolStripTable1 = New C1.Win.C1Editor.ToolStrips.C1EditorToolStripTable()
        CType(Me.C1Editor1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DialogButton1
        '
        Me.DialogButton1.ButtonType = BrareNex.SharedControls.DialogButton.ButtonTypeEnum.Arrow_Next
        Me.DialogButton1.Location = New System.Drawing.Point(598, 193)
        Me.DialogButton1.Name = "DialogButton1"
        Me.DialogButton1.Size = New System.Drawing.Size(90, 28)
        Me.DialogButton1.TabIndex = 1
        Me.DialogButton1.Text = "&Next     "
        '
        'BannerForEditor1
        '
        Me.BannerForEditor1.AllowCollapse = False
        Me.BannerForEditor1.BackColor = System.Drawing.Color.White
        Me.BannerForEditor1.Caption_Edit = "Edit"
        Me.BannerForEditor1.Caption_New = "New"
        Me.BannerForEditor1.CaptionFont = New System.Drawing.Font("Tahoma", 8.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle))
        Me.BannerForEditor1.CaptionForeColor = System.Drawing.Color.Navy
        Me.BannerForEditor1.CaptionLeft = 12
        Me.BannerForEditor1.Image_Edit = CType(resources.GetObject("BannerForEditor1.Image_Edit"), System.Drawing.Image)
        Me.BannerForEditor1.Image_New = CType(resources.GetObject("BannerForEditor1.Image_New"), System.Drawing.Image)
        Me.BannerForEditor1.IsNew = False
        Me.BannerForEditor1.ItemName = "Item"
        Me.BannerForEditor1.Location = New System.Drawing.Point(21, 176)
        Me.BannerForEditor1.Name = "BannerForEditor1"
        Me.BannerForEditor1.Size = New System.Drawing.Size(511, 80)
        Me.BannerForEditor1.SpaceSize = 8
        Me.BannerForEditor1.TabIndex = 0
        Me.BannerForEditor1.Text = "BannerForEditor1"
        Me.BannerForEditor1.ValueFont = New System.Drawing.Font("Tahoma", 8.25!)
        Me.BannerForEditor1.ValueForeColor = System.Drawing.Color.Black
        Me.BannerForEditor1.ValueLeft = 0
        Me.BannerForEditor1.Watermark = CType(resources.GetObject("BannerForEditor1.Watermark"), System.Drawing.Image)
        '
        'C1Editor1
        '
        Me.C1Editor1.Location = New System.Drawing.Point(142, 303)
        Me.C1Editor1.Name = "C1Editor1"
        Me.C1Editor1.Size = New System.Drawing.Size(440, 200)
        Me.C1Editor1.TabIndex = 2
        '
        'C1EditorToolStripMain1
        '
        Me.C1EditorToolStripMain1.Editor = Nothing
        Me.C1EditorToolStripMain1.Location = New System.Drawing.Point(0, 0)
        Me.C1EditorToolStripMain1.Name = "C1EditorToolStripMain1"
        Me.C1EditorToolStripMain1.Size = New System.Drawing.Size(767, 25)
        Me.C1EditorToolStripMain1.TabIndex = 3
        Me.C1EditorToolStripMain1.Text = "C1EditorToolStripMain1"
        '
        'C1EditorToolStripObjects1
        '
        Me.C1EditorToolStripObjects1.Editor = Nothing
        Me.C1EditorToolStripObjects1.Location = New System.Drawing.Point(0, 25)
        Me.C1EditorToolStripObjects1.Name = "C1EditorToolStripObjects1"
        Me.C1EditorToolStripObjects1.Size = New System.Drawing.Size(767, 25)
        Me.C1EditorToolStripObjects1.TabIndex = 4
        Me.C1EditorToolStripObjects1.Text = "C1EditorToolStripObjects1"
        '
        'C1EditorToolStripStyle1
        '
        Me.C1EditorToolStripStyle1.Editor = Nothing
        Me.C1EditorToolStripStyle1.Location = New System.Drawing.Point(0, 50)
        Me.C1EditorToolStripStyle1.Name = "C1EditorToolStripStyle1"
        Me.C1EditorToolStripStyle1.Size = New System.Drawing.Size(767, 25)
        Me.C1EditorToolStripStyle1.TabIndex = 5
        Me.C1EditorToolStripStyle1.Text = "C1EditorToolStripStyle1"
        '
        'C1EditorToolStripTable1
        '
        Me.C1EditorToolStripTable1.Editor = Nothing
        Me.C1EditorToolStripTable1.Location = New System.Drawing.Point(0, 75)
        Me.C1EditorToolStripTable1.Name = "C1EditorToolStripTable1"
        Me.C1EditorToolStripTable1.Size = New System.Drawing.Size(767, 25)
        Me.C1EditorToolStripTable1.TabIndex = 6
        Me.C1EditorToolStripTable1.Text = "C1EditorToolStripTable1"
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(767, 491)
        Me.Controls.Add(Me.C1EditorToolStripTable1)
        Me.Controls.Add(Me.C1EditorToolStripStyle1)
        Me.Controls.Add(Me.C1EditorToolStripObjects1)
        Me.Controls.Add(Me.C1EditorToolStripMain1)
        Me.Controls.Add(Me.C1Editor1)
        Me.Controls.Add(Me.DialogButton1)
        Me.Controls.Add(Me.BannerForEditor1)
        Me.Name = "Form1"
        Me.Text = "Form1"
        CType(Me.C1Editor1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents BannerForEditor1 As BrareNex.SharedControls.BannerForEditor
    Friend WithEvents DialogButton1 As BrareNex.SharedControls.DialogButton
    Friend WithEvents C1Editor1 As C1.Win.C1Editor.C1Editor
    Friend WithEvents C1EditorToolStripMain1 As C1.Win.C1Editor.ToolStrips.C1EditorToolStripMain
    Friend WithEvents C1EditorToolStripObjects1 As C1.Win.C1Editor.ToolStrips.C1EditorToolStripObjects
    Friend WithEvents C1EditorToolStripStyle1 As C1.Win.C1Editor.ToolStrips.C1EditorToolStripStyle
    Friend WithEvents C1EditorToolStripTable1 As C1.Win.C1Editor.ToolStrips.C1EditorToolStripTable
End Class
