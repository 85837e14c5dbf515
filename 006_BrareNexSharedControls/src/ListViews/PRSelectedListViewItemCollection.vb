' Presents the selected items of a PRListView as a list by reading its grdData grid on each call:
' from the grid's selected rows in multi-select mode, and otherwise from the single current row.
' Each item is the row's UserData, and the ID helpers walk Count and Item to gather the IDs as
' integers, shorts or strings.
Namespace ListViews
Public Class PRSelectedListViewItemCollection
    Implements IList(Of PRListViewItem)

    Private PRListView As PRListView

    Friend Sub New(ByVal Parent As PRListView)
        PRListView = Parent
    End Sub

    'Methods that  need to be implemented from the IList(Of T) interface
    Public Sub Clear() Implements ICollection(Of PRListViewItem).Clear
        ' Saves the current row so it can be restored after the grid is moved to row 1.
        Dim currentRow As Integer = PRListView.grdData.Row
        PRListView.grdData.Row = 1
        PRListView.grdData.Row = currentRow
    End Sub

    'This is really just a wrapper for the PRListView's grdData Selection object
    Public ReadOnly Property Count() As Integer Implements ICollection(Of PRListViewItem).Count
        Get
            If PRListView.MultiSelect Then
                Return PRListView.grdData.Rows.Selected.Count
            Else
                ' In single-select mode any current row above zero counts as one selected item.
                ' For example, Row = 3 gives 1 and Row = 0 gives 0.
                If PRListView.grdData.Row > 0 Then Return 1 Else Return 0
            End If
        End Get
    End Property

    'Methods that  need to be implemented from the IList(Of T) interface
    Default Public Property Item(ByVal index As Integer) As PRListViewItem Implements IList(Of PRListViewItem).Item
        Get
            If PRListView.MultiSelect Then
                ' Index runs from 0 to Count - 1 over the selected rows, and each row's UserData
                ' holds its PRListViewItem.
                Dim X As PRListViewItem = PRListView.grdData.Rows.Selected(index).UserData
                Return X
            Else
                If PRListView.grdData.Row > 0 Then
                    ' Single-select ignores index and returns the current row's item, so every
                    ' index gives the same item.
                    Dim X As PRListViewItem = PRListView.grdData.Rows(PRListView.grdData.Row).UserData
                    Return X
                Else : Return Nothing
                End If
            End If
        End Get
        Set(ByVal value As PRListViewItem)
        End Set
    End Property

    Public Function GetIDs_AsInteger() As List(Of Integer)
        Dim L As New List(Of Integer)
        ' Loops over Count and Item, so in single-select mode this yields at most one ID.
        For X As Integer = 0 To Me.Count - 1
            L.Add(Me.Item(X).ID_AsInt)
        Next
        Return L
    End Function

    Public Function GetIDs_AsShort() As List(Of Int16)
        Dim L As New List(Of Int16)
        For X As Integer = 0 To Me.Count - 1
            ' ID_AsInt is converted to Int16 when added, so it must fit the Int16 range.
            L.Add(Me.Item(X).ID_AsInt)
        Next
        Return L
    End Function

    Public Function GetIDs_AsString() As List(Of String)
        Dim L As New List(Of String)
        For X As Integer = 0 To Me.Count - 1
            ' Uses ID instead of ID_AsInt and keeps the same order as the other two helpers.
            L.Add(Me.Item(X).ID())
        Next
        Return L
    End Function

    Private Sub RemoveAt(ByVal index As Integer) Implements IList(Of PRListViewItem).RemoveAt
    End Sub

    Public Sub CopyTo(ByVal array() As PRListViewItem, ByVal arrayIndex As Integer) Implements ICollection(Of PRListViewItem).CopyTo
    End Sub

    Private Sub Add(ByVal item As PRListViewItem) Implements ICollection(Of PRListViewItem).Add
    End Sub

    Private Sub Insert(ByVal index As Integer, ByVal item As PRListViewItem) Implements IList(Of PRListViewItem).Insert
    End Sub

    Private Function Remove(ByVal item As PRListViewItem) As Boolean Implements ICollection(Of PRListViewItem).Remove
    End Function

    Private Function IndexOf(ByVal item As PRListViewItem) As Integer Implements IList(Of PRListViewItem).IndexOf
    End Function

    Private Function Contains(ByVal item As PRListViewItem) As Boolean Implements ICollection(Of PRListViewItem).Contains
    End Function

    Public ReadOnly Property IsReadOnly() As Boolean Implements ICollection(Of PRListViewItem).IsReadOnly
        Get
            Return False
        End Get
    End Property

    Private Function GetEnumerator() As System.Collections.Generic.IEnumerator(Of PRListViewItem) Implements System.Collections.Generic.IEnumerable(Of PRListViewItem).GetEnumerator
    End Function

    Private Function GetEnumerator1() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
    End Function

End Class
End Namespace
