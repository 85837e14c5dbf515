<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WizardResultBox
    Inherits System.Windows.Forms.ContainerControl

    'Control overrides dispose to clean up the component list.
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
    Me.panResult = New DorteRix.Controls.Bars.CollapsingGroupPanel
    Me.lblResult = New System.Windows.Forms.Label
    CType(Me.panResult, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.panResult.SuspendLayout()
    Me.SuspendLayout()
    '
    'panResult
    '
    Me.panResult.BackColor = System.Drawing.Color.Transparent
    Me.panResult.BodyBorderPen = New DorteRix.Controls.Bars.PenDefinition(System.Drawing.Color.Empty, 255)
    Me.panResult.BodyBrush = New DorteRix.Controls.Bars.BrushDefinition(DorteRix.Controls.Bars.BrushStyle.Linear, System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer)), 255, System.Drawing.Color.White, 255, DorteRix.Controls.Bars.FadeDirection.BottomLeft, System.Drawing.Color.Empty, 255, System.Drawing.Color.Empty, 255)
    Me.panResult.BorderPen = New DorteRix.Controls.Bars.PenDefinition(System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer)), 255)
    Me.panResult.BorderWidth = 2
    Me.panResult.CollapseMode = DorteRix.Controls.Bars.CollapseMode.Fixed
    Me.panResult.Controls.Add(Me.lblResult)
    Me.panResult.Dock = System.Windows.Forms.DockStyle.Fill
    Me.panResult.ExpandedHeight = 161
    Me.panResult.ExpandedWidth = 424
    Me.panResult.FooterBorderPen = New DorteRix.Controls.Bars.PenDefinition(System.Drawing.Color.Empty, 255)
    Me.panResult.FooterBrush = New DorteRix.Controls.Bars.BrushDefinition(DorteRix.Controls.Bars.BrushStyle.Linear, System.Drawing.Color.SeaGreen, 255, System.Drawing.Color.FromArgb(CType(CType(200, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(200, Byte), Integer)), 255, DorteRix.Controls.Bars.FadeDirection.Middle, System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer)), 255, System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer)), 255)
    Me.panResult.FooterFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
    Me.panResult.FooterLineBrush = New DorteRix.Controls.Bars.BrushDefinition(DorteRix.Controls.Bars.BrushStyle.None, System.Drawing.Color.Empty, 255, System.Drawing.Color.Empty, 255, DorteRix.Controls.Bars.FadeDirection.Up, System.Drawing.Color.Empty, 255, System.Drawing.Color.Empty, 255)
    Me.panResult.FooterLineHeight = 1
    Me.panResult.FooterText = "Footer text"
    Me.panResult.FooterTextCollapsed = "Collapsed footer text"
    Me.panResult.HeaderBorderPen = New DorteRix.Controls.Bars.PenDefinition(System.Drawing.Color.Gray, 255)
    Me.panResult.HeaderBrush = New DorteRix.Controls.Bars.BrushDefinition(DorteRix.Controls.Bars.BrushStyle.None, System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer)), 255, System.Drawing.Color.Empty, 255, DorteRix.Controls.Bars.FadeDirection.Up, System.Drawing.Color.Empty, 255, System.Drawing.Color.Empty, 255)
    Me.panResult.HeaderFont = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
    Me.panResult.HeaderLineBrush = New DorteRix.Controls.Bars.BrushDefinition(DorteRix.Controls.Bars.BrushStyle.None, System.Drawing.Color.Empty, 255, System.Drawing.Color.Empty, 255, DorteRix.Controls.Bars.FadeDirection.Up, System.Drawing.Color.Empty, 255, System.Drawing.Color.Empty, 255)
    Me.panResult.HeaderLineHeight = 1
    Me.panResult.HeaderText = "Wizard Result"
    Me.panResult.HighlightColor = System.Drawing.Color.Empty
    Me.panResult.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
    Me.panResult.Location = New System.Drawing.Point(0, 0)
    Me.panResult.Name = "panResult"
    Me.panResult.ShowFooter = False
    Me.panResult.Size = New System.Drawing.Size(424, 161)
    Me.panResult.TabIndex = 2
    Me.panResult.TipAppearance = DorteRix.Controls.Bars.TipAppearance.None
    Me.panResult.WatermarkBounds = New System.Drawing.Rectangle(287, 26, 128, 128)
    Me.panResult.WatermarkHotOpacity = 55
    '
    'lblResult
    '
    Me.lblResult.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.panResult.SetHideHighlight(Me.lblResult, False)
    Me.panResult.SetInvisible(Me.lblResult, False)
    Me.panResult.SetLabel(Me.lblResult, "")
    Me.lblResult.Location = New System.Drawing.Point(12, 36)
    Me.lblResult.Name = "lblResult"
    Me.lblResult.Size = New System.Drawing.Size(398, 111)
    Me.lblResult.TabIndex = 0
    Me.lblResult.Text = "The wizard has completed successfully"
    Me.panResult.SetTextOnFooter(Me.lblResult, "")
    Me.lblResult.UseMnemonic = False
    '
    'WizardResultBox
    '
    Me.Controls.Add(Me.panResult)
    Me.MinimumSize = New System.Drawing.Size(424, 161)
    Me.Size = New System.Drawing.Size(424, 161)
    CType(Me.panResult, System.ComponentModel.ISupportInitialize).EndInit()
    Me.panResult.ResumeLayout(False)
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents panResult As DorteRix.Controls.Bars.CollapsingGroupPanel
  Friend WithEvents lblResult As System.Windows.Forms.Label

End Class
