<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ErrorViewer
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
        Me.khgInfo = New ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup()
        Me.ButtonSpecHeaderGroup1 = New ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtTitle = New BrareNex.SharedControls.PRTextbox()
        Me.txtStackTrace = New BrareNex.SharedControls.PRTextbox()
        Me.txtErrorMessage = New BrareNex.SharedControls.PRTextbox()
        Me.txtApplication = New BrareNex.SharedControls.PRTextbox()
        Me.khgScreenPrint = New ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup()
        Me.picScreenPrint = New System.Windows.Forms.PictureBox()
        Me.txtInnerError = New BrareNex.SharedControls.PRTextbox()
        Me.txtInnerStack = New BrareNex.SharedControls.PRTextbox()
        Me.lblInnerError = New System.Windows.Forms.Label()
        Me.lblInnerStack = New System.Windows.Forms.Label()
        CType(Me.khgInfo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.khgInfo.Panel.SuspendLayout()
        Me.khgInfo.SuspendLayout()
        CType(Me.txtTitle, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtStackTrace, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtErrorMessage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtApplication, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.khgScreenPrint, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.khgScreenPrint.Panel.SuspendLayout()
        Me.khgScreenPrint.SuspendLayout()
        CType(Me.picScreenPrint, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtInnerError, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtInnerStack, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'khgInfo
        '
        Me.khgInfo.AutoSize = True
        Me.khgInfo.ButtonSpecs.AddRange(New ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup() {Me.ButtonSpecHeaderGroup1})
        Me.khgInfo.Dock = System.Windows.Forms.DockStyle.Top
        Me.khgInfo.HeaderVisibleSecondary = False
        Me.khgInfo.Location = New System.Drawing.Point(0, 0)
        Me.khgInfo.Name = "khgInfo"
        '
        'khgInfo.Panel
        '
        Me.khgInfo.Panel.Controls.Add(Me.Label2)
        Me.khgInfo.Panel.Controls.Add(Me.lblInnerStack)
        Me.khgInfo.Panel.Controls.Add(Me.Label4)
        Me.khgInfo.Panel.Controls.Add(Me.lblInnerError)
        Me.khgInfo.Panel.Controls.Add(Me.Label3)
        Me.khgInfo.Panel.Controls.Add(Me.Label1)
        Me.khgInfo.Panel.Controls.Add(Me.txtTitle)
        Me.khgInfo.Panel.Controls.Add(Me.txtInnerStack)
        Me.khgInfo.Panel.Controls.Add(Me.txtStackTrace)
        Me.khgInfo.Panel.Controls.Add(Me.txtInnerError)
        Me.khgInfo.Panel.Controls.Add(Me.txtErrorMessage)
        Me.khgInfo.Panel.Controls.Add(Me.txtApplication)
        Me.khgInfo.Size = New System.Drawing.Size(568, 273)
        Me.khgInfo.StateCommon.HeaderPrimary.Content.ShortText.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.khgInfo.TabIndex = 0
        Me.khgInfo.ValuesPrimary.Heading = "Error Information"
        '
        'ButtonSpecHeaderGroup1
        '
        Me.ButtonSpecHeaderGroup1.Style = ComponentFactory.Krypton.Toolkit.PaletteButtonStyle.BreadCrumb
        Me.ButtonSpecHeaderGroup1.Type = ComponentFactory.Krypton.Toolkit.PaletteButtonSpecStyle.ArrowUp
        Me.ButtonSpecHeaderGroup1.UniqueName = "8A7FC491A20845A606AEDFE7C35F1D99"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(305, 3)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(88, 20)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Title"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Location = New System.Drawing.Point(11, 55)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(88, 20)
        Me.Label4.TabIndex = 1
        Me.Label4.Text = "Stack Trace"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(11, 29)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(88, 20)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "Error Message"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(11, 3)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(88, 20)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Application"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtTitle
        '
        Me.txtTitle.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtTitle.Location = New System.Drawing.Point(399, 3)
        Me.txtTitle.Name = "txtTitle"
        Me.txtTitle.Size = New System.Drawing.Size(164, 20)
        Me.txtTitle.TabIndex = 0
        '
        'txtStackTrace
        '
        Me.txtStackTrace.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtStackTrace.Location = New System.Drawing.Point(105, 55)
        Me.txtStackTrace.Multiline = True
        Me.txtStackTrace.Name = "txtStackTrace"
        Me.txtStackTrace.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtStackTrace.Size = New System.Drawing.Size(458, 79)
        Me.txtStackTrace.TabIndex = 0
        '
        'txtErrorMessage
        '
        Me.txtErrorMessage.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtErrorMessage.Location = New System.Drawing.Point(105, 29)
        Me.txtErrorMessage.Name = "txtErrorMessage"
        Me.txtErrorMessage.Size = New System.Drawing.Size(458, 20)
        Me.txtErrorMessage.TabIndex = 0
        '
        'txtApplication
        '
        Me.txtApplication.Location = New System.Drawing.Point(105, 3)
        Me.txtApplication.Name = "txtApplication"
        Me.txtApplication.Size = New System.Drawing.Size(164, 20)
        Me.txtApplication.TabIndex = 0
        '
        'khgScreenPrint
        '
        Me.khgScreenPrint.Dock = System.Windows.Forms.DockStyle.Fill
        Me.khgScreenPrint.HeaderVisibleSecondary = False
        Me.khgScreenPrint.Location = New System.Drawing.Point(0, 273)
        Me.khgScreenPrint.Name = "khgScreenPrint"
        '
        'khgScreenPrint.Panel
        '
        Me.khgScreenPrint.Panel.AutoScroll = True
        Me.khgScreenPrint.Panel.Controls.Add(Me.picScreenPrint)
        Me.khgScreenPrint.Size = New System.Drawing.Size(568, 213)
        Me.khgScreenPrint.StateCommon.HeaderPrimary.Content.ShortText.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.khgScreenPrint.TabIndex = 1
        Me.khgScreenPrint.ValuesPrimary.Heading = "Screen Print"
        '
        'picScreenPrint
        '
        Me.picScreenPrint.Location = New System.Drawing.Point(0, 0)
        Me.picScreenPrint.Name = "picScreenPrint"
        Me.picScreenPrint.Size = New System.Drawing.Size(131, 153)
        Me.picScreenPrint.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picScreenPrint.TabIndex = 0
        Me.picScreenPrint.TabStop = False
        '
        'txtInnerError
        '
        Me.txtInnerError.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtInnerError.Location = New System.Drawing.Point(105, 140)
        Me.txtInnerError.Name = "txtInnerError"
        Me.txtInnerError.Size = New System.Drawing.Size(458, 20)
        Me.txtInnerError.TabIndex = 0
        '
        'txtInnerStack
        '
        Me.txtInnerStack.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtInnerStack.Location = New System.Drawing.Point(105, 166)
        Me.txtInnerStack.Multiline = True
        Me.txtInnerStack.Name = "txtInnerStack"
        Me.txtInnerStack.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtInnerStack.Size = New System.Drawing.Size(458, 79)
        Me.txtInnerStack.TabIndex = 0
        '
        'lblInnerError
        '
        Me.lblInnerError.BackColor = System.Drawing.Color.Transparent
        Me.lblInnerError.Location = New System.Drawing.Point(11, 140)
        Me.lblInnerError.Name = "lblInnerError"
        Me.lblInnerError.Size = New System.Drawing.Size(88, 20)
        Me.lblInnerError.TabIndex = 1
        Me.lblInnerError.Text = "Inner Error"
        Me.lblInnerError.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblInnerStack
        '
        Me.lblInnerStack.BackColor = System.Drawing.Color.Transparent
        Me.lblInnerStack.Location = New System.Drawing.Point(11, 166)
        Me.lblInnerStack.Name = "lblInnerStack"
        Me.lblInnerStack.Size = New System.Drawing.Size(88, 20)
        Me.lblInnerStack.TabIndex = 1
        Me.lblInnerStack.Text = "Stack Trace"
        Me.lblInnerStack.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ErrorViewer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(568, 486)
        Me.Controls.Add(Me.khgScreenPrint)
        Me.Controls.Add(Me.khgInfo)
        Me.Name = "ErrorViewer"
        Me.Text = "ErrorViewer"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.khgInfo.Panel.ResumeLayout(False)
        Me.khgInfo.Panel.PerformLayout()
        CType(Me.khgInfo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.khgInfo.ResumeLayout(False)
        CType(Me.txtTitle, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtStackTrace, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtErrorMessage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtApplication, System.ComponentModel.ISupportInitialize).EndInit()
        Me.khgScreenPrint.Panel.ResumeLayout(False)
        Me.khgScreenPrint.Panel.PerformLayout()
        CType(Me.khgScreenPrint, System.ComponentModel.ISupportInitialize).EndInit()
        Me.khgScreenPrint.ResumeLayout(False)
        CType(Me.picScreenPrint, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtInnerError, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtInnerStack, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents khgInfo As ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup
    Friend WithEvents ButtonSpecHeaderGroup1 As ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup
    Friend WithEvents khgScreenPrint As ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup
    Friend WithEvents picScreenPrint As System.Windows.Forms.PictureBox
    Friend WithEvents txtApplication As PRTextbox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtTitle As PRTextbox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtErrorMessage As PRTextbox
    Friend WithEvents txtStackTrace As PRTextbox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lblInnerStack As System.Windows.Forms.Label
    Friend WithEvents lblInnerError As System.Windows.Forms.Label
    Friend WithEvents txtInnerStack As PRTextbox
    Friend WithEvents txtInnerError As PRTextbox
End Class
