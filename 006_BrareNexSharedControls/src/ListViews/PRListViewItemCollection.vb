Imports BrareNex.Common.Extensions
Namespace ListViews
    ''' <summary>
    ''' Items live in the UserData of grid rows. Row 0 is the header, so list index i is grid row i
    ''' + 1.
    ''' </summary>
    Public Class PRListViewItemCollection
        Implements IList(Of PRListViewItem)

        ''' <summary>
        ''' The owning list view; every item is stored in this view's grdData rows, so this
        ''' collection keeps no items of its own.
        ''' </summary>
        Private PRListView As PRListView

        ''' <summary>
        ''' Being Friend, only code in the same assembly can create the collection, and each one is
        ''' bound to the parent passed here.
        ''' </summary>
        Friend Sub New(ByVal Parent As PRListView)
            Me.PRListView = Parent
        End Sub

        ''' <summary>
        ''' Appends a grid row at the end, builds an item that knows both the view and that row, and
        ''' stores it in the row's UserData. IsBusy is raised while this happens and lowered
        ''' afterwards.
        ''' </summary>
        Public Function Add(ByVal ID As Object) As PRListViewItem
            Dim C1Row As C1.Win.C1FlexGrid.Row
            Dim Item As PRListViewItem

            PRListView.IsBusy = True

            C1Row = PRListView.grdData.Rows.Add
            C1Row.UserData = New PRListViewItem(PRListView, C1Row, ID)
            ' Reads back the object just stored in UserData, so the caller gets the same instance
            ' the grid row holds.
            Item = CType(C1Row.UserData, PRListViewItem)

            PRListView.IsBusy = False

            Return Item
        End Function
        Public Function Insert(ByVal index As Integer, ByVal ID As Object) As PRListViewItem
            Dim C1Row As C1.Win.C1FlexGrid.Row
            Dim Item As PRListViewItem

            PRListView.IsBusy = True

            ' The list index is shifted past the header. For example, index 0 inserts at grid row
            ' 1, which puts the new item ahead of the current first item.
            C1Row = PRListView.grdData.Rows.Insert(index + 1)
            C1Row.UserData = New PRListViewItem(PRListView, C1Row, ID)
            Item = CType(C1Row.UserData, PRListViewItem)

            PRListView.IsBusy = False

            Return Item
        End Function

        Public Sub RemoveAt(ByVal index As Integer) Implements IList(Of PRListViewItem).RemoveAt
            ' UserData is cleared before the row is removed, so the item no longer hangs off the
            ' grid row.
            PRListView.grdData.Rows.Item(index + 1).UserData = Nothing
            ' The same index + 1 shift applies here. For example, RemoveAt(2) removes grid row 3.
            PRListView.grdData.Rows.Remove(index + 1)
        End Sub

        Public Sub Clear() Implements ICollection(Of PRListViewItem).Clear
            Dim i As Integer

            ' Starts at 1 to skip the header row.
            For i = 1 To PRListView.grdData.Rows.Count - 1
                PRListView.grdData.Rows(i).UserData = Nothing
            Next

            ' Keeps only the header row.
            PRListView.grdData.Rows.Count = 1
        End Sub

        ''' <summary>
        ''' The header row is not counted. A list with no items has one grid row and reports 0.
        ''' </summary>
        Public ReadOnly Property Count() As Integer Implements ICollection(Of PRListViewItem).Count
            Get
                Return PRListView.grdData.Rows.Count - 1
            End Get
        End Property

        Default Public Overloads Property Item(ByVal index As Integer) As PRListViewItem Implements IList(Of PRListViewItem).Item
            Get
                ' Grid row index + 1 holds list item index, and the cast returns whatever object
                ' is in that row's UserData.
                Return CType(PRListView.grdData.Rows(index + 1).UserData, PRListViewItem)
            End Get
            Set(ByVal value As PRListViewItem)

            End Set
        End Property
        ''' <summary>
        ''' Scans items in order and returns the first match. The first character of Key is always
        ''' dropped, and the comparison is by number or by normalized text depending on the primary
        ''' key column's data type.
        ''' </summary>
        Default Public Overloads ReadOnly Property Item(ByVal Key As String) As PRListViewItem
            Get
                Dim ID As String
                Dim DataTypeIsNotString As Boolean

                ' An empty Key throws on Substring(1).
                ID = Key.Substring(1).Trim.ToLower 'Remove leading * and trim
                ' The primary key column's type is checked once, before the loop, and not for each
                ' row.
                DataTypeIsNotString = Not PRListView.PrimaryKeyColumn.DataType.IsString

                For i As Integer = 0 To Me.Count - 1
                    If DataTypeIsNotString Then
                        ' Val reads the leading number. For example, "*42x" gives 42 and "*abc"
                        ' gives 0. No match returns Nothing.
                        If Me(i).ID_AsInt = CInt(Val(ID)) Then Return Me(i)
                    Else
                        ' Only the key is trimmed and lowercased here, so a match relies on
                        ' ID_AsString(True) giving its value in the same form.
                        If Me(i).ID_AsString(True) = ID Then Return Me(i)
                    End If
                Next

                Return Nothing
            End Get
        End Property

        Public Overloads Function IndexOf(ByVal item As PRListViewItem) As Integer Implements IList(Of PRListViewItem).IndexOf
            ' Trusts the item's own row index and does not check that the item belongs to this
            ' list.
            Return item.Index
        End Function
        ''' <summary>
        ''' Items whose ID is Nothing are skipped. With duplicate IDs the lowest index is returned,
        ''' and -1 means no item matched.
        ''' </summary>
        Public Overloads Function IndexOf(ByVal ID As Integer) As Integer
            For i As Integer = 0 To Me.Count - 1
                If Me(i).ID IsNot Nothing AndAlso Me(i).ID_AsInt = ID Then Return i
            Next
            Return -1
        End Function
        ''' <summary>
        ''' Like the integer overload, this returns the first matching index, or -1 when nothing
        ''' matches.
        ''' </summary>
        Public Overloads Function IndexOf(ByVal Code As String) As Integer
            For i As Integer = 0 To Me.Count - 1
                ' Code is trimmed and lowercased to match ID_AsString(True). A Nothing Code
                ' throws.
                If Me(i).ID IsNot Nothing AndAlso Me(i).ID_AsString(True) = Code.Trim.ToLower Then Return i
            Next
            Return -1
        End Function

        ''' <summary>
        ''' Runs the same scan as IndexOf(Integer) but returns only whether a match was found.
        ''' </summary>
        Public Overloads Function Contains(ByVal ID As Integer) As Boolean
            For i As Integer = 0 To Me.Count - 1
                If Me(i).ID IsNot Nothing AndAlso Me(i).ID_AsInt = ID Then Return True
            Next
            Return False
        End Function
        ''' <summary>
        ''' An empty list returns False before Code is touched, so a Nothing Code throws only when
        ''' there is at least one item.
        ''' </summary>
        Public Overloads Function Contains(ByVal Code As String) As Boolean
            For i As Integer = 0 To Me.Count - 1
                If Me(i).ID IsNot Nothing AndAlso Me(i).ID_AsString(True) = Code.Trim.ToLower Then Return True
            Next
            Return False
        End Function

        ''' <summary>
        ''' Returns one entry per item in list order. Unlike the lookups, this does not skip items
        ''' whose ID is Nothing.
        ''' </summary>
        Public Function GetIDs_AsInteger() As System.Collections.Generic.List(Of Integer)
            Dim lstIDs As New System.Collections.Generic.List(Of Integer)
            For i As Integer = 0 To Me.Count - 1
                lstIDs.Add(CType(Me(i).ID_AsInt, Integer))
            Next
            Return lstIDs
        End Function
        Public Function GetIDs_AsShort() As System.Collections.Generic.List(Of Short)
            Dim lstIDs As New System.Collections.Generic.List(Of Short)
            For i As Integer = 0 To Me.Count - 1
                ' CType to Short throws OverflowException for IDs outside -32768..32767.
                lstIDs.Add(CType(Me(i).ID_AsInt, Short))
            Next
            Return lstIDs
        End Function
        ''' <summary>
        ''' Calls ID_AsString without the True argument that the lookups pass, so these strings are
        ''' not compared in the same form.
        ''' </summary>
        Public Function GetIDs_AsString() As System.Collections.Generic.List(Of String)
            Dim lstIDs As New System.Collections.Generic.List(Of String)
            For i As Integer = 0 To Me.Count - 1
                lstIDs.Add(Me(i).ID_AsString)
            Next
            Return lstIDs
        End Function

        Public Sub CopyTo(ByVal array() As PRListViewItem, ByVal arrayIndex As Integer) Implements ICollection(Of PRListViewItem).CopyTo
        End Sub


        ''' <summary>
        ''' The interface members here are Private, so they can be reached only through an
        ''' ICollection or IList reference. Direct callers use the Add, Insert and RemoveAt
        ''' overloads above, which take an ID or an index.
        ''' </summary>
        Private Sub Add1(ByVal item As PRListViewItem) Implements ICollection(Of PRListViewItem).Add
        End Sub

        Private Sub Insert1(ByVal index As Integer, ByVal item As PRListViewItem) Implements IList(Of PRListViewItem).Insert
        End Sub

        Private Function Remove1(ByVal item As PRListViewItem) As Boolean Implements ICollection(Of PRListViewItem).Remove
            Return False
        End Function

        Private Function Contains1(ByVal item As PRListViewItem) As Boolean Implements ICollection(Of PRListViewItem).Contains
            Return False
        End Function

        Public ReadOnly Property IsReadOnly() As Boolean Implements ICollection(Of PRListViewItem).IsReadOnly
            Get
                Return False
            End Get
        End Property


        ''' <summary>
        ''' The methods in this class walk items with Count and the index property rather than
        ''' through an enumerator.
        ''' </summary>
        Private Function GetEnumerator() As System.Collections.Generic.IEnumerator(Of PRListViewItem) Implements System.Collections.Generic.IEnumerable(Of PRListViewItem).GetEnumerator
            Return Nothing
        End Function

        Private Function GetEnumerator1() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            Return Nothing
        End Function
    End Class
End Namespace
