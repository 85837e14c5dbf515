' An editor cell for a date filter that pairs an operator selector with a From and a To date
' picker. An IsBusy flag lets code set the operator or dates without raising the change events.
' Users' edits raise the general Changed event followed by Changed_Value or Changed_Operator. The
' operator decides which pickers are shown and enabled and how tall the control is. ToImage
' renders the current condition as text and hands it to the operator's image renderer.
Imports BrareNex.Libraries

Namespace FilterEngines.CellEditors
Friend Class DateValueCell
#Region "Type Definitions"


#End Region

#Region "Declarations"
    Public Event Changed(sender As DateValueCell)
    Public Event Changed_Operator(sender As DateValueCell)
    Public Event Changed_Value(sender As DateValueCell)
    Public Property node As C1.Win.C1FlexGrid.Node = Nothing
    Private IsBusy As Boolean = False
    Const MinHeight1 As Integer = 20
    Const MinHeight2 As Integer = 41
#End Region

#Region "Initialization"
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        IsBusy = True
        ' Both pickers start at today, and no event is raised while IsBusy is set.
        dtpFrom.Value = Today : dtpTo.Value = Today
        IsBusy = False

        SelectedOperator = OperatorExt.Equal

    End Sub
#End Region

#Region "UI Code"
    <System.ComponentModel.Browsable(False)>
    Public Property SelectedOperator As OperatorExt
        Get
            Return OperatorSelector1.SelectedOperator
        End Get
        Set(value As OperatorExt)
            ' While IsBusy is set, OperatorSelector1_Changed updates picker visibility and height
            ' but raises no events.
            IsBusy = True
            OperatorSelector1.SelectedOperator = value
            IsBusy = False
        End Set
    End Property
    Public Property Value As ValueRange(Of DateTime_Nullable)
        Get
            ' Both pickers are always read, even when the To picker is hidden for operators other
            ' than Between.
            Return New ValueRange(Of DateTime_Nullable)(dtpFrom.Value, dtpTo.Value)
        End Get
        Set(value As ValueRange(Of DateTime_Nullable))
            IsBusy = True
            dtpFrom.Value = value.Value1
            dtpTo.Value = value.Value2
            IsBusy = False
        End Set
    End Property

    Private Sub dtpData_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles dtpTo.KeyDown, dtpFrom.KeyDown
        If e.KeyCode = Keys.Enter Then
            e.Handled = True : e.SuppressKeyPress = True
            ' Enter is consumed and focus goes back to the grid that holds the node's row, so node
            ' must be set.
            node.Row.Grid.Focus()
        End If
    End Sub
    Private Sub dtpData_ValueChanged(sender As Object, e As System.EventArgs) Handles dtpTo.ValueChanged, dtpFrom.ValueChanged
        If IsBusy Then Exit Sub
        RaiseEvent Changed(Me)
        RaiseEvent Changed_Value(Me)
    End Sub
    Private Sub OperatorSelector1_Changed(sender As OperatorSelector, NewOperator As OperatorExt) Handles OperatorSelector1.Changed
        dtpTo.Enabled = NewOperator = OperatorExt.Between : dtpTo.Visible = dtpTo.Enabled
        ' The minimum height is chosen from MinHeight2 or MinHeight1 depending on whether the To
        ' picker is enabled, and the height snaps to it.
        Me.MinimumSize = New Size(Me.MinimumSize.Width, dtpTo.Enabled.ToValue(MinHeight2, MinHeight1)) : Me.Height = Me.MinimumSize.Height
        dtpFrom.Enabled = NewOperator <> OperatorExt.IsNull
        If Not dtpFrom.Enabled Then
            ' Nulls are allowed before the null is assigned, and a date is assigned before nulls
            ' are disallowed again, so the picker never holds a null while AllowNull is off.
            dtpFrom.AllowNull = True : dtpFrom.Value = DBNull.Value
        ElseIf dtpFrom.Value.IsNull Then
            dtpFrom.Value = Today : dtpFrom.AllowNull = False
        End If

        ' The visibility and height changes above run even while busy, so programmatic operator
        ' changes still update the layout.
        If IsBusy Then Exit Sub
        RaiseEvent Changed(Me)
        RaiseEvent Changed_Operator(Me)
    End Sub
    Public Function ToImage() As System.Drawing.Image
        ' The To date is added after " - " only for Between, matching the pickers that are visible
        ' for that operator.
        Dim strValue As String = dtpFrom.Value.ToString("yyyy-MM-dd", "")
        If SelectedOperator = OperatorExt.Between Then
            strValue &= " - " & dtpTo.Value.ToString("yyyy-MM-dd", "")
        End If
        Return SelectedOperator.ToImage(strValue, 200)
    End Function
#End Region

End Class
End Namespace
