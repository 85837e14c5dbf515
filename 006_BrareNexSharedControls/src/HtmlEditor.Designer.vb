<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class HtmlEditor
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(HtmlEditor))
        Me.txtData = New SpiceLogic.WinHTMLEditor.WinForm.WinFormHtmlEditor()
        Me.StyleManager1 = New DevComponents.DotNetBar.StyleManager(Me.components)
        Me.txtData.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtData
        '
        Me.txtData.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.txtData.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.txtData.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.txtData.BackgroundImagePath = ""
        Me.txtData.BaseUrl = ""
        Me.txtData.BodyColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtData.BodyHtml = ""
        Me.txtData.BodyStyle = "FONT-SIZE: 10pt; FONT-FAMILY: Arial; COLOR: black"
        Me.txtData.Charset = "unicode"
        Me.txtData.DefaultFontFamily = "Arial"
        Me.txtData.DefaultFontSizeInPt = "10pt"
        Me.txtData.DefaultForeColor = System.Drawing.Color.Black
        Me.txtData.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtData.DocumentCSSFilePath = ""
        Me.txtData.DocumentHtml = resources.GetString("txtData.DocumentHtml")
        Me.txtData.DocumentTitle = ""
        Me.txtData.EditorContextMenuStrip = Nothing
        Me.txtData.Location = New System.Drawing.Point(0, 0)
        Me.txtData.Name = "txtData"
        Me.txtData.Options.ConvertFileUrlsToLocalPaths = True
        Me.txtData.Options.DefaultHtmlType = SpiceLogic.HtmlEditorControl.Domain.BOs.HtmlContentTypes.HTML5
        Me.txtData.Options.EnterKeyResponse = SpiceLogic.HtmlEditorControl.Domain.BOs.EnteryKeyResponses.NewLine
        Me.txtData.Options.FooterTagNavigatorFont = Nothing
        Me.txtData.Options.FooterTagNavigatorTextColor = System.Drawing.Color.Teal
        Me.txtData.Options.FTPSettingsForRemoteResources.Host = Nothing
        Me.txtData.Options.FTPSettingsForRemoteResources.Password = Nothing
        Me.txtData.Options.FTPSettingsForRemoteResources.RemoteFolderPath = Nothing
        Me.txtData.Options.FTPSettingsForRemoteResources.UrlOfTheRemoteFolderPath = Nothing
        Me.txtData.Options.FTPSettingsForRemoteResources.UserName = Nothing
        Me.txtData.Options.YouTubeVideoIFrameDefaultCSS = "border:1px;border-style:solid;border-color:gray;"
        Me.txtData.ScrollBarSetting = SpiceLogic.HtmlEditorControl.Domain.BOs.ScrollBarVisibility.Both
        Me.txtData.Size = New System.Drawing.Size(635, 501)
        Me.txtData.SpellCheckOptions.WaitAlertMessage = "Searching next misspelled word..... (please wait)"
        Me.txtData.TabIndex = 0
        Me.txtData.Toolbar1.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.txtData.Toolbar1.Location = New System.Drawing.Point(0, 0)
        Me.txtData.Toolbar1.Name = "WinFormHtmlEditor_Toolbar1"
        Me.txtData.Toolbar1.Size = New System.Drawing.Size(635, 29)
        Me.txtData.Toolbar1.TabIndex = 0
        Me.txtData.Toolbar2.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.txtData.Toolbar2.Location = New System.Drawing.Point(0, 29)
        Me.txtData.Toolbar2.Name = "WinFormHtmlEditor_Toolbar2"
        Me.txtData.Toolbar2.Size = New System.Drawing.Size(635, 29)
        Me.txtData.Toolbar2.TabIndex = 0
        Me.txtData.ToolbarContextMenuStrip = Nothing
        Me.txtData.ToolbarFooter.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.txtData.ToolbarFooter.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.txtData.ToolbarFooter.Location = New System.Drawing.Point(0, 476)
        Me.txtData.ToolbarFooter.Name = "WinFormHtmlEditor_ToolbarFooter"
        Me.txtData.ToolbarFooter.Size = New System.Drawing.Size(635, 25)
        Me.txtData.ToolbarFooter.TabIndex = 7
        Me.txtData.z__ignore = False
        '
        'StyleManager1
        '
        Me.StyleManager1.ManagerStyle = DevComponents.DotNetBar.eStyle.Windows7Blue
        Me.StyleManager1.MetroColorParameters = New DevComponents.DotNetBar.Metro.ColorTables.MetroColorGeneratorParameters(System.Drawing.Color.White, System.Drawing.Color.FromArgb(CType(CType(43, Byte), Integer), CType(CType(87, Byte), Integer), CType(CType(154, Byte), Integer)))
        '
        'HtmlEditor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.txtData)
        Me.Name = "HtmlEditor"
        Me.Size = New System.Drawing.Size(635, 501)
        Me.txtData.ResumeLayout(False)
        Me.txtData.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents txtData As SpiceLogic.WinHTMLEditor.WinForm.WinFormHtmlEditor
    Friend WithEvents StyleManager1 As DevComponents.DotNetBar.StyleManager

End Class
