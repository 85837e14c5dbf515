' Presents the owning PRListView's grid columns as a list of PRListViewColumn objects and keeps no
' separate storage. Each column object lives in the UserData of its grid column. Grid column 0 is
' reserved (PRListViewItem keeps the row ID there), so collection index i maps to grid column i +
' 1, and Count, Fixed and Frozen are shifted by one. Add, Insert and the Item setter create or
' reuse a grid column, clone a column object that is already bound to another grid column, and
' then bind the result. Name lookups match FieldName or Key, ignoring case and surrounding spaces.
Namespace ListViews
    Public Class PRListViewColumnCollection
        Inherits CollectionBase

        ''' <summary>
        ''' Owning list view; every member works through its grdData grid.
        ''' </summary>
        Private _Parent As PRListView

        Friend Sub New(ByVal Creator As PRListView)
            _Parent = Creator
        End Sub

        Public ReadOnly Property PRListView() As PRListView
            Get
                Return _Parent
            End Get
        End Property

        ''' <summary>
        ''' Shadows CollectionBase.Count, so the number comes from the grid rather than the base
        ''' class's inner list. An empty list leaves only the reserved grid column, which gives 0.
        ''' </summary>
        Public Shadows ReadOnly Property Count() As Integer
            Get
                Return PRListView.grdData.Cols.Count - 1
            End Get
        End Property

        ''' <summary>
        ''' Index 0 reads grid column 1.
        ''' </summary>
        Default Public Property Item(ByVal Index As Integer) As PRListViewColumn
            Get
                Return CType(_Parent.grdData.Cols(Index + 1).UserData, PRListViewColumn)
            End Get
            Set(ByVal Value As PRListViewColumn)
                ' A value bound to a different grid column is cloned first. The previous occupant
                ' is detached so it stops writing to this grid column, then the new value is
                ' bound, which pushes its settings onto the grid column. Assigning Nothing clears
                ' UserData and leaves the grid column without a column object.
                Dim C1Col As C1.Win.C1FlexGrid.Column = _Parent.grdData.Cols(Index + 1)
                If Value IsNot Nothing AndAlso Value.C1Col IsNot Nothing AndAlso Value.C1Col IsNot C1Col Then
                    Value = CType(Value.Clone, PRListViewColumn)
                End If
                If C1Col.UserData IsNot Nothing AndAlso C1Col.UserData IsNot Value Then CType(C1Col.UserData, PRListViewColumn).C1Col = Nothing
                C1Col.UserData = Value
                If Value IsNot Nothing Then Value.C1Col = C1Col
            End Set
        End Property
        ''' <summary>
        ''' Name-based access throws IndexOutOfRangeException when neither a FieldName nor a Key
        ''' matches, rather than returning Nothing.
        ''' </summary>
        Default Public Property Item(ByVal FieldNameOrKey As String) As PRListViewColumn
            Get
                Dim intSI As Integer

                intSI = GetItemIndex(FieldNameOrKey)
                If intSI = -1 Then Throw New IndexOutOfRangeException
                Return Item(intSI)
            End Get
            Set(ByVal Value As PRListViewColumn)
                Dim intSI As Integer

                intSI = GetItemIndex(FieldNameOrKey)
                If intSI = -1 Then Throw New IndexOutOfRangeException
                Item(intSI) = Value
            End Set
        End Property


        ''' <summary>
        ''' Scans the columns in order and returns the first match, so with duplicate names the
        ''' lowest index wins. Both sides are lower-cased and trimmed, so " Name " matches the field
        ''' name "name". InField values other than 0–2 match nothing and return -1. strItem must not
        ''' be Nothing, because it is lower-cased first.
        ''' </summary>
        Friend Function GetItemIndex(ByVal strItem As String, Optional ByVal InField As Byte = 0) As Integer
            'Returns -1 if no item found
            'InField: 0=Both FieldName and Key
            '         1=FieldName only
            '         2=Key only
            Dim i As Integer

            strItem = strItem.ToLower.Trim

            For i = 0 To Count - 1
                If InField = 0 Then
                    If Item(i).FieldName.ToLower.Trim = strItem OrElse Item(i).Key.ToLower.Trim = strItem Then
                        Return i
                    End If
                ElseIf InField = 1 Then
                    If Item(i).FieldName.ToLower.Trim = strItem Then Return i
                ElseIf InField = 2 Then
                    If Item(i).Key.ToLower.Trim = strItem Then Return i
                End If
            Next
            Return -1
        End Function

        Public Function IndexOf(ByVal FieldName As String) As Integer
            Return GetItemIndex(FieldName)
        End Function

        Public Function Contains(ByVal FieldName As String) As Boolean
            Return GetItemIndex(FieldName) >= 0
        End Function

        ''' <summary>
        ''' Converts between the list's count and the grid's count, which includes the reserved
        ''' column: setting Fixed to 2 sets the grid's Cols.Fixed to 3. Negative values are ignored,
        ''' and Frozen follows the same rule.
        ''' </summary>
        Public Shadows Property Fixed() As Integer 'Note: .Cols.Fixed is not 0 based.
            Get
                Return _Parent.grdData.Cols.Fixed - 1
            End Get
            Set(ByVal Value As Integer)
                If Value >= 0 Then
                    _Parent.grdData.Cols.Fixed = Value + 1
                End If
            End Set
        End Property

        Public Shadows Property Frozen() As Integer 'Note: .Cols.Frozen is not 0 based.
            Get
                Return _Parent.grdData.Cols.Frozen - 1
            End Get
            Set(ByVal Value As Integer)
                If Value >= 0 Then
                    _Parent.grdData.Cols.Frozen = Value + 1
                End If
            End Set
        End Property

        ''' <summary>
        ''' Appends a grid column. An unbound item is attached as it is, so the caller's object
        ''' becomes the live column. An item already bound is cloned, and the clone is what gets
        ''' attached and returned.
        ''' </summary>
        Public Overloads Function Add(ByVal itmX As PRListViewColumn, ByVal AddCopyOnly As Boolean) As PRListViewColumn
            Dim C1Col As C1.Win.C1FlexGrid.Column
            Dim col As PRListViewColumn

            C1Col = _Parent.grdData.Cols.Add
            col = CType(IIf(itmX.C1Col Is Nothing, itmX, itmX.Clone), PRListViewColumn)
            C1Col.UserData = col
            col.C1Col = C1Col

            Return col
        End Function

        ''' <summary>
        ''' The new column is unbound, so Add attaches this same object, and it is the one returned.
        ''' </summary>
        Public Overloads Function Add(ByVal mText As String, Optional ByVal mFieldName As String = "", Optional ByVal mDataType As Data.SqlDbType = SqlDbType.VarChar, Optional ByVal mWidth As Integer = 100) As PRListViewColumn
            Dim col As New PRListViewColumn(mText, mFieldName, mDataType, mWidth)
            Add(col)
            Return col
        End Function
        Public Overloads Sub Add(ByVal item As PRListViewColumn)
            Add(item, True)
        End Sub

        ''' <summary>
        ''' Grid position index + 1 keeps the reserved column first: Insert(0, ...) places the new
        ''' column at grid column 1, ahead of the existing columns. Clones bound items the same way
        ''' Add does.
        ''' </summary>
        Public Overloads Function Insert(ByVal index As Integer, ByVal itmX As PRListViewColumn, ByVal AddCopyOnly As Boolean) As PRListViewColumn
            Dim C1Col As C1.Win.C1FlexGrid.Column
            Dim col As PRListViewColumn

            C1Col = _Parent.grdData.Cols.Insert(index + 1)
            col = CType(IIf(itmX.C1Col Is Nothing, itmX, itmX.Clone), PRListViewColumn)
            C1Col.UserData = col
            col.C1Col = C1Col

            Return col
        End Function
        Public Overloads Sub Insert(ByVal index As Integer, ByVal item As PRListViewColumn)
            Insert(index, item, True)
        End Sub

        ''' <summary>
        ''' Shrinks the grid to the reserved first column, which drops every list column.
        ''' </summary>
        Public Shadows Sub Clear()
            PRListView.grdData.Cols.Count = 1
        End Sub

        Public Shadows Sub RemoveAt(ByVal Index As Integer)
            _Parent.grdData.Cols.Remove(Index + 1)
        End Sub

        ''' <summary>
        ''' These CollectionBase hooks forward inserts, clears, removals and replacements made
        ''' through the base list interface to the grid-based members, so the grid remains where the
        ''' columns live.
        ''' </summary>
        Protected Overrides Sub OnInsert(ByVal index As Integer, ByVal value As Object)
            Insert(index, CType(value, PRListViewColumn), False)
        End Sub

        Protected Overrides Sub OnInsertComplete(ByVal index As Integer, ByVal value As Object)
            'do nothing
        End Sub

        Protected Overrides Sub OnClear()
            Clear()
        End Sub

        Protected Overrides Sub OnClearComplete()
            'do nothing
        End Sub

        Protected Overrides Sub OnRemove(ByVal index As Integer, ByVal value As Object)
            RemoveAt(index)
        End Sub

        Protected Overrides Sub OnRemoveComplete(ByVal index As Integer, ByVal value As Object)
            'do nothing
        End Sub

        Protected Overrides Sub OnSet(ByVal index As Integer, ByVal oldValue As Object, ByVal newValue As Object)
            ' Replaces the UserData and binds the new column object to the grid column.
            Item(index) = CType(newValue, PRListViewColumn)
        End Sub

        Protected Overrides Sub OnSetComplete(ByVal index As Integer, ByVal oldValue As Object, ByVal newValue As Object)
            'Do nothing
        End Sub

    End Class
End Namespace
