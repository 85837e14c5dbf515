' A list-view control built on the C1FlexGrid `grdData`. Row 0 is the header, and `Cols(0)` holds
' the hidden primary-key column. Each grid column's `UserData` carries a `PRListViewColumn`, and
' each data row's `UserData` carries a `PRListViewItem`; item index i sits on grid row i + 1.
' `Populate` fills rows from a DataTable inside a batch update: `BeginBatchUpdate` grows the grid
' and creates the item objects, `Populate` fills them, and `EndBatchUpdate` releases redraw and
' clears `IsBusy`, which suppresses selection and activation events in between. The control also
' re-raises grid events with itself as sender, exports to Excel, filters rows, offers a header
' context menu for sizes, and applies custom renderer themes.
Imports System.ComponentModel
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1FlexGrid.Util.BaseControls
Imports Syncfusion
Imports BrareNex

Namespace ListViews

''' <summary>
''' Visual Studio wires the ItemActivated event when a developer double-clicks this control in the
''' designer.
''' </summary>
<System.ComponentModel.DefaultEvent("ItemActivated")>
Public Class PRListView

    ''' <summary>
    ''' The order of steps matters: column objects are attached to grid columns 1 and up before the
    ''' collections are built, and column 0 then receives the hidden key column through the `_PK`
    ''' setter.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        'allow Enter With Filters
        grdData.KeyActionEnter = KeyActionEnum.None

        ' Add any initialization after the InitializeComponent() call.
        grdData.AllowEditing = False

        ' ListBox mode is the state that MultiSelect reports as True, so the control starts out
        ' multi-select.
        grdData.SelectionMode = SelectionModeEnum.ListBox
        grdData.AutoSearch = AutoSearchEnum.FromCursor
        grdData.FocusRect = FocusRectEnum.None
        grdData.ShowErrors = True
        ' Going through the VisualStyle property, not the grid, installs the BrareNexBlue custom
        ' renderer and resets the highlight fore color.
        VisualStyle = VisualStyleEnum.BrareNexBlue

        grdData.Rows(0).Height = 22

        ' Init rest of columns
        For n = 1 To grdData.Cols.Count - 1
            ' Every non-key column starts with an empty column object in `UserData`;
            ' `SaveToExcelIO` later reads `UserData` back to detect date columns.
            grdData.Cols(n).UserData = New PRListViewColumn
        Next

        _Columns = New PRListViewColumnCollection(Me)
        ' Columns are cleared straight after creation, so the control starts with no user columns;
        ' `CloneFromSelection` likewise clears them before adding copies.
        _Columns.Clear()

        ' The key column is hidden, typed as Int, and has no field name until a caller sets
        ' `PrimaryKeyColumn.FieldName`. `Populate`'s existing-item lookup and `GetModel` read that
        ' name.
        _PK = New PRListViewColumn(grdData.Cols(0)) With {.Visible = False, .DataType = System.Data.SqlDbType.Int, .FieldName = ""}

        _Items = New PRListViewItemCollection(Me)
        _Items.Clear()

        _SelectedItems = New PRSelectedListViewItemCollection(Me)
        ' Seeds the context-menu row-height box with the grid's default row size;
        ' `txtRowHeight_KeyDown` falls back to the same value.
        txtRowHeight.Text = grdData.Rows.DefaultSize.ToString.Trim
    End Sub

    ''' <summary>
    ''' The key column is stored in `grdData.Cols(0).UserData`, not in a field, so
    ''' `PrimaryKeyColumn` always returns whatever object that grid column currently carries.
    ''' </summary>
    Private Property _PK() As PRListViewColumn
        Get
            Return grdData.Cols(0).UserData
        End Get
        Set(ByVal value As PRListViewColumn)
            grdData.Cols(0).UserData = value
        End Set
    End Property
    ''' <summary>
    ''' Raised once per filled item, only when `RaiseEventsAfterEachItem` is set.
    ''' </summary>
    Public Event LoadedRowFromTable(ByRef sender As PRListView, ByRef e As PopulateEventArgs)
    Public Event ItemActivated(ByRef sender As PRListView, ByRef Item As PRListViewItem)
    ''' <summary>
    ''' Raised instead of ItemActivated when Enter is pressed with more than one item selected.
    ''' </summary>
    Public Event ItemsActivated(ByRef sender As PRListView)
    Public Event SelectionChanged(ByRef sender As PRListView)
    ''' <summary>
    ''' `AllowColumnSorting` passes these values to and from the grid's AllowSorting by number, so
    ''' their order must match the grid's sorting enum.
    ''' </summary>
    Public Enum ColumnSortingEnum
        None
        SingleColumn
        MultiColumn
    End Enum
    ''' <summary>
    ''' Batch updates set `IsBusy`, so populating or resizing the grid does not fire
    ''' SelectionChanged once per row.
    ''' </summary>
    Private Sub grdData_AfterSelChange(sender As Object, e As RangeEventArgs) Handles grdData.AfterSelChange
        If Not IsBusy Then RaiseEvent SelectionChanged(Me)
    End Sub
    ''' <summary>
    ''' Activates only the first selected item. DoubleClick is forwarded every time, even while busy
    ''' or with nothing selected.
    ''' </summary>
    Private Sub grdData_DoubleClick(sender As Object, e As EventArgs) Handles grdData.DoubleClick
        If SelectedItems.Count > 0 And Not IsBusy Then
            RaiseEvent ItemActivated(Me, SelectedItems(0))
        End If
        RaiseEvent DoubleClick(Me, e)
    End Sub
    ''' <summary>
    ''' These events take the names of the base Control events, so handlers attached to this control
    ''' receive the inner grid's events with the control as sender.
    ''' </summary>
    Public Event DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event MouseHover(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    Public Event MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    Public Event MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    Public Event MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    Public Event MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    Public Event KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)

    Private Sub grdData_MouseEnter(sender As Object, e As EventArgs) Handles grdData.MouseEnter
        RaiseEvent MouseEnter(Me, e)
    End Sub
    Private Sub grdData_MouseLeave(sender As Object, e As EventArgs) Handles grdData.MouseLeave
        RaiseEvent MouseLeave(Me, e)
    End Sub
    Private Sub grdData_MouseHover(sender As Object, e As EventArgs) Handles grdData.MouseHover
        RaiseEvent MouseHover(Me, e)
    End Sub
    Private Sub grdData_MouseWheel(sender As Object, e As MouseEventArgs) Handles grdData.MouseWheel
        RaiseEvent MouseWheel(Me, e)
    End Sub
    Private Sub grdData_MouseMove(sender As Object, e As MouseEventArgs) Handles grdData.MouseMove
        RaiseEvent MouseMove(Me, e)
    End Sub
    Private Sub grdData_MouseDown(sender As Object, e As MouseEventArgs) Handles grdData.MouseDown
        RaiseEvent MouseDown(Me, e)
    End Sub
    Private Sub grdData_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles grdData.MouseDoubleClick
        RaiseEvent MouseDoubleClick(Me, e)
    End Sub
    Private Sub grdData_MouseClick(sender As Object, e As MouseEventArgs) Handles grdData.MouseClick
        RaiseEvent MouseClick(Me, e)
    End Sub
    ''' <summary>
    ''' Enter is translated by selection count: one item raises ItemActivated, several raise
    ''' ItemsActivated, and none falls through to KeyDown. While busy, Enter is forwarded as a plain
    ''' KeyDown.
    ''' </summary>
    Private Sub grdData_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles grdData.KeyDown
        If e.KeyCode = Keys.Enter And Not IsBusy Then
            If SelectedItems.Count = 1 Then
                RaiseEvent ItemActivated(Me, SelectedItems(0))
            ElseIf SelectedItems.Count > 1 Then
                RaiseEvent ItemsActivated(Me)
            Else
                RaiseEvent KeyDown(Me, e)
            End If
        Else
            RaiseEvent KeyDown(Me, e)
        End If
    End Sub

#Region "Population"
    ''' <summary>
    ''' Convenience overload that packs the flags into a `PRListViewPopulateOptions`; StoreRow maps
    ''' to StoreDataRow.
    ''' </summary>
    Public Sub Populate(ByVal Tbl As DataTable, Optional ByVal ClearFirst As Boolean = True, Optional ByVal RaiseEventsAfterEachItem As Boolean = False, Optional ByVal BreakOnError As Boolean = False, Optional ByVal StoreRow As Boolean = False)
        Populate(New PRListViewPopulateOptions(Tbl, ClearFirst) With {.RaiseEventsAfterEachItem = RaiseEventsAfterEachItem, .BreakOnError = BreakOnError, .StoreDataRow = StoreRow})
    End Sub

    ''' <summary>
    ''' Maps table row i to item StartNr + i. For example, with 3 existing items, ClearFirst False
    ''' and a 2-row table, `BeginBatchUpdate` returns 3, grows the grid to 1 + 3 + 2 = 6 rows, and
    ''' the loop fills items 3 and 4 on grid rows 4 and 5. With ClearFirst True, StartNr is 0.
    ''' </summary>
    Public Sub Populate(ByVal Options As PRListViewPopulateOptions)
        'Validate
        Dim Tbl As DataTable = Options.DataTable
        Dim ClearFirst As Boolean = Options.ClearFirst
        Dim NrSkipped As Integer = 0
        Dim MissingFromTable As New List(Of String)

        ' DoEvents lets the wait cursor appear before the long loop blocks the UI thread.
        Me.Cursor = Cursors.WaitCursor
        Application.DoEvents()

        Try
            ' Missing fields are only detected when the table has rows. Their names are collected
            ' in lower case and passed to each item's `Populate`, and the matching header cell
            ' turns red.
            If Tbl.Rows.Count > 0 Then
                ' Check for invalid columns
                For v As Integer = 0 To Me.Columns.Count - 1
                    If Me.Columns(v).FieldName <> "" Then
                        If Not Tbl.Columns.Contains(Me.Columns(v).FieldName) Then
                            MissingFromTable.Add(Me.Columns(v).FieldName.ToLower)
                            ' Do not Assert, just alter listview
                            Me.grdData.GetCellRange(0, Me.Columns(v).C1Col.Index).StyleNew.ForeColor = Color.Red
                        End If
                    End If

                Next v
            End If

            ' The bar's maximum is the table's row count and it advances one step per row. Step is
            ' not assigned when the bar's type name matches CircularProgressItem.
            If Options.ProgressBar IsNot Nothing Then
                With Options.ProgressBar
                    .Minimum = 0
                    .Value = 0
                    .Maximum = Tbl.Rows.Count
                    If Not Options.ProgressBar.GetType.Name = GetType(DevComponents.DotNetBar.CircularProgressItem).Name Then
                        .Step = 1
                    End If
                End With
            End If
            ' Also sets `IsBusy` and preallocates one item per table row; the Finally block's
            ' `EndBatchUpdate` is what releases that state.
            Dim StartNr As Integer = BeginBatchUpdate(Tbl.Rows.Count, Options.ClearFirst)
            For n As Integer = StartNr To StartNr + Tbl.Rows.Count - 1
                Dim Li As PRListViewItem
                ' With CheckForExistingItems, a row whose key is already listed repopulates that
                ' item and leaves one trailing preallocated row unfilled.
                If Options.CheckForExistingItems AndAlso Me.Items.IndexOf(Tbl.Rows(n - StartNr)(Me.PrimaryKeyColumn.FieldName)) >= 0 Then
                    ' The matched existing item is refilled in place, and NrSkipped counts how
                    ' many new slots went unused.
                    Li = Items(Items.IndexOf(Tbl.Rows(n - StartNr)(Me.PrimaryKeyColumn.FieldName)))
                    NrSkipped += 1
                Else
                    ' Subtracting NrSkipped keeps new rows contiguous. For example, with StartNr 5
                    ' and three rows where the second matches an existing key: n=5 fills Items(5),
                    ' n=6 refills the match, and n=7 fills Items(6), leaving Items(7) empty.
                    Li = Items(n - NrSkipped)
                End If
                Li.Populate(Tbl.Rows(n - StartNr), Options.StoreDataRow, MissingFromTable)
                ' Stops at the first item that recorded an exception; rows already preallocated
                ' but not yet filled stay in the grid.
                If Options.BreakOnError AndAlso Not Li.Exception Is Nothing Then
                    Throw Li.Exception
                End If

                If Options.RaiseEventsAfterEachItem Then
                    ' Passes the item, its source row, the item's index and the table's total row
                    ' count.
                    RaiseEvent LoadedRowFromTable(Me, New PopulateEventArgs(Li, Tbl.Rows(n - StartNr), Li.Index, Tbl.Rows.Count))
                End If
                If Options.ProgressBar IsNot Nothing Then Options.ProgressBar.PerformStep()
            Next

            ' The unused preallocated slots are always the last rows, so trimming the count from
            ' the end removes exactly them.
            If NrSkipped > 0 Then
                grdData.Rows.Count = grdData.Rows.Count - NrSkipped
            End If

            If Options.AutoSizeColumns Then
                AutoSizeColumns()
            End If
        Catch ex As Exception
            ' The exception propagates only after Finally has ended batch mode and restored the
            ' cursor.
            Throw ex
        Finally
            EndBatchUpdate()
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Enter Batch Update() Mode
    ''' </summary>
    <Browsable(False)> _
    Public Property IsBusy() As Boolean
        Set(ByVal value As Boolean)
            ' True enters batch mode through `BeginBatchUpdate` and False leaves it through
            ' `EndBatchUpdate`; the getter only reports the flag they maintain.
            If value Then
                BeginBatchUpdate()
            Else
                EndBatchUpdate()
            End If

        End Set
        Get
            Return _IsBusy
        End Get
    End Property
    ''' <summary>
    ''' Begin Batch (postpone when Set to TRUE)
    ''' </summary>
    Public Sub BeginBatchUpdate()

        ' Grid redraw is suspended until `EndBatchUpdate` calls `grdData.EndUpdate`.
        grdData.BeginUpdate()
        _IsBusy = True
    End Sub
    ''' <summary>
    ''' Use this when you precisely know how many items you want to add
    ''' Returns start number to populate
    ''' Automatically preserves AutoSizeRows
    ''' </summary>
    Public Function BeginBatchUpdate(ByVal NrRows As Integer, Optional ByVal ClearFirst As Boolean = True) As Integer
        ' Goes through `IsBusy`, which calls the parameterless `BeginBatchUpdate`, so events are
        ' suppressed before the grid is resized.
        IsBusy = True
        If ClearFirst Then Items.Clear()
        Dim StartNr As Integer = Items.Count
        ' The grid holds one header row plus existing and new items. For example, 4 existing items
        ' and 10 new rows give 15 grid rows.
        grdData.Rows.Count = 1 + Items.Count + NrRows
        ' New item objects go on grid rows StartNr + 1 onward, because item i lives on grid row i
        ' + 1. Existing rows keep their items.
        For n As Integer = StartNr + 1 To grdData.Rows.Count - 1
            grdData.Rows(n).UserData = New PRListViewItem(Me, grdData.Rows(n))
        Next
        ' Lets the UI process pending messages before the caller starts filling rows.
        Application.DoEvents()
        Return StartNr
    End Function
    ''' <summary>
    ''' Exit Batch Mode
    ''' </summary>
    Public Sub EndBatchUpdate()
        grdData.EndUpdate()
        _IsBusy = False
    End Sub
    Private _IsBusy As Boolean = False
