' Holds the settings for filling a PRListView from a DataTable, along with the per-item data
' passed to populate events. Every options constructor starts from the defaults in Clear and then
' overrides the table, the progress bar and the flags. Whenever a clear-first choice is given,
' existence checking is set to its opposite, so appending to a list checks for items already
' present.
Namespace ListViews
Public Class PRListViewPopulateOptions

    Public DataTable As DataTable
    Public ClearFirst As Boolean
    Public RaiseEventsAfterEachItem As Boolean
    Public BreakOnError As Boolean
    Public ProgressBar As Object
    Public StoreDataRow As Boolean
    Public AutoSizeColumns As Boolean
    Public CheckForExistingItems As Boolean

    ''' <summary>
    ''' By default the list is cleared first and columns are auto-sized, with all other flags off
    ''' and no table or progress bar.
    ''' </summary>
    Private Sub Clear()
        Me.DataTable = Nothing
        ClearFirst = True
        CheckForExistingItems = False
        RaiseEventsAfterEachItem = False
        BreakOnError = False
        ProgressBar = Nothing
        StoreDataRow = False
        AutoSizeColumns = True
    End Sub
    Sub New()
        Clear()
    End Sub
    Sub New(ByVal Tbl As DataTable, Optional ByVal mClearFirst As Boolean = True)
        Clear()
        Me.DataTable = Tbl
        ClearFirst = mClearFirst
        CheckForExistingItems = Not mClearFirst
    End Sub
    Sub New(ByVal Tbl As DataTable, ByVal Pbr As Object, Optional ByVal mClearFirst As Boolean = True)
        Me.New(Tbl, mClearFirst)
        Me.ProgressBar = Pbr
    End Sub
    Sub New(ByVal Pbr As Object, Optional ByVal mClearFirst As Boolean = True)
        Clear()
        Me.ProgressBar = Pbr
        ClearFirst = mClearFirst
        CheckForExistingItems = Not mClearFirst
    End Sub
    Sub New(ByVal Tbl As DataTable, ByVal mClearFirst As Boolean, ByVal mStoreRow As Boolean, _
                            ByVal mRaiseEvents As Boolean, ByVal mBreakOnError As Boolean)
        Me.New(Tbl, mClearFirst)
        ' Repeats what the chained constructor already set, so the three flags after it are the
        ' only new settings.
        CheckForExistingItems = Not mClearFirst
        StoreDataRow = mStoreRow
        RaiseEventsAfterEachItem = mRaiseEvents
        BreakOnError = mBreakOnError
    End Sub
End Class

Public Class PopulateEventArgs : Inherits EventArgs

    Public ListViewItem As PRListViewItem
    Public DataRow As DataRow
    Public Index As Integer
    Public RowCount As Integer

    Public Sub New(ByRef itmX As PRListViewItem, ByRef Row As DataRow, ByVal CurrentIdx As Integer, ByVal RecCount As Integer)
        MyBase.New()
        ListViewItem = itmX
        DataRow = Row
        Index = CurrentIdx
        RowCount = RecCount
    End Sub

End Class
End Namespace
