Imports DevComponents.DotNetBar

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ImageSelector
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
        Me.btnMain = New DevComponents.DotNetBar.ButtonX()
        Me.LabelItem1 = New DevComponents.DotNetBar.LabelItem()
        Me.biViewImage = New DevComponents.DotNetBar.ButtonItem()
        Me.biExport = New DevComponents.DotNetBar.ButtonItem()
        Me.biCopy = New DevComponents.DotNetBar.ButtonItem()
        Me.biBrowse = New DevComponents.DotNetBar.ButtonItem()
        Me.biPaste = New DevComponents.DotNetBar.ButtonItem()
        Me.biDelete = New DevComponents.DotNetBar.ButtonItem()
        Me.SuspendLayout()
        '
        'btnMain
        '
        Me.btnMain.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnMain.AutoExpandOnClick = True
        Me.btnMain.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.btnMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnMain.Location = New System.Drawing.Point(0, 0)
        Me.btnMain.Name = "btnMain"
        Me.btnMain.Size = New System.Drawing.Size(158, 26)
        Me.btnMain.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.btnMain.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.LabelItem1, Me.biViewImage, Me.biExport, Me.biCopy, Me.biBrowse, Me.biPaste, Me.biDelete})
        Me.btnMain.TabIndex = 0
        Me.btnMain.Text = "Image   <font color=""gray"">Not Loaded</font>"
        Me.btnMain.TextAlignment = DevComponents.DotNetBar.eButtonTextAlignment.Left
        '
        'LabelItem1
        '
        Me.LabelItem1.GlobalItem = False
        Me.LabelItem1.Name = "LabelItem1"
        Me.LabelItem1.PaddingBottom = 4
        Me.LabelItem1.PaddingLeft = 2
        Me.LabelItem1.PaddingRight = 2
        Me.LabelItem1.PaddingTop = 3
        Me.LabelItem1.Text = "<b>Image Editing Options</b>"
        '
        'biViewImage
        '
        Me.biViewImage.GlobalItem = False
        Me.biViewImage.Name = "biViewImage"
        Me.biViewImage.Text = "View Image"
        '
        'biExport
        '
        Me.biExport.BeginGroup = True
        Me.biExport.GlobalItem = False
        Me.biExport.Name = "biExport"
        Me.biExport.Text = "Export"
        '
        'biCopy
        '
        Me.biCopy.GlobalItem = False
        Me.biCopy.Name = "biCopy"
        Me.biCopy.Text = "Copy to Clipboard"
        '
        'biBrowse
        '
        Me.biBrowse.BeginGroup = True
        Me.biBrowse.GlobalItem = False
        Me.biBrowse.Name = "biBrowse"
        Me.biBrowse.Text = "Browse"
        '
        'biPaste
        '
        Me.biPaste.GlobalItem = False
        Me.biPaste.Name = "biPaste"
        Me.biPaste.Text = "Paste"
        '
        'biDelete
        '
        Me.biDelete.BeginGroup = True
        Me.biDelete.GlobalItem = False
        Me.biDelete.Name = "biDelete"
        Me.biDelete.Text = "Delete / Clear"
        '
        'ImageSelector
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.btnMain)
        Me.Name = "ImageSelector"
        Me.Size = New System.Drawing.Size(158, 26)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnMain As DevComponents.DotNetBar.ButtonX
    Friend WithEvents LabelItem1 As DevComponents.DotNetBar.LabelItem
    Friend WithEvents biBrowse As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents biPaste As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents biDelete As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents biViewImage As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents biExport As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents biCopy As DevComponents.DotNetBar.ButtonItem

End Class
