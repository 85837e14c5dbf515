''' <summary>
''' Shows a selected ComboItem as text in a watermarked box next to an action button list, and turns
''' button clicks, double-clicks and key presses into browse or delete actions. Every button press
''' is first raised as OnAction. After that, Delete clears the value when AutoDelete is on and
''' otherwise calls PerformDelete, while Browse calls PerformBrowse. Both are empty overridable
''' hooks for derived controls.
''' </summary>
Public Class PRTextboxExt

    Inherits System.Windows.Forms.UserControl

    Event OnAction(ByVal sender As Object, ByVal e As InnerControls.EllipsButtonItem)
    Dim _CanEdit As Boolean = True
    Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    <Global.System.ComponentModel.DefaultValueAttribute("<No Value Selected>")> _
    Public Property BlankText() As String
        Get
            Return Me.txtData.WatermarkText
        End Get
        Set(ByVal value As String)
            Me.txtData.WatermarkText = value
        End Set
    End Property

    <Global.System.ComponentModel.DefaultValueAttribute(True)> _
    Public Property AllowEdit() As Boolean
        Get
            Return _CanEdit
        End Get
        Set(ByVal value As Boolean)
            ' Hiding the button and panel only removes the visible actions; the double-click and
            ' key handlers check the flag separately through AllowEdit.
            _CanEdit = value
            Me.btnActions.Visible = value
            Me.Panel1.Visible = value
        End Set
    End Property

    <Global.System.ComponentModel.DefaultValueAttribute(True)> _
    Public Property AutoDelete() As Boolean = True

    Dim _Value As Libraries.ComboItem = Nothing
    Public Property Value() As Libraries.ComboItem
        Get
            Return _Value
        End Get
        Set(ByVal value As Libraries.ComboItem)
            _Value = value
            ' An item with a negative ID counts as no selection, so the box is emptied and the
            ' watermark can show. For example, an item with ID -1 gives an empty box just like
            ' Nothing.
            If _Value Is Nothing OrElse _Value.ID < 0 Then
                Me.txtData.Text = ""
            Else
                Me.txtData.Text = _Value.Text
            End If
        End Set
    End Property

    Private Sub btnActions_ItemClick(ByVal sender As Object, ByVal e As InnerControls.EllipsButtonItem) Handles btnActions.ItemClick
        ' Subscribers are notified before the value is cleared or a hook runs, so they still see
        ' the current Value.
        RaiseEvent OnAction(Me, e)
        If e.ButtonType = DialogButton.ButtonTypeEnum.Delete AndAlso Me.AutoDelete Then
            Value = Nothing
        ElseIf e.ButtonType = DialogButton.ButtonTypeEnum.Browse Then
            PerformBrowse()
        ElseIf e.ButtonType = DialogButton.ButtonTypeEnum.Delete Then
            PerformDelete()
        End If
    End Sub

    Public Overridable Sub PerformBrowse()

    End Sub

    Public Overridable Sub PerformDelete()

    End Sub

    Private Sub txtData_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtData.DoubleClick
        If Not AllowEdit Then Exit Sub
        Me.btnActions_ItemClick(sender, New InnerControls.EllipsButtonItem(DialogButton.ButtonTypeEnum.Browse, "", ""))
    End Sub

    Private Sub txtData_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtData.KeyDown
        If Not AllowEdit Then Exit Sub
        ' The Delete key clears the value directly, without raising OnAction and regardless of
        ' AutoDelete. Suppressing the key press stops the text box from also editing its own text.
        If e.KeyCode = Keys.Delete Then
            e.Handled = True
            e.SuppressKeyPress = True
            Value = Nothing
        ElseIf e.KeyCode = Keys.Enter Then
            e.Handled = True
            e.SuppressKeyPress = True
            Me.btnActions_ItemClick(sender, New InnerControls.EllipsButtonItem(DialogButton.ButtonTypeEnum.Browse, "", ""))
        End If
    End Sub
End Class
