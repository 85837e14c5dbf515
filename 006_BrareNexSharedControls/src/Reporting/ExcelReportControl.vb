' Hosts a set of tabs, each holding one C1FlexGrid, and exports all of them as one workbook with a
' worksheet per tab. Callers get a styled grid from AddGrid and fill it themselves. When grouping
' is enabled, right-clicking a header cell stores the column index and the grid in the Tags of the
' grouping menu. The menu's click handlers later read those Tags to sort and subtotal, or to clear
' the groupings. Export walks the tabs in order and passes each grid with its new sheet to
' SaveWorksheet.
Imports C1.Win.C1FlexGrid
Imports Syncfusion.XlsIO
Imports System.IO
Imports BrareNex.SharedControls.CommonTypes
Imports BrareNex.Libraries

Namespace Reporting
<ToolboxBitmap("E:\Projects.NET\BrareNex.NET\Images\page_excel.png")> _
Public Class ExcelReportControl
    Private Sub InitGrid(ByVal grdData As C1FlexGrid)
        ' Initialize
        With grdData
            .AllowDragging = AllowDraggingEnum.Both
            .AllowResizing = AllowResizingEnum.Both
            .AllowSorting = AllowSortingEnum.Free
            .AllowDelete = True

            'set some additional properties
            .BackColor = SystemColors.Window
            .ForeColor = SystemColors.WindowText
            .FocusRect = FocusRectEnum.Light
            .HighLight = HighLightEnum.WithFocus
            .ClipboardCopyMode = ClipboardCopyModeEnum.AllCellsNoHeaders
            .AutoClipboard = True
            ' The grid starts with ten rows and no columns, so callers must add every column.
            ' grd_MouseUp treats row 0 as the header row.
            .Rows.Count = 10
            .Cols.Fixed = 0
            .Cols.Count = 0
            .ShowCursor = True

            'set tree property for group rows
            .Tree.Column = 0

            .VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2007Blue

            .BorderStyle = Util.BaseControls.BorderStyleEnum.None
            .UseCompatibleTextRendering = True

            ' Tree Style
            .Tree.Style = TreeStyleFlags.Simple

            ' Merging applies only to node rows, so group captions can span the empty cells beside
            ' them.
            .AllowMerging = AllowMergingEnum.Nodes
        End With
    End Sub

    ''' <summary>
    ''' TabName becomes the page Name, which OpenTab and Contains search. Text is the caption, which
    ''' Export uses as the worksheet name. Duplicate names are not rejected, and lookups find the
    ''' first match.
    ''' </summary>
    Public Function AddGrid(ByVal TabName As String, ByVal Text As String, Optional ByVal AllowGrouping As Boolean = False) As C1FlexGrid
        Dim page As New Syncfusion.Windows.Forms.Tools.TabPageAdv(Text)
        page.Name = TabName

        tabMain.TabPages.Add(page)
        Dim aGrid As New C1FlexGrid()
        InitGrid(aGrid)
        If AllowGrouping = True Then
            AddHandler aGrid.MouseUp, AddressOf grd_MouseUp
        End If

        page.Controls.Add(aGrid)
        aGrid.Dock = DockStyle.Fill

        Return aGrid
    End Function

    Public Sub Clear()
        ' The pages are copied out before the collection is cleared so they can still be disposed
        ' after removal, which also disposes each hosted grid. With no tabs the array is empty and
        ' nothing is disposed.
        Dim pages(tabMain.TabPages.Count - 1) As Control
        For i As Integer = 0 To tabMain.TabPages.Count - 1
            pages(i) = tabMain.TabPages(i)
        Next
        tabMain.TabPages.Clear()
        For Each page As Control In pages
            page.Dispose()
        Next
    End Sub

    ''' <summary>
    ''' If no tab matches, the current selection stays as it is. Any exception is swallowed.
    ''' </summary>
    Public Sub OpenTab(ByVal TabName As String)
        Try
            For i As Integer = 0 To tabMain.TabPages.Count - 1
                If tabMain.TabPages(i).Name = TabName Then
                    tabMain.SelectedTab = tabMain.TabPages(i)
                    Exit For
                End If
            Next
        Catch ex As Exception
            'do nothing
        End Try
    End Sub


    ''' <summary>
    ''' The sender is late-bound and must expose Name and Text. Both are changed so that lookups by
    ''' name and the exported sheet name follow the new entry. An empty entry, which InputBox also
    ''' returns on Cancel, leaves the tab unchanged.
    ''' </summary>
    Private Sub RenameTab(ByVal sender As Object, ByVal e As EventArgs)
        Dim newName As String = InputBox("Please enter a name for the tab...", "Rename Sheet", sender.Text)
        If newName <> "" Then
            Try
                sender.Name = newName
                sender.Text = newName
            Catch ex As Exception
                ErrorBox.Show(ex, "Error Renaming Sheet", Nothing)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' An out-of-range index raises an error that is swallowed, so the selection stays unchanged.
    ''' </summary>
    Public Sub OpenTab(ByVal Idx As Integer)
        Try
            Me.tabMain.SelectedIndex = Idx
        Catch ex As Exception
            'do nothing
        End Try
    End Sub

    Public Function Contains(ByVal TabName As String) As Boolean
        For i As Integer = 0 To tabMain.TabPages.Count - 1
            If tabMain.TabPages(i).Name = TabName Then
                Return True
            End If
        Next

        Return False
    End Function

    Public ReadOnly Property Count() As Integer
        Get
            Return tabMain.TabPages.Count
        End Get
    End Property

    Public Shared Function GetColumnName(ByVal Idx As Integer) As String
        Return Syncfusion.XlsIO.Implementation.RangeImpl.GetColumnName(Idx)
    End Function

    Public Shared Function GetColumnIndex(ByVal ColName As String) As Integer
        Return Syncfusion.XlsIO.Implementation.RangeImpl.GetColumnIndex(ColName)
    End Function

    Public Shared Function GetCellName(ByVal Row As Integer, ByVal Col As Integer) As String
        ' The arguments are passed in reverse, because this wrapper takes the row first while
        ' RangeImpl takes the column first.
        Return Syncfusion.XlsIO.Implementation.RangeImpl.GetCellName(Col, Row)
    End Function

    Public Function Export(Optional ByVal ReportName As String = "Custom Generated Report", Optional ByVal ShowDialog As Boolean = True) As Boolean

        Dim excelEngine As ExcelEngine
        Dim excelApp As IApplication
        Try
            excelEngine = New ExcelEngine()

            excelApp = excelEngine.Excel
            excelApp.CompressionLevel = Syncfusion.Compression.CompressionLevel.Best

            ' The workbook is created with as many sheets as there are tabs, so worksheet i lines
            ' up with tab i in the loop.
            Dim workbook As IWorkbook = excelApp.Workbooks.Create(Me.tabMain.TabPages.Count)

            'set the version
            workbook.Version = ExcelVersion.Excel2010

            Dim shtTabSheet As IWorksheet

            For i As Integer = 0 To Me.tabMain.TabPages.Count - 1
                shtTabSheet = workbook.Worksheets(i)
                shtTabSheet.Name = Me.tabMain.TabPages(i).Text
                shtTabSheet.IsStringsPreserved = False

                'get the list of controls
                Dim grd As C1FlexGrid = tabMain.TabPages(i).Controls(0)

                'add it to the sheet
                SaveWorksheet(grd, shtTabSheet, False)
            Next

            Dim MyStream As New MemoryStream
            workbook.SaveAs(MyStream, ExcelSaveType.SaveAsXLS)
            ' MemoryStream.ToArray still works after Close, so the bytes can be read on the next
            ' line.
            MyStream.Close()

            Dim MyFile As New BrareNex.Libraries.File()
            MyFile.LoadFrom(MyStream.ToArray, False, Nothing)

            If ReportName.Trim = "" Then
                ReportName = "Custom Generated Report"
            End If
            MyFile.Filename = ReportName & ".xlsx"
            MyFile.FileSize = MyFile.Content.Count
            Dim sForm As New SaveReportDialog(MyFile, ReportName, "")

            ' A modal dialog is disposed once it returns. A modeless one stays open and is not
            ' disposed here.
            If ShowDialog = True Then
                sForm.ShowDialog()
                sForm.Dispose()
            Else
                sForm.Show()
            End If

            ' True means the dialog was shown, not that the user saved the file.
            Return True
        Catch ex As Exception
            ErrorBox.Show(ex, "Error Saving Workbook", Nothing)
            Return False
        Finally
            ' ThrowNotSavedOnDestroy is turned off so that disposing the engine does not throw
            ' over the workbook that was only saved to memory.
            If excelEngine IsNot Nothing Then
                excelEngine.ThrowNotSavedOnDestroy = False
                excelEngine.Dispose()
            End If
            excelApp = Nothing
            excelEngine = Nothing
        End Try
    End Function

    ''' <summary>
    ''' The row height is set on Row, and the chart spans Row to Row + 1 across columns 1 to 10.
    ''' CatLabels is a range address used for the category labels.
    ''' </summary>
    Private Sub AddChart(ByRef sht As IWorksheet, ByVal Row As Integer, ByVal FromCell As String, ByVal ToCell As String, ByVal ChartType As String, ByVal CatLabels As String, ByVal Height As Double)
        sht.Range("A" & Row.ToString.Trim).RowHeight = Height

        Dim chart As IChartShape = sht.Charts.Add()

        ' Set the chart data range and plotting options.
        chart.DataRange = sht.Range(FromCell & ":" & ToCell)

        chart.IsSeriesInRows = True

        chart.PrimaryCategoryAxis.CategoryLabels = sht(CatLabels)

        chart.PrimaryValueAxis.MajorUnit = 1

        chart.Legend.Position = ExcelLegendPosition.Bottom

        chart.TopRow = Row
        chart.BottomRow = Row + 1
        chart.LeftColumn = 1
        chart.RightColumn = 10
    End Sub

    Private Sub grd_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)
        Dim aGrid As C1FlexGrid = sender
        If e.Button = MouseButtons.Right Then
            'if there are no rows, cancel
            If aGrid.Rows.Count = 0 Then
                Exit Sub
            End If

            'check if we are within the fixed row
            If e.Y < aGrid.Rows(0).Bottom Then
                Dim Idx As Integer = -1
                For iCol As Integer = 0 To aGrid.Cols.Count - 1
                    Dim rect As Rectangle = aGrid.GetCellRect(0, iCol)
                    If e.X >= rect.Left AndAlso e.X < rect.Right Then
                        Idx = iCol
                        Exit For
                    End If
                Next
                ' A click to the right of the last column leaves Idx at -1, so no menu is shown.
                If Idx >= 0 Then
                    ' The column index and the grid are kept in the Tags so the menu's click
                    ' handlers can find them after the menu closes.
                    tsmGroupOnThis.Tag = Idx
                    cmsGrouping.Tag = aGrid
                    cmsGrouping.Show(aGrid, e.Location)
                End If
            End If
        End If
    End Sub

    Private Sub tsmClearGroupings_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tsmClearGroupings.Click
        Dim aGrid As C1FlexGrid = cmsGrouping.Tag
        ' Clearing covers every column, so all subtotal node rows are removed whichever column
        ' produced them.
        aGrid.Subtotal(AggregateEnum.Clear, 0, 0, aGrid.Cols.Count - 1)
    End Sub

    Private Sub tsmGroupOnThis_Click(sender As Object, e As EventArgs) Handles tsmGroupOnThis.Click
        Dim aGrid As C1FlexGrid = cmsGrouping.Tag
        Dim Idx As Integer = sender.Tag

        ' Subtotal groups only adjacent equal values, so the rows are sorted on the column first.
        aGrid.Sort(SortFlags.Ascending, Idx)
        ' Only columns whose UserData holds an AggregateEnum get a subtotal, compared here by type
        ' name. If no column has one, the click only sorts. Group and total columns are addressed
        ' by Name, so the columns need names.
        For iCol As Integer = 0 To aGrid.Cols.Count - 1
            Dim UD = aGrid.Cols(iCol).UserData
            If UD IsNot Nothing AndAlso UD.GetType.Name = GetType(AggregateEnum).Name Then
                aGrid.Subtotal(CType(UD, AggregateEnum), 0, aGrid.Cols(Idx).Name, aGrid.Cols(iCol).Name)
            End If
        Next
    End Sub
End Class
End Namespace
