' Provides the editor row for one date filter value: an operator list, two date pickers and a
' remove link. Every operator or date change goes through Values_Changed, which writes Value1 and
' Value2 straight into the shared IFilterFieldValueGeneric passed to the constructor. An unused
' bound is set to DBNull rather than left unchanged. Enter in the operator list applies the filter
' through the filter field's grandparent, and the remove link asks the field value to remove
' itself.
Imports Syncfusion.Diagnostics
Imports BrareNex.Common
Imports BrareNex.Libraries

Namespace FilterEngines.FilterFieldValueTypes
Public Class DateFieldValueNode

#Region "Declarations"
    ''' <summary>
    ''' The field value this row edits. It is assigned before the operator list is filled, so change
    ''' events raised during construction can already write to it.
    ''' </summary>
    Friend FldVal As IFilterFieldValueGeneric
    ''' <summary>
    ''' Holds the operator read from the selected combo item on the latest change.
    ''' </summary>
    Dim Op As OperatorTypeEnum
#End Region

    Friend Sub New(ByVal fieldValue As IFilterFieldValueGeneric)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        FldVal = fieldValue

        ' "Not Captured" is offered only when the filter field allows null.
        With cboOperator
            .Items.Clear()
            .Items.Add(New BrareNex.Libraries.ComboItem(OperatorTypeEnum.Equal, "Is on"))
            .Items.Add(New BrareNex.Libraries.ComboItem(OperatorTypeEnum.dn_Between, "Between"))
            .Items.Add(New BrareNex.Libraries.ComboItem(OperatorTypeEnum.dn_After, "After"))
            .Items.Add(New BrareNex.Libraries.ComboItem(OperatorTypeEnum.dn_Before, "Before"))
            If FldVal.FilterField.AllowNull Then
                .Items.Add(New BrareNex.Libraries.ComboItem(OperatorTypeEnum.dn_NotCaptured, "Not Captured"))
            End If
            ' Selecting the first item raises Values_Changed, so the field value starts as an "Is
            ' on" filter.
            .SelectedIndex = 0
        End With

        dtpValue1.Value = Today
        dtpValue2.Value = Today

        ' Called with Nothing to set the initial black icon.
        lnkClose_MouseLeave(Nothing, Nothing)

    End Sub

    Private Sub Values_Changed(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboOperator.SelectedIndexChanged, dtpValue1.ValueChanged, dtpValue2.ValueChanged

        ' Guards against change events fired while the list is empty.
        If cboOperator.Items.Count = 0 Then Exit Sub

        Op = CInt(CType(cboOperator.SelectedItem, ComboItem).ID)

        If Not FldVal Is Nothing Then

            If Op = OperatorTypeEnum.dn_NotCaptured Then
                ' Picker visibility changes only when the operator itself changes; a date change
                ' just rewrites the stored bounds.
                If sender Is cboOperator Then
                    dtpValue1.Visible = False
                    dtpValue2.Visible = False
                End If
                FldVal.Value1 = System.DBNull.Value
                FldVal.Value2 = System.DBNull.Value
            ElseIf Op = OperatorTypeEnum.Equal Or Op = OperatorTypeEnum.dn_After Then
                If sender Is cboOperator Then
                    dtpValue2.Visible = False
                    dtpValue1.Visible = True
                End If
                ' For "Is on", Value2 copies Value1, giving a one-day range; "After" leaves the
                ' upper bound open as DBNull.
                FldVal.Value1 = dtpValue1.Value.Date
                If Op = OperatorTypeEnum.dn_After Then
                    FldVal.Value2 = DBNull.Value
                Else
                    FldVal.Value2 = FldVal.Value1
                End If
            ElseIf Op = OperatorTypeEnum.dn_Before Then
                If sender Is cboOperator Then
                    dtpValue1.Visible = False
                    dtpValue2.Visible = True
                End If
                ' "Before" leaves the lower bound open and takes its date from the second picker.
                FldVal.Value1 = DBNull.Value
                FldVal.Value2 = dtpValue2.Value.Date
            ElseIf Op = OperatorTypeEnum.dn_Between Then
                If sender Is cboOperator Then
                    dtpValue1.Visible = True
                    dtpValue2.Visible = True
                End If
                FldVal.Value1 = dtpValue1.Value.Date
                FldVal.Value2 = dtpValue2.Value.Date
            End If
        End If

    End Sub

    Private Sub lnkClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkClose.Click
        FldVal.RemoveMe()
    End Sub

    Private Sub lnkClose_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkClose.MouseEnter
        Dim oldImage As System.Drawing.Image = lnkClose.Image
        ' ToBitmap creates a new bitmap on each call, so the replaced image is disposed to avoid
        ' leaking one bitmap per hover.
        lnkClose.Image = My.Resources.Remove_FilterValueRed_16.ToBitmap
        If oldImage IsNot Nothing Then oldImage.Dispose()
    End Sub

    Private Sub lnkClose_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkClose.MouseLeave
        Dim oldImage As System.Drawing.Image = lnkClose.Image
        lnkClose.Image = My.Resources.Remove_FilterValueBlack_16.ToBitmap
        If oldImage IsNot Nothing Then oldImage.Dispose()
    End Sub

    Private Sub DateFieldValueNode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
        Handles cboOperator.KeyDown
        If e.KeyCode = Keys.Enter Then
            ' Enter applies the whole filter and is suppressed so the combo does not act on it.
            FldVal.FilterField.Parent.Parent.PerformApply()
            e.Handled = True
            e.SuppressKeyPress = True
        End If
    End Sub

    Private Sub DateFieldValueNode_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) _
        Handles cboOperator.KeyPress
        ' The Enter character is also marked handled at KeyPress.
        If e.KeyChar = ChrW(Keys.Enter) Then
            e.Handled = True
        End If
    End Sub

End Class
End Namespace
