' Pairs an operator selector with a text box so a filter cell can hold a text value and a
' comparison operator. The IsBusy flag separates edits made in code from edits made by the user,
' and only user edits raise events. The general Changed event is always raised before the more
' specific Changed_Operator or Changed_Value event.
Imports C1.Win.C1FlexGrid
Imports BrareNex.Libraries

Namespace FilterEngines.CellEditors
Friend Class StringValueCell

    Public Event Changed(ByVal sender As StringValueCell)
    Public Event Changed_Operator(ByVal sender As StringValueCell)
    Public Event Changed_Value(ByVal sender As StringValueCell)


    Public Property node As Node = Nothing

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        SelectedOperator = OperatorExt.StartsWith
    End Sub

    <System.ComponentModel.Browsable(False)> _
    Public Property SelectedOperator() As OperatorExt
        Get
            Return OperatorSelector1.SelectedOperator
        End Get
        Set(ByVal value As OperatorExt)
            IsBusy = True
            OperatorSelector1.SelectedOperator = value
            IsBusy = False
        End Set
    End Property
    Public Property Value() As String
        Get
            Return txtData.Text
        End Get
        Set(ByVal value As String)
            IsBusy = True
            txtData.Text = value
            IsBusy = False
        End Set
    End Property
    ''' <summary>
    ''' This flag is true only while the Value or SelectedOperator setters run, so the child change
    ''' handlers return early instead of reporting edits made in code.
    ''' </summary>
    Private IsBusy As Boolean = False

    Private Sub txtData_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) _
        Handles txtData.KeyDown

        If e.KeyCode = Keys.Enter Then
            e.Handled = True
            e.SuppressKeyPress = True
            ' Focus goes back to the grid of the node's row when Enter is pressed. node must be
            ' set and its Row must be a RowCol, otherwise this line throws.
            DirectCast(node.Row, RowCol).Grid.Focus()
        End If

    End Sub
    Private Sub txtData_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
          Handles txtData.TextChanged
        If IsBusy = True Then Return

        RaiseEvent Changed(Me)
        RaiseEvent Changed_Value(Me)
    End Sub

    Private Sub OperatorSelector1_Changed(ByVal sender As OperatorSelector, ByVal NewOperator As OperatorExt) _
        Handles OperatorSelector1.Changed
        If IsBusy = True Then Exit Sub

        RaiseEvent Changed(Me)
        RaiseEvent Changed_Operator(Me)
    End Sub

    Public Function ToImage() As System.Drawing.Image

        ' The image is drawn by the operator's own ToImage, using the current text and the fixed
        ' argument 200.
        Return SelectedOperator.ToImage(Value, 200)

    End Function

End Class
End Namespace
