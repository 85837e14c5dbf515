' A composite control around the DotNetBar button btnItem that turns its Items collection into
' drop-down sub-items. Each sub-item carries its EllipsButtonItem, so a sub-item click raises
' ItemClick with that item, while a click on the main button raises Click. Sub-items are built
' only in EndInit, so EndInit must run after Items is filled, as designer code does for
' ISupportInitialize components.
Imports DevComponents.DotNetBar
Imports System.Collections.ObjectModel
Imports BrareNex.SharedControls.InnerControls

<System.ComponentModel.DefaultEvent("ItemClick")> _
Public Class EllipsButton
    Implements System.ComponentModel.ISupportInitialize
    Public Event Click(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event ItemClick(ByVal sender As Object, ByVal e As EllipsButtonItem)
    Public Sub New()
        InitializeComponent()
    End Sub
    Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit

    End Sub

    Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        ' Clearing first stops sub-items from piling up when EndInit runs more than once. The loop
        ' builds names such as "biSub_0", with captions from each item's ToString and 16-pixel
        ' icons from the DialogButton mapping.
        Me.btnItem.SubItems.Clear()
        For i As Integer = 0 To Items.Count - 1
            Dim MyItem As New ButtonItem("biSub_" & i.ToString.Trim, Items(i).ToString)
            MyItem.Image = BrareNex.SharedControls.DialogButton.GetButtonImage(Items(i).ButtonType, 16)
            MyItem.BeginGroup = Items(i).BeginGroup
            ' Storing the source item here lets Item_Clicked return it without searching Items.
            MyItem.CommandParameter = Items(i)
            Me.btnItem.SubItems.Add(MyItem)
            AddHandler MyItem.Click, AddressOf Item_Clicked
        Next
        ' With sub-items, the image sits right of the text; without them, it sits left with
        ' tighter spacing.
        If Me.btnItem.SubItems.Count > 0 Then
            Me.btnItem.Symbol = ""
            Me.btnItem.ImagePosition = DevComponents.DotNetBar.eImagePosition.Right
            Me.btnItem.ImageTextSpacing = -4
        Else
            Me.btnItem.Symbol = ""
            Me.btnItem.ImagePosition = DevComponents.DotNetBar.eImagePosition.Left
            Me.btnItem.ImageTextSpacing = -2
        End If
    End Sub

    Private Sub Item_Clicked(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim tmpItem As ButtonItem = DirectCast(sender, ButtonItem)
        RaiseEvent ItemClick(Me, DirectCast(tmpItem.CommandParameter, EllipsButtonItem))
    End Sub

    Private Sub btnItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnItem.Click
        RaiseEvent Click(Me, e)
    End Sub
    Private _Items As Collection(Of EllipsButtonItem) = New Collection(Of EllipsButtonItem)
    ''' <summary>
    ''' Content visibility makes the designer serialize the items inside the collection rather than
    ''' the collection itself, which is read-only.
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)> _
    Public ReadOnly Property Items() As Collection(Of EllipsButtonItem)
        Get
            Return Me._Items
        End Get
    End Property
End Class
