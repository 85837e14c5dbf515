' Wraps one grid row of a PRListView as a list item. Grid column 0 holds the row's ID. Grid rows
' and columns are offset by one from the item's Index and the collection's column indexes, so each
' cell accessor adds 1 before building a PRListViewItemCell. Populate fills the ID and every named
' column from a DataRow and records failures in Exception instead of throwing. The nested cell
' class reads and writes one grid cell's data and style, and it stores DBNull as a
' CellDisplayValue carrying the column's null text.
Imports BrareNex.Common.Extensions
Namespace ListViews
    Public Class PRListViewItem
        ''' <summary>
        ''' Owning list view: its PrimaryKeyColumn decides how the ID is typed, and its Columns
        ''' resolve column names.
        ''' </summary>
        Private PRListView As PRListView
        ''' <summary>
        ''' Index is read from this row on each call, so it reflects the row's current position.
        ''' </summary>
        Private C1Row As C1.Win.C1FlexGrid.Row
        Private _Tag As Object = Nothing
        Private _DataRow As DataRow = Nothing
        Private _ItemObject As Object = Nothing
        ''' <summary>
        ''' Last exception caught by Populate. A later failure overwrites an earlier one, and a
        ''' successful call does not reset it.
        ''' </summary>
        Private _Exception As Exception = Nothing

        Private Sub New()
        End Sub

        Friend Sub New(ByVal mParent As PRListView, ByRef Row As C1.Win.C1FlexGrid.Row)
            Me.New()
            PRListView = mParent
            C1Row = Row
        End Sub

        ''' <summary>
        ''' Writes the ID through the ID setter, so the parent's PrimaryKeyColumn must already be
        ''' set.
        ''' </summary>
        Friend Sub New(ByVal mParent As PRListView, ByRef Row As C1.Win.C1FlexGrid.Row, ByVal ID As Object)
            Me.New()
            PRListView = mParent
            C1Row = Row
            Me.ID = ID
        End Sub

        ''' <summary>
        ''' Grid row 1 is item 0, so grid row 5 gives Index 4.
        ''' </summary>
        Public ReadOnly Property Index() As Integer
            Get
                Return C1Row.Index - 1
            End Get
        End Property

        Public Property ID() As Object
            Get
                ' Text keys (VarChar, NVarChar, Char, NChar and the like) are handled as strings. Every
                ' other key type is read and written as Integer.
                If PRListView.PrimaryKeyColumn.DataType.IsString Then
                    Return ID_AsString
                Else
                    Return ID_AsInt
                End If
            End Get
            Set(ByVal Value As Object)
                ' A non-string key is converted with CType, so a value that cannot become an
                ' Integer throws here; Populate catches that.
                If PRListView.PrimaryKeyColumn.DataType.IsString Then
                    C1Row.Item(0) = Value.ToString
                Else
                    C1Row.Item(0) = CType(Value, Integer)
                End If
            End Set
        End Property
        ''' <summary>
        ''' Throws if cell 0 holds something that cannot be converted to Integer.
        ''' </summary>
        Public ReadOnly Property ID_AsInt() As Integer
            Get
                Return CType(C1Row.Item(0), Integer)
            End Get
        End Property
        ''' <summary>
        ''' With ConvertForMatching the ID is lower-cased and trimmed the same way as column-name
        ''' lookups, so " AB1 " becomes "ab1".
        ''' </summary>
        Public ReadOnly Property ID_AsString(Optional ByVal ConvertForMatching As Boolean = False) As String
            Get
                Dim ID_As_String As String
                ID_As_String = C1Row.Item(0).ToString
                If ConvertForMatching = True Then
                    ID_As_String = ID_As_String.ToLower.Trim
                End If
                Return ID_As_String
            End Get
        End Property

        ''' <summary>
        ''' Checks the index against the column count, then addresses grid cell (Index + 1, Idx +
        ''' 1).
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal Idx As Integer) As PRListViewItemCell
            Get
                If Idx < 0 Or Idx > PRListView.Columns.Count - 1 Then Throw New IndexOutOfRangeException
                Return New PRListViewItemCell(PRListView, Index + 1, Idx + 1)
            End Get
        End Property
        ''' <summary>
        ''' Matches FieldName or Key (GetItemIndex mode 0); ItemByFieldName and ItemByKey restrict
        ''' the match with modes 1 and 2.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal FieldNameOrKey As String) As PRListViewItemCell
            Get
                Dim ColIdx As Integer = PRListView.Columns.GetItemIndex(FieldNameOrKey)
                If ColIdx < 0 Then Throw New IndexOutOfRangeException
                Return New PRListViewItemCell(PRListView, Index + 1, ColIdx + 1)
            End Get
        End Property
        Public ReadOnly Property ItemByFieldName(ByVal FieldName As String) As PRListViewItemCell
            Get
                Dim ColIdx As Integer = PRListView.Columns.GetItemIndex(FieldName, 1)
                If ColIdx < 0 Then Throw New IndexOutOfRangeException
                Return New PRListViewItemCell(PRListView, Index + 1, ColIdx + 1)
            End Get
        End Property
        Public ReadOnly Property ItemByKey(ByVal Key As String) As PRListViewItemCell
            Get
                Dim ColIdx As Integer = PRListView.Columns.GetItemIndex(Key, 2)
                If ColIdx < 0 Then Throw New IndexOutOfRangeException
                Return New PRListViewItemCell(PRListView, Index + 1, ColIdx + 1)
            End Get
        End Property

        Public Property Selected() As Boolean
            Get
                Return C1Row.Selected
            End Get
            Set(ByVal Value As Boolean)
                C1Row.Selected = Value
            End Set
        End Property
        ''' <summary>
        ''' The getter returns the colour as displayed; the setter writes the row's own style
        ''' through StyleNew. Forecolor works the same way.
        ''' </summary>
        Public Property BackColor() As Color
            Get
                Return C1Row.StyleDisplay.BackColor
            End Get
            Set(ByVal Value As Color)
                C1Row.StyleNew.BackColor = Value
            End Set
        End Property
        Public Property Forecolor() As Color
            Get
                Return C1Row.StyleDisplay.ForeColor
            End Get
            Set(ByVal Value As Color)
                C1Row.StyleNew.ForeColor = Value
            End Set
        End Property
        Public Property Visible() As Boolean
            Get
                Return C1Row.Visible
            End Get
            Set(ByVal Value As Boolean)
                C1Row.Visible = Value
            End Set
        End Property
        ''' <summary>
        ''' Looks up a grid style by the enum member's name, so the grid is expected to have a style
        ''' with that name.
        ''' </summary>
        Public Sub SetStyle(ByVal Style As ElementStyleEnum)
            C1Row.Style = C1Row.Grid.Styles.Item(Style.ToString)
        End Sub

        Public Property Tag() As Object
            Get
                Return _Tag
            End Get
            Set(ByVal Value As Object)
                _Tag = Value
            End Set
        End Property
        Public Property DataRow() As DataRow
            Get
                Return _DataRow
            End Get
            Set(ByVal Value As DataRow)
                _DataRow = Value
            End Set
        End Property
        Public Property ItemObject() As Object
            Get
                Return _ItemObject
            End Get
            Set(ByVal Value As Object)
                _ItemObject = Value
            End Set
        End Property
        Public ReadOnly Property [Exception]() As Exception
            Get
                Return _Exception
            End Get
        End Property

        ''' <summary>
        ''' Passes an empty ignore list, so every column with a FieldName is filled.
        ''' </summary>
        Public Sub Populate(ByVal Row As DataRow, Optional ByVal StoreDataRow As Boolean = False)
            Populate(Row, StoreDataRow, New List(Of String))
        End Sub
        ''' <summary>
        ''' Sets the ID first, then tries each column separately, so one missing or bad field does
        ''' not stop the rest. IgnoreColumns is compared with lower-cased field names, so its
        ''' entries must be lower case. Columns with no FieldName are skipped. The row is stored
        ''' only when StoreDataRow is True; otherwise _DataRow is left as it was.
        ''' </summary>
        Friend Sub Populate(ByVal Row As DataRow, ByVal StoreDataRow As Boolean, ByVal IgnoreColumns As List(Of String))
            Dim i As Integer

            If PRListView.PrimaryKeyColumn.FieldName <> "" Then
                Try
                    ID = Row.Item(PRListView.PrimaryKeyColumn.FieldName)
                Catch ex As Exception
                    _Exception = ex
                End Try
            End If

            For i = 0 To PRListView.Columns.Count - 1
                Try
                    If PRListView.Columns(i).FieldName <> "" Then
                        If Not IgnoreColumns.Contains(PRListView.Columns(i).FieldName.ToLower()) Then
                            ' Goes through the cell's Value setter, which turns DBNull into a
                            ' CellDisplayValue.
                            Item(i).Value() = Row.Item(PRListView.Columns(i).FieldName)
                        End If
                    End If
                Catch ex As Exception
                    _Exception = ex
                End Try
            Next

            If StoreDataRow = True Then _DataRow = Row

        End Sub

        ''' <summary>
        ''' Stops at the first non-fixed row, so with one fixed row an item at grid row 1 stays put.
        ''' MoveDown likewise stops at the last grid row.
        ''' </summary>
        Public Sub MoveUp()
            If C1Row.Index > C1Row.Grid.Rows.Fixed Then
                C1Row.Move(C1Row.Index - 1)
            End If
        End Sub
        Public Sub MoveDown()
            If C1Row.Index < C1Row.Grid.Rows.Count - 1 Then
                C1Row.Move(C1Row.Index + 1)
            End If
        End Sub
        ''' <summary>
        ''' Takes an item index, so the target is grid row Index + 1; no range check is made here.
        ''' </summary>
        Public Sub MoveTo(ByVal Index As Integer)
            C1Row.Move(Index + 1)
        End Sub

        ''' <summary>
        ''' Holds grid coordinates that are already shifted by one, not a reference to the row. Each
        ''' access reads the grid at that position, so after a row moves the cell refers to
        ''' whichever row now sits there.
        ''' </summary>
        Public Class PRListViewItemCell
            Private _Grid As C1.Win.C1FlexGrid.C1FlexGrid
            Private _Row As Integer
            Private _Col As Integer
            Private PRListView As PRListView

            Friend Sub New(ByVal mPRListView As PRListView, ByVal mRow As Integer, ByVal mCol As Integer)
                PRListView = mPRListView
                _Grid = PRListView.grdData
                _Row = mRow
                _Col = mCol
            End Sub

            Public ReadOnly Property Row() As Integer
                Get
                    Return _Row
                End Get
            End Property
            Public ReadOnly Property Col() As Integer
                Get
                    Return _Col
                End Get
            End Property

            Public Property BackColor() As Color
                Get
                    Return _Grid.GetCellStyleDisplay(_Row, _Col).BackColor
                End Get
                Set(ByVal Value As Color)
                    _Grid.GetCellRange(_Row, _Col).StyleNew.BackColor = Value
                End Set
            End Property
            ''' <summary>
            ''' Prefers the cell's own style and falls back to the displayed style when the cell has
            ''' none.
            ''' </summary>
            Public Property ForeColor() As Color
                Get
                    Dim Style As C1.Win.C1FlexGrid.CellStyle
                    Style = _Grid.GetCellStyle(_Row, _Col)
                    If Style Is Nothing Then Style = _Grid.GetCellStyleDisplay(_Row, _Col)
                    Return Style.ForeColor
                End Get
                Set(ByVal Value As Color)
                    _Grid.GetCellRange(_Row, _Col).StyleNew.ForeColor = Value
                End Set
            End Property
            Public Sub SetStyle(ByVal Style As ElementStyleEnum)
                _Grid.SetCellStyle(Row, Col, Style.ToString)
            End Sub
            Public Property BorderColor() As Color
                Get
                    Return _Grid.GetCellStyleDisplay(_Row, _Col).Border.Color
                End Get
                Set(ByVal Value As Color)
                    _Grid.GetCellRange(_Row, _Col).StyleNew.Border.Color = Value
                End Set
            End Property

            ''' <summary>
            ''' The getter returns the raw grid data, which for a null cell is the CellDisplayValue
            ''' stored by the setter rather than DBNull.
            ''' </summary>
            Public Property Value() As Object
                Get
                    Return _Grid.GetData(_Row, _Col)
                End Get
                Set(ByVal Value As Object)
                    ' DBNull is wrapped with the column's NullValueText, and _Col - 1 turns the
                    ' grid column back into a collection index. Nothing is not DBNull, so it is
                    ' stored unchanged.
                    If IsDBNull(Value) = False Then
                        _Grid.SetData(_Row, _Col, Value)
                    Else
                        _Grid.SetData(_Row, _Col, New CellDisplayValue(Value, PRListView.Columns(_Col - 1).NullValueText))
                    End If
                End Set
            End Property
            Public ReadOnly Property DisplayValue() As String
                Get
                    Return _Grid.GetDataDisplay(_Row, _Col)
                End Get
            End Property

            Public Property Font() As System.Drawing.Font
                Get
                    Return _Grid.GetCellStyleDisplay(_Row, _Col).Font
                End Get
                Set(ByVal Value As System.Drawing.Font)
                    _Grid.GetCellRange(_Row, _Col).StyleNew.Font = Value
                End Set
            End Property

            ''' <summary>
            ''' Keeps the original DBNull in Value while ToString returns the null text.
            ''' </summary>
            Public Class CellDisplayValue
                Public Text As String
                Public Value As Object
                Sub New(ByVal mValue As Object, ByVal mText As String)
                    Value = mValue
                    Text = mText
                End Sub
                Public Overrides Function ToString() As String
                    Return Text
                End Function
            End Class
        End Class

    End Class
End Namespace
