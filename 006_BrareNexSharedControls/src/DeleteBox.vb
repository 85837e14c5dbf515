' Shows a dialog that lists items to be removed and lets the user pick a removal option and, if
' reasons are supplied, a reason. The constructor fills the list and the reason box and preselects
' an option. The caller reads MethodID and ReasonID once the form is hidden with OK or Cancel.
' Every exit path hides the form rather than disposing it, so those properties stay readable.
Imports BrareNex.Libraries
Imports BrareNex.Common
Imports BrareNex.SharedControls.ListViews

Public Class DeleteBox

    Public Sub New(ByVal ItemsName As String, ByVal Items As IEnumerable(Of ComboItem),
                   Optional ByVal AllowDelete As Boolean = True,
                   Optional ByVal AllowHide As Boolean = True,
                   Optional ByVal AllowUndelete As Boolean = True,
                   Optional ByVal tblReasons As DataTable = Nothing)

        InitializeComponent()

        panBanner.Image_Edit = Images.Delete(16)
        Icon = Images.ico_Delete()

        lvwItems.Columns.Clear()

        lvwItems.PrimaryKeyColumn.FieldName = "ID"
        lvwItems.Columns.Add("Item Name", "Description", SqlDbType.VarChar, 100)

        cboReason.Items.Clear()
        ' The table's first two column names are passed to Populate. Without a table, the reason
        ' controls are hidden and the option group resizes to fit the remaining content.
        If tblReasons IsNot Nothing Then
            cboReason.Populate(tblReasons, tblReasons.Columns(0).ColumnName, tblReasons.Columns(1).ColumnName, "", True, True, Nothing)
        Else
            cboReason.Visible = False
            lblReason.Visible = False
            khgDeleteOption.AutoSize = True
        End If

        biDelete.Enabled = AllowDelete
        biSetInactive.Enabled = AllowHide
        biUndelete.Enabled = AllowUndelete

        panBanner.ItemName = ItemsName

        ' Checks only the first enabled option. If all three are disabled, nothing is checked and
        ' btnOk_Click returns without closing.
        For i = 0 To panOptions.Items.Count - 1
            If panOptions.Items(i).Enabled Then
                CType(panOptions.Items(i), DevComponents.DotNetBar.ButtonItem).Checked = True
                Exit For
            End If
        Next

        For i = 0 To Items.Count - 1
            Dim Item As PRListViewItem = lvwItems.Items.Add(CType(Items(i), LookupValue).ID)
            Item("Description").Value = CType(Items(i), LookupValue).Text
        Next

        lvwItems.AutoSizeColumns()

    End Sub

    Public ReadOnly Property MethodID() As Byte
        Get
            ' The chosen method is the checked option's CommandParameter converted by CByte.
            Return CByte(panOptions.GetChecked.CommandParameter)
        End Get
    End Property

    Public ReadOnly Property ReasonID As Short
        Get
            ' Gives -1 when no reasons were loaded or none is selected.
            If cboReason.Items.Count = 0 OrElse cboReason.SelectedIndex < 0 Then
                Return -1
            Else
                Return CType(cboReason.SelectedItem, LookupValue).ID
            End If
        End Get
    End Property

    Private Sub DeleteBox_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        ' A user close that nothing has answered yet (the title bar) is cancelled and the form only
        ' hidden as Cancel, so the instance stays alive for the caller. A result already given stands
        ' (Mono reports the close that ends the dialog as a user close).
        If e.CloseReason = CloseReason.UserClosing AndAlso Me.DialogResult = DialogResult.None Then
            e.Cancel = True
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Hide()
        End If

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ' OK with no checked option leaves the dialog open and DialogResult unchanged.
        If panOptions.GetChecked Is Nothing Then Exit Sub
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub

End Class
