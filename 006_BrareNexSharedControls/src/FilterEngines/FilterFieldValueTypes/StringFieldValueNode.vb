' Editor control for one text filter value. It offers a text box and an operator selector, and
' both write their changes straight back to the FilterFieldValueText it was built for. Enter asks
' the filter to apply, and Ctrl+Delete or the close link removes the value.
Imports System.Windows.Forms
Imports BrareNex.Libraries

Namespace FilterEngines.FilterFieldValueTypes

Public Class StringFieldValueNode
  ''' <summary>
  ''' Stays Nothing until the constructor finishes, and the change handlers check it so setup does
  ''' not write back.
  ''' </summary>
  Public FldVal As FilterFieldValueText

  Public Sub New(ByVal fieldValue As FilterFieldValueText)
    Me.New()

    ' The box and the selector show the value's own text and operator. They are set while FldVal
    ' is still Nothing, so trying each operator writes nothing back.
    Me.txtData.Text = CStr(fieldValue.Value)
    ' The selector is stepped through the VarChar operators until one matches the value's
    ' operator. If none matches, it stays on the last operator tried.
    For Each Op As OperatorExt In OperatorExt.GetOperators(SqlDbType.VarChar)
      Me.OperatorSelector1.SelectedOperator = Op
      If Me.OperatorSelector1.ToOperatorEnum = fieldValue.Operator Then Exit For
    Next
    Me.FldVal = fieldValue

  End Sub

  Public Sub New()

    InitializeComponent()

    ' Sets the starting close image, the same black icon shown after the mouse leaves.
    lnkClose_MouseLeave(Nothing, Nothing)

  End Sub

#Region " Event Handlers "

  Private Sub cboOperator_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)

  End Sub

  Private Sub OperatorSelector1_Changed(ByVal sender As OperatorSelector, ByVal NewOperator As OperatorExt) Handles OperatorSelector1.Changed

    If Not Me.FldVal Is Nothing Then
      Me.FldVal.Operator = sender.ToOperatorEnum
    End If

  End Sub

  ''' <summary>
  ''' Under On Error Resume Next a failing apply or remove does not stop the handler, so the key is
  ''' still marked handled and suppressed.
  ''' </summary>
  Private Sub StringFieldValueNode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown, txtData.KeyDown

    ' Catch Some Special Keys
    On Error Resume Next

    If e.KeyCode = Keys.Return Then
      FldVal.FilterField.Parent.Parent.PerformApply()
      e.Handled = True
      e.SuppressKeyPress = True
    ElseIf e.Control AndAlso e.KeyCode = Keys.Delete Then
      e.Handled = True
      e.SuppressKeyPress = True
      lnkClose_Click(Nothing, Nothing)
    End If

  End Sub

  Private Sub StringFieldValueNode_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress, txtData.KeyPress

    ' Turn off Enters
    On Error Resume Next
    ' The carriage-return character is swallowed too, so the box never takes the Enter that
    ' triggered apply.
    If e.KeyChar = ControlChars.Cr Then
      e.Handled = True
    End If

  End Sub

  Private Sub txtData_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtData.TextChanged
    On Error Resume Next

    ' Every edit updates the value at once; nothing waits for focus to leave.
    If Not Me.FldVal Is Nothing Then Me.FldVal.Value = Me.txtData.Text

  End Sub

#Region " Image Close Functions "

  Private Sub lnkClose_Click(ByVal sender As Object, ByVal pEventArgs As System.EventArgs) Handles lnkClose.Click
    ' Ctrl+Delete reuses this handler, so both paths remove the value from its field the same way.
    Me.FldVal.RemoveMe()
  End Sub
  Private Sub lnkClose_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkClose.MouseEnter
    Me.lnkClose.Image = My.Resources.Remove_FilterValueRed_16.ToBitmap
  End Sub
  Private Sub lnkClose_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkClose.MouseLeave
    Me.lnkClose.Image = My.Resources.Remove_FilterValueBlack_16.ToBitmap
  End Sub

#End Region

#End Region

End Class

End Namespace
