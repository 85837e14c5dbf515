Namespace FilterEngines.CellEditors
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class StringValueCell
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(StringValueCell))
        Me.txtData = New BrareNex.SharedControls.PRTextbox()
        Me.OperatorSelector1 = New BrareNex.SharedControls.OperatorSelector()
        CType(Me.txtData, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'txtData
        '
        Me.txtData.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtData.Location = New System.Drawing.Point(41, 0)
        Me.txtData.Name = "txtData"
        Me.txtData.OverflowIndicatorToolTipText = Nothing
        Me.txtData.Size = New System.Drawing.Size(119, 20)
        Me.txtData.TabIndex = 6
        '
        'OperatorSelector1
        '
        Me.OperatorSelector1.DataType = System.Data.SqlDbType.VarChar
        Me.OperatorSelector1.Dock = System.Windows.Forms.DockStyle.Left
        Me.OperatorSelector1.Location = New System.Drawing.Point(0, 0)
        Me.OperatorSelector1.Name = "OperatorSelector1"
        Me.OperatorSelector1.SelectedOperator = CType(resources.GetObject("OperatorSelector1.SelectedOperator"), BrareNex.Libraries.OperatorExt)
        Me.OperatorSelector1.Size = New System.Drawing.Size(41, 20)
        Me.OperatorSelector1.TabIndex = 7
        '
        'StringValueCell
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.txtData)
        Me.Controls.Add(Me.OperatorSelector1)
        Me.MaximumSize = New System.Drawing.Size(500, 20)
        Me.MinimumSize = New System.Drawing.Size(50, 20)
        Me.Name = "StringValueCell"
        Me.Size = New System.Drawing.Size(160, 20)
        CType(Me.txtData, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtData As PRTextbox
    Friend WithEvents OperatorSelector1 As OperatorSelector
End Class
End Namespace
