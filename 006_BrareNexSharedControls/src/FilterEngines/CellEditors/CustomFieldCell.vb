' A row cell control for a grid node that wraps a field-name checkbox with Add and Clear links.
' The Text, ForeColor and Checked properties forward to the checkbox. Each link raises its own
' event with this cell as sender, so listeners can tell which cell fired. Toggling the checkbox
' writes straight through to the bound Node.
Imports BrareNex.Libraries

Namespace FilterEngines.CellEditors
Friend Class CustomFieldCell
#Region "Type Definitions"

	Public Event Add_Clicked(sender As CustomFieldCell)
	Public Event Clear_Clicked(sender As CustomFieldCell)
#End Region

#Region "Declarations"
	''' <summary>
	''' Must be assigned before the checkbox can change, because the CheckedChanged handler
	''' dereferences it without a check.
	''' </summary>
	Public Property Node As C1.Win.C1FlexGrid.Node = Nothing
#End Region

#Region "Initialization"
	Public Sub New()

		' This call is required by the Windows Form Designer.
		InitializeComponent()

		' Add any initialization after the InitializeComponent() call.

	End Sub
#End Region

#Region "UI Code"
	Public Property Text As String
		Get
			Return chkFieldName.Text
		End Get
		Set(value As String)
			chkFieldName.Text = value
		End Set
	End Property
	Public Property ForeColor As System.Drawing.Color
		Get
			Return chkFieldName.ForeColor
		End Get
		Set(value As System.Drawing.Color)
			chkFieldName.ForeColor = value
		End Set
	End Property
	Public Property Checked As CheckState
		Get
			Return chkFieldName.CheckState
		End Get
		Set(value As CheckState)
			' Setting CheckState can change the checkbox's Checked value, which fires
			' CheckedChanged, so assigning this property also updates Node.
			chkFieldName.CheckState = value
		End Set
	End Property

#End Region

	Private Sub lnkAdd_Click(sender As System.Object, e As System.EventArgs) Handles lnkAdd.Click
		RaiseEvent Add_Clicked(Me)
	End Sub
	Private Sub lnkClear_Click(sender As System.Object, e As System.EventArgs) Handles lnkClear.Click
		RaiseEvent Clear_Clicked(Me)
	End Sub
	Private Sub chkFieldName_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkFieldName.CheckedChanged
		' CheckBox.Checked is true for both Checked and Indeterminate, so an indeterminate box is
		' mapped to the node's checked value.
		Node.Checked = chkFieldName.Checked.ToValue(C1.Win.C1FlexGrid.CheckEnum.Checked, C1.Win.C1FlexGrid.CheckEnum.Unchecked)
	End Sub
End Class
End Namespace