#End Region


    ''' <summary>
    ''' Builds a detached model: the key field name and type, a field definition copied from each
    ''' column, and the stored DataRow of either the selected items or all items.
    ''' </summary>
    Public Function GetModel(Optional ByVal SelectedOnly As Boolean = True) As Common.ManagerForms.ListModel
        Dim lm As New Common.ManagerForms.ListModel
        lm.PrimayKey.FieldName = PrimaryKeyColumn.FieldName
        lm.PrimayKey.DataType = PrimaryKeyColumn.DataType
        For v = 0 To Columns.Count - 1
            lm.Columns.Add(New Common.Data.Field() With {.FieldName = Columns(v).FieldName, .DataType = Columns(v).DataType,
                                                        .NullValueText = Columns(v).NullValueText, .DisplayFormat = Columns(v).DisplayFormat,
                                                        .Text = Columns(v).Text})

        Next v
        If SelectedOnly Then
            For v = 0 To SelectedItems.Count - 1
                lm.Rows.Add(SelectedItems(v).DataRow)
            Next v
        Else
            For v = 0 To Items.Count - 1
                lm.Rows.Add(Items(v).DataRow)
            Next v
        End If
        Return lm
    End Function
    ''' <summary>
    ''' Export to Excel workbook
    ''' </summary>
    ''' <param name="FN">Filename</param>
    Public Function SaveToExcel(ByVal FN As String, Optional ByVal WorksheetName As String = "") As Boolean
        ' IncludeFixedCells keeps the header row and the key column in the export; VisibleOnly
        ' drops hidden rows and columns, such as rows hidden by `ApplyFilter`.
        Dim Flags As C1.Win.C1FlexGrid.FileFlags = C1.Win.C1FlexGrid.FileFlags.IncludeFixedCells Or C1.Win.C1FlexGrid.FileFlags.VisibleOnly
        Try
            ' The extension decides the format: a name ending in `.xlsx`, in any case or with
            ' surrounding spaces, adds the OpenXml flag.
            If FN.ToLower.Trim.EndsWith(".xlsx") Then Flags += C1.Win.C1FlexGrid.FileFlags.OpenXml
            C1.Win.C1FlexGrid.Extensions.SaveExcel(grdData, FN, WorksheetName, Flags)
            Return True
        Catch ex As Exception
            ' Failures are reported to the user and turned into a False result instead of
            ' propagating.
            ErrorBox.Show(ex, "Error Saving Excel Workbook", Nothing)
            Return False
        End Try

    End Function

    Public Function SaveToExcel_Array(Optional ByVal WorksheetName As String = "Sheet1", Optional ByVal ExcelVersion As Integer = 2003) As Byte()
        ' Delegates to the shared helper with the grid, sheet name and version; the fixed 5 is
        ' passed through as given.
        Return BrareNex.SharedControls.CommonTypes.CommonMod.SaveToExcel_Array(grdData, WorksheetName, ExcelVersion, 5)
    End Function
    ''' <summary>
    ''' Writes the grid cell by cell through Syncfusion XlsIO. Sheet column c + 1 mirrors grid
    ''' column c, and sheet row r + 1 mirrors grid row r. Hidden columns are kept at zero width
    ''' instead of being dropped, so the positions stay aligned.
    ''' </summary>
    Public Function SaveToExcelIO(ByVal FN As String, Optional ByVal WorksheetName As String = "") As Boolean
        Dim ExcelEngine As Syncfusion.XlsIO.ExcelEngine
        Dim WB As Syncfusion.XlsIO.IWorkbook
        ' An empty sheet name falls back to "Sheet1".
        If WorksheetName = "" Then WorksheetName = "Sheet1"
        Dim Apx As Syncfusion.XlsIO.IApplication
        Try
            ExcelEngine = New Syncfusion.XlsIO.ExcelEngine
            Apx = ExcelEngine.Excel

            WB = Apx.Workbooks.Create(1)
            Dim WS As Syncfusion.XlsIO.IWorksheet = WB.Worksheets(0)
            WS.Name = WorksheetName
            ' Keeps written values as text instead of letting XlsIO parse them; date cells switch
            ' this off for their own range below.
            WS.IsStringsPreserved = True

            For c As Integer = 0 To grdData.Cols.Count - 1
                If Not grdData.Cols(c).Visible Then
                    WS.SetColumnWidthInPixels(c + 1, 0)
                Else
                    WS.SetColumnWidthInPixels(c + 1, grdData.Cols(c).Width)
                End If

                Dim Rng As Syncfusion.XlsIO.IRange = WS.Range(1, c + 1)
                ' Captions go to sheet row 1, which grid row 0 (the header) overwrites in the loop
                ' below, while the light-yellow fill stays.
                Rng.Value = grdData.Cols(c).Caption
                Rng.CellStyle.Color = Color.LightYellow
                Rng = Nothing
            Next
            For r As Integer = 0 To grdData.Rows.Count - 1

                For c As Integer = 0 To grdData.Cols.Count - 1
                    Dim Rng As Syncfusion.XlsIO.IRange = WS.Range(r + 1, c + 1)
                    ' Empty grid cells are written as empty strings so every cell in the block
                    ' exists.
                    If grdData.GetData(r, c) Is Nothing Then
                        Rng.Value = ""
                    Else
                        Rng.Value = grdData.GetData(r, c).ToString
                        Dim DT As Boolean = False
                        Dim DTFmt As String = "yyyy-MM-dd"
                        ' Row 0 is skipped so header captions are never treated as dates. A column
                        ' counts as a date if its type is Date, DateTime, DateTime2 or
                        ' SmallDateTime.
                        If Not grdData.Cols(c).UserData Is Nothing And r > 0 Then
                            Dim Col As PRListViewColumn = grdData.Cols(c).UserData
                            If Col.DataType = SqlDbType.Date Or Col.DataType = SqlDbType.DateTime Or Col.DataType = SqlDbType.DateTime2 Or Col.DataType = SqlDbType.SmallDateTime Then
                                DT = True
                                ' The column's DisplayFormat replaces the default yyyy-MM-dd only
                                ' when it is not empty.
                                If Col.DisplayFormat <> "" Then DTFmt = Col.DisplayFormat
                            End If
                        End If
                        If DT Then
                            Rng.IsStringsPreserved = False
                            ' Date cells get the raw value through Value2 with a number format, so
                            ' the sheet holds a real date instead of the grid's text.
                            Rng.Value2 = grdData.GetData(r, c)
                            Rng.NumberFormat = DTFmt
                        End If
                    End If
                    Rng = Nothing
                Next
                If r > 0 Then
                    ' Sheet column 1 is overwritten with each item's ID, so the key column shows
                    ' the ID instead of the grid cell text.
                    WS.Range(r + 1, 1).Value = CStr(grdData.Rows(r).UserData.ID)
                End If
            Next
            ' Applies 8-point font, fitted row heights and hairline borders to everything written.
            Dim r2 As Syncfusion.XlsIO.IRange = WS.UsedRange
            r2.CellStyle.Font.Size = 8
            r2.AutofitRows()
            r2.BorderAround(Syncfusion.XlsIO.ExcelLineStyle.Hair, Syncfusion.XlsIO.ExcelKnownColors.Grey_80_percent)
            r2.BorderInside(Syncfusion.XlsIO.ExcelLineStyle.Hair, Syncfusion.XlsIO.ExcelKnownColors.Grey_40_percent)
            r2 = Nothing

            ' Draws a darker border around and inside the header row, which spans every grid
            ' column.
            Dim r3 As Syncfusion.XlsIO.IRange = WS.Range(1, 1, 1, grdData.Cols.Count)
            r3.BorderAround(Syncfusion.XlsIO.ExcelLineStyle.Hair, Syncfusion.XlsIO.ExcelKnownColors.Grey_80_percent)
            r3.BorderInside(Syncfusion.XlsIO.ExcelLineStyle.Hair, Syncfusion.XlsIO.ExcelKnownColors.Grey_80_percent)
            r3 = Nothing
            ' A `.xlsx` name switches the workbook version to Excel2007 before saving with
            ' SaveAsXLS.
            If FN.ToLower.Trim.EndsWith(".xlsx") Then WB.Version = Syncfusion.XlsIO.ExcelVersion.Excel2007
            WB.SaveAs(FN, Syncfusion.XlsIO.ExcelSaveType.SaveAsXLS)

            Return True
        Catch ex As Exception
            ' On failure the workbook is closed without saving before the error is shown.
            If WB IsNot Nothing Then WB.Close(False)
            ErrorBox.Show(ex, "Error Saving Excel Workbook", Nothing)
            Return False
        Finally
            If ExcelEngine IsNot Nothing Then
                ' Prevents disposal from raising an error about an unsaved workbook, which is the
                ' state left by the failure path.
                ExcelEngine.ThrowNotSavedOnDestroy = False
                ExcelEngine.Dispose()

            End If
            Apx = Nothing
            ExcelEngine = Nothing
        End Try

    End Function
#Region "Cloning"
    ''' <summary>
    ''' Replaces this control's columns and key definition with copies of the source's, then appends
    ''' one item per selected source item. Each new item gets the same ID, DataRow, cell values and
    ''' fore colors. Existing items in this control are not cleared.
    ''' </summary>
    Public Sub CloneFromSelection(ByVal Lvw As PRListView)
        Me.Columns.Clear()
        Me.PrimaryKeyColumn.FieldName = Lvw.PrimaryKeyColumn.FieldName
        Me.PrimaryKeyColumn.DataType = Lvw.PrimaryKeyColumn.DataType
        For v = 0 To Lvw.Columns.Count - 1
            Me.Columns.Add(Lvw.Columns(v).Clone())
        Next v
        ' Runs before any rows are added, so widths are fitted to the headers only.
        AutoSizeColumns()
        For n As Integer = 0 To Lvw.SelectedItems.Count - 1
            ' Re-fetches the source item from Items by its index instead of using the selected
            ' entry directly.
            Dim oldLi As PRListViewItem = Lvw.Items(Lvw.SelectedItems(n).Index)
            Dim Li As PRListViewItem = Items.Add(oldLi.ID)
            Li.DataRow = oldLi.DataRow

            For c As Integer = 0 To Me.Columns.Count - 1
                Li(c).Value = oldLi(c).Value
                ' Cells whose ForeColor equals HighlightText keep the new item's default color
                ' instead of copying the highlight color.
                If oldLi(c).ForeColor <> SystemColors.HighlightText Then
                    Li(c).ForeColor = oldLi(c).ForeColor
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' Fits every column to its content; the header menu's "all columns" entry does the same.
    ''' </summary>
    Public Sub AutoSizeColumns()

        grdData.AutoSizeCols()
    End Sub

    Public Sub AutoSizeRows()

        grdData.AutoSizeRows()
    End Sub


#End Region

#Region "Context Menus"
    ''' <summary>
    ''' Only right-clicks on the header row open the sizing menu. The column is found by testing X
    ''' against each header cell; hidden columns have zero width and never match. The column number
    ''' travels to the menu handlers in `mnuColumnSize.Tag`.
    ''' </summary>
    Private Sub grdData_MouseUp(sender As Object, e As MouseEventArgs) Handles grdData.MouseUp

        If e.Button = System.Windows.Forms.MouseButtons.Right Then
            If grdData.Rows.Count = 0 Then Exit Sub
            If e.Y < grdData.Rows(0).Bottom Then
                Dim ColNr As Integer = -1
                For n = 0 To grdData.Cols.Count - 1
                    Dim Rct As Rectangle = grdData.GetCellRect(0, n)
                    If e.X >= Rct.Left AndAlso e.X < Rct.Right Then
                        ColNr = n
                        Exit For
                    End If
                Next
                If ColNr >= 0 Then

                    mnuColumnSize.Tag = ColNr
                    mnuColumnSize.Show(grdData, e.Location)
                End If
            End If
        End If
    End Sub

    Private Sub AutoSizeToolstripMenuItem_Click(sender As Object, e As EventArgs) Handles AutoSizeToolstripMenuItem.Click
        ' Tag is only set from a found column in MouseUp, so it holds a valid grid column number
        ' here.
        If CInt(mnuColumnSize.Tag) >= 0 Then

            grdData.AutoSizeCol(mnuColumnSize.Tag)
        End If
    End Sub

    Private Sub AutosizeRowsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AutosizeRowsToolStripMenuItem.Click
        grdData.AutoSizeRows()
    End Sub

    ''' <summary>
    ''' Enter applies the typed height to every data row, leaving the header row alone. Values of 10
    ''' or less, including non-numeric text that Val reads as 0, are replaced by the grid's default
    ''' row size.
    ''' </summary>
    Private Sub txtRowHeight_KeyDown(sender As Object, e As KeyEventArgs) Handles txtRowHeight.KeyDown
        If e.KeyCode = Keys.Enter Then
            e.Handled = True
            e.SuppressKeyPress = True
            If Val(txtRowHeight.Text) <= 10 Then txtRowHeight.Text = grdData.Rows.DefaultSize.ToString.Trim
            For v As Integer = 1 To grdData.Rows.Count - 1
                grdData.Rows(v).Height = Val(txtRowHeight.Text)
            Next v
            mnuColumnSize.Hide()
        End If
    End Sub
    ''' <summary>
    ''' Enter sets the width of the column stored in the menu's Tag. Widths of 20 or less, or
    ''' non-numeric text, fall back to 150.
    ''' </summary>
    Private Sub txtColSize_KeyDown(sender As Object, e As KeyEventArgs) Handles txtColSize.KeyDown
        If e.KeyCode = Keys.Enter Then
            e.Handled = True
            e.SuppressKeyPress = True
            If CInt(mnuColumnSize.Tag) >= 0 Then

                If Val(txtColSize.Text) <= 20 Then txtColSize.Text = "150"
                grdData.Cols(CInt(mnuColumnSize.Tag)).Width = Val(txtColSize.Text)
            End If
            mnuColumnSize.Hide()
        End If
    End Sub

    Private Sub AutoSizeAllColumnsToolstripItem_Click(sender As Object, e As EventArgs) Handles AutoSizeAllColumnsToolstripItem.Click
        grdData.AutoSizeCols()

    End Sub
#End Region

    ''' <summary>
    ''' The control's background is the grid's Normal cell style, and the base control is kept in
    ''' step with it.
    ''' </summary>
    <DefaultValue(GetType(System.Drawing.Color), "AppWorkspace")> _
    Public Overrides Property BackColor As System.Drawing.Color
        Get
            Return grdData.Styles(CellStyleEnum.Normal).BackColor
        End Get
        Set(value As System.Drawing.Color)
            grdData.Styles(CellStyleEnum.Normal).BackColor = value
            MyBase.BackColor = value
        End Set
    End Property

    ''' <summary>
    ''' Reads and writes the border of the inner grid, not of the control.
    ''' </summary>
    <DefaultValue(GetType(System.Windows.Forms.BorderStyle), "Fixed3D")> _
    Public Property BorderStyle As BorderStyle
        Get
            Return grdData.BorderStyle
        End Get
        Set(value As BorderStyle)
            grdData.BorderStyle = value
        End Set
    End Property
    ''' <summary>
    ''' Shows a data row when any tested cell contains, or begins with, the text; otherwise the row
    ''' is hidden. Returns the number of visible rows. Blank text shows and counts every row. For
    ''' example, 10 rows with 4 matches leave 4 visible and return 4. Testing starts at column
    ''' Cols.Fixed + 1.
    ''' </summary>
    Public Function ApplyFilter(ByVal Text As String, Optional ByVal StartsWith As Boolean = False) As Integer
        Dim Result As Integer = 0
        Try
            grdData.BeginUpdate()
            Dim Cf As New C1.Win.C1FlexGrid.ConditionFilter
            Cf.Condition1.Operator = ConditionOperator.Contains
            If StartsWith Then Cf.Condition1.Operator = ConditionOperator.BeginsWith

            Cf.Condition1.Parameter = Text
            For r As Integer = grdData.Rows.Fixed To grdData.Rows.Count - 1
                Dim Show As Object = False
                For c As Integer = grdData.Cols.Fixed + 1 To grdData.Cols.Count - 1
                    If String.IsNullOrWhiteSpace(Text) OrElse Cf.Apply(grdData(r, c)) Then
                        Show = True
                        Result += 1
                        Exit For
                    End If
                Next
                grdData.Rows(r).Visible = CBool(Show)
            Next

        Catch ex As Exception
        Finally
            ' Any exception ends the scan early; rows already processed keep their new visibility,
            ' and the count so far is returned after the grid resumes drawing.
            grdData.EndUpdate()
        End Try
        Return Result
    End Function
    <EditorBrowsable(EditorBrowsableState.Advanced)> _
    <DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Visible)> _
    Public ReadOnly Property Columns() As PRListViewColumnCollection
        Get
            ' Returns the collection built in the constructor; no setter exists, so the designer
            ' edits its contents instead of replacing it.
            Return _Columns
        End Get

    End Property
    Private _Columns As PRListViewColumnCollection


    ''' <summary>
    ''' The Items collection.
    ''' </summary>
    <DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Items() As PRListViewItemCollection
        Get
            ' Returns the collection created in the constructor; it is hidden from designer
            ' serialization, so items are only added at run time.
            Return Me._Items
        End Get

    End Property
    Private _Items As PRListViewItemCollection
    ''' <summary>
    ''' The selected items collection.
    ''' </summary>
    <DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property SelectedItems() As PRSelectedListViewItemCollection
        Get
            ' Returns the selection view created in the constructor; it is hidden from designer
            ' serialization.
            Return Me._SelectedItems
        End Get

    End Property
    Private _SelectedItems As PRSelectedListViewItemCollection


    <Browsable(True)> _
    <DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Content)> _
    <EditorBrowsable(EditorBrowsableState.Advanced)> _
    Public ReadOnly Property PrimaryKeyColumn() As PRListViewColumn
        Get
            ' Returns whatever object grid column 0 currently holds, through `_PK`.
            Return Me._PK
        End Get
    End Property

    ''' <summary>
    ''' True means ListBox selection, which allows several rows; False means Row selection, which
    ''' allows one. Any other grid mode reads back as False.
    ''' </summary>
    Public Property MultiSelect As Boolean
        Get
            Return grdData.SelectionMode = SelectionModeEnum.ListBox
        End Get
        Set(value As Boolean)
            If value Then
                grdData.SelectionMode = SelectionModeEnum.ListBox
            Else
                grdData.SelectionMode = SelectionModeEnum.Row
            End If
        End Set
    End Property

    <DefaultValue(GetType(System.Drawing.Color), "Beige")> _
    Public Property BackColorFrozen As System.Drawing.Color
        Get
            ' Back color of the grid's Frozen cell style.
            Return grdData.Styles(CellStyleEnum.Frozen).BackColor
        End Get
        Set(value As System.Drawing.Color)
            grdData.Styles(CellStyleEnum.Frozen).BackColor = value
        End Set
    End Property

    <DefaultValue(True)> _
    Public Property AllowColumnDragging As Boolean
        Get
            ' Reads True only when exactly column dragging is enabled; False turns off all
            ' dragging.
            Return grdData.AllowDragging = AllowDraggingEnum.Columns
        End Get
        Set(value As Boolean)
            If value Then
                grdData.AllowDragging = AllowDraggingEnum.Columns
            Else
                grdData.AllowDragging = AllowDraggingEnum.None
            End If
        End Set
    End Property

    <DefaultValue(ColumnSortingEnum.SingleColumn)> _
    Public Property AllowColumnSorting As ColumnSortingEnum
        Get
            ' The values are converted by number between this enum and the grid's sorting setting.
            Return grdData.AllowSorting
        End Get
        Set(value As ColumnSortingEnum)
            grdData.AllowSorting = value
        End Set
    End Property

    ''' <summary>
    ''' The first eight members copy C1FlexGrid's VisualStyle values so the setter can pass them
    ''' through unchanged. Values 10 to 12 exist only here and select the custom renderers.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Advanced)> _
    Public Enum VisualStyleEnum
        Custom = C1.Win.C1FlexGrid.VisualStyle.Custom
        System = C1.Win.C1FlexGrid.VisualStyle.System
        Office2007Blue = C1.Win.C1FlexGrid.VisualStyle.Office2007Blue
        Office2007Black = C1.Win.C1FlexGrid.VisualStyle.Office2007Black
        Office2007Silver = C1.Win.C1FlexGrid.VisualStyle.Office2007Silver
        Office2010Blue = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue
        Office2010Black = C1.Win.C1FlexGrid.VisualStyle.Office2010Black
        Office2010Silver = C1.Win.C1FlexGrid.VisualStyle.Office2010Silver

        'Newly added that are defined in the renderer for the grid
        BrareNexBlue = 10

        BrareNexSilver = 11

        'Less intense 
        BrareNexBlueNew = 12
    End Enum
    ''' <summary>
    ''' Renderer for BrareNexBlue; the colors are passed in the order the GridRendererOffice2007
    ''' constructor defines.
    ''' </summary>
    Public Class PRListViewTheme_Blue
        Inherits GridRendererOffice2007
        Public Sub New()
            MyBase.New(Color.FromArgb(234, 236, 245), Color.FromArgb(208, 215, 229), Color.FromArgb(169, 196, 233), Color.FromArgb(249, 250, 251), Color.FromArgb(215, 218, 226), Color.FromArgb(249, 252, 253), Color.FromArgb(211, 219, 233), Color.FromArgb(158, 182, 206), Color.FromArgb(249, 252, 253), Color.FromArgb(211, 219, 233), Color.FromArgb(158, 182, 206), Color.FromArgb(255, 213, 141), Color.FromArgb(242, 146, 59), Color.FromArgb(135, 159, 183), Color.FromArgb(255, 213, 141), Color.FromArgb(242, 146, 59), Color.FromArgb(242, 146, 59), Color.FromArgb(228, 236, 247), Color.FromArgb(158, 182, 206), Color.FromArgb(255, 213, 141), Color.FromArgb(242, 149, 53), Color.FromArgb(187, 196, 209), Color.FromArgb(135, 159, 183), Color.FromArgb(241, 192, 92), Color.FromArgb(242, 149, 53))

        End Sub

    End Class
    ''' <summary>
    ''' Renderer for BrareNexSilver, using the same constructor layout as the blue theme.
    ''' </summary>
    Public Class PRListViewTheme_Gray
        Inherits GridRendererOffice2007
        Public Sub New()
            MyBase.New(Color.FromArgb(234, 236, 245), Color.FromArgb(208, 215, 229), Color.FromArgb(198, 198, 198), Color.FromArgb(253, 253, 253), Color.FromArgb(239, 239, 239), Color.FromArgb(248, 248, 248), Color.FromArgb(222, 222, 222), Color.FromArgb(144, 145, 146), Color.FromArgb(248, 248, 248), Color.FromArgb(222, 222, 222), Color.FromArgb(144, 145, 146), Color.FromArgb(208, 208, 208), Color.FromArgb(195, 195, 195), Color.FromArgb(166, 166, 166), Color.FromArgb(208, 208, 208), Color.FromArgb(195, 195, 195), Color.FromArgb(164, 164, 164), Color.FromArgb(231, 231, 231), Color.FromArgb(144, 145, 146), Color.FromArgb(245, 199, 149), Color.FromArgb(212, 118, 61), Color.FromArgb(184, 191, 196), Color.FromArgb(157, 163, 169), Color.FromArgb(237, 139, 78), Color.FromArgb(212, 118, 61))

        End Sub

    End Class
    ''' <summary>
    ''' Renderer for BrareNexBlueNew, using the same constructor layout as the blue theme.
    ''' </summary>
    Public Class PRListViewTheme_BlueNew
        Inherits GridRendererOffice2007
        Public Sub New()
            MyBase.New(Color.FromArgb(234, 236, 245), Color.FromArgb(208, 215, 229), Color.FromArgb(169, 196, 233), Color.FromArgb(249, 250, 251), Color.FromArgb(215, 218, 226), Color.FromArgb(228, 236, 247), Color.FromArgb(228, 236, 247), Color.FromArgb(158, 182, 206), Color.FromArgb(228, 236, 247), Color.FromArgb(228, 236, 247), Color.FromArgb(158, 182, 206), Color.FromArgb(249, 217, 159), Color.FromArgb(241, 193, 95), Color.FromArgb(242, 149, 53), Color.FromArgb(249, 217, 159), Color.FromArgb(241, 193, 95), Color.FromArgb(242, 149, 53), Color.FromArgb(228, 236, 247), Color.FromArgb(158, 182, 206), Color.FromArgb(255, 213, 141), Color.FromArgb(242, 149, 53), Color.FromArgb(187, 196, 209), Color.FromArgb(135, 159, 183), Color.FromArgb(241, 192, 92), Color.FromArgb(242, 149, 53))

        End Sub

    End Class
    ''' <summary>
    ''' Matches the DefaultValue attribute below and the style the constructor applies.
    ''' </summary>
    Private _VisualStyle As VisualStyleEnum = VisualStyleEnum.BrareNexBlue
    <DefaultValue(PRListView.VisualStyleEnum.BrareNexBlue)> _
    Public Property VisualStyle() As VisualStyleEnum
        Get
            Return _VisualStyle
        End Get
        Set(value As VisualStyleEnum)
            ' A custom value sets the grid to Custom style and installs a new renderer; any other
            ' value goes straight to the grid. Every branch then resets the highlight fore color.
            _VisualStyle = value

            If _VisualStyle = VisualStyleEnum.BrareNexBlue Then
                grdData.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Custom
                grdData.Renderer = New PRListViewTheme_Blue()
            ElseIf _VisualStyle = VisualStyleEnum.BrareNexSilver Then
                grdData.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Custom
                grdData.Renderer = New PRListViewTheme_Gray()
            ElseIf _VisualStyle = VisualStyleEnum.BrareNexBlueNew Then
                grdData.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Custom
                grdData.Renderer = New PRListViewTheme_BlueNew()
            Else
                ' This conversion by number relies on the enum values mirroring C1FlexGrid's
                ' VisualStyle.
                grdData.VisualStyle = _VisualStyle
            End If
            ' Selected rows keep the normal window text color instead of the theme's highlight
            ' text color.
            grdData.Styles.Highlight.ForeColor = SystemColors.WindowText
        End Set
    End Property

    ''' <summary>Selects the item whose ID matches the specified value (if exists)</summary>
    ''' <remarks>If the item does not exist, the list view is not affected at all.</remarks>
    Public Sub SelectItemByID(ByVal ID As Integer)
        ' Looks up the item by its ID, the same lookup `Populate` uses for existing keys; a
        ' missing ID gives a negative index and nothing changes.
        Dim idx As Integer = Items.IndexOf(ID)
        If idx >= 0 Then
            SelectItemByIndex(idx)
        End If
    End Sub

    ''' <summary>Selects the item at the specified index</summary>
    ''' <remarks>If the index is negative, the list view is not affected at all.</remarks>
    Public Sub SelectItemByIndex(ByVal Idx As Integer)
        If Idx < 0 Then Exit Sub
        ' Item index Idx is on grid row Idx + 1 because of the header row, and the selection spans
        ' every column of that row.
        grdData.Select(Idx + 1, 0, Idx + 1, grdData.Cols.Count - 1)

    End Sub
End Class
End Namespace
