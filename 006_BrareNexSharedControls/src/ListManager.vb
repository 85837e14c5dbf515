' Wraps a PRListView in a user control that adds a ribbon toolbar of ten buttons and a status-bar
' label showing the item count. Most toolbar clicks only raise events, and the host does the work.
' Removing and moving items can instead be done by the control itself, controlled by AutoRemove
' and AutoMoveUpDown. ItemName and ItemsName supply the text for the tooltips and the count label,
' and DoCount refreshes that label after actions that may change the list. Export either hands
' workbook bytes to an ExcelReportPrompt dialog or writes a file chosen in a save dialog.
Imports System.ComponentModel
Imports System.Collections.ObjectModel
Imports BrareNex.Libraries
Imports BrareNex.SharedControls.ListViews
Imports BrareNex.WinForm
Imports BrareNex.SharedControls.CommonTypes
Imports BrareNex.SharedControls.Reporting

Public Class ListManager
    Inherits UserControl

    ''' <summary>
    ''' Re-raised from the inner list's SelectionChanged, with this control as sender.
    ''' </summary>
    Public Event SelectionChanged(ByRef sender As ListManager, ByRef listview As PRListView)

    Private _ItemName As String
    Private _ItemsName As String
    ''' <summary>
    ''' Holds the toolbar buttons in the same order as the ToolbarButtonEnum values; the
    ''' TextImageRelation setter loops over it.
    ''' </summary>
    Private _Buttons As ReadOnlyCollection(Of DevComponents.DotNetBar.ButtonItem)

    Private _AllowBatchEdit As Boolean
    Private _AllowBatchDelete As Boolean
    Private _AutoRemove As Boolean
    Private _AutoMoveUpDown As Boolean
    ''' <summary>
    ''' The constructor assigns this same value again through the property so that the button layout
    ''' is actually applied.
    ''' </summary>
    Private _TextImageRelation As TextImageRelation = TextImageRelation.ImageAboveText
    ''' <summary>
    ''' Pixel size passed to every Images call in InitImages.
    ''' </summary>
    Private _ImageSize As Integer = 16

    ''' <summary>
    ''' Created in InitLocalization and read by GetString for tooltips and count text, so it must
    ''' exist before ItemName or ItemsName is set.
    ''' </summary>
    Private resources As System.ComponentModel.ComponentResourceManager = Nothing


    ' **** Events ****

    Public Event OnEditItem(ByRef Item As PRListViewItem)
    Public Event OnEditItems(ByRef Items As PRSelectedListViewItemCollection)
    Public Event OnDelete(ByRef Items As PRSelectedListViewItemCollection)
    Public Event OnRemove(ByRef Items As PRSelectedListViewItemCollection)
    Public Event OnAfterRemove()
    Public Event OnNew()
    Public Event OnAdd()
    Public Event OnRefresh()
    Public Event OnPrintItem(ByVal Item As PRSelectedListViewItemCollection)
    ''' <summary>
    ''' Cancel is passed ByRef so a handler can set it to True and stop the export before any work
    ''' starts.
    ''' </summary>
    Public Event OnBeforeExport(ByRef Cancel As Boolean)
    ''' <summary>
    ''' Raised only on the path without the export dialog, and also when the user cancels the save
    ''' dialog.
    ''' </summary>
    Public Event OnAfterExport(ByVal FN As String)
    ''' <summary>
    ''' Position is -1 for up and 1 for down; raised whether or not the control moved the item
    ''' itself.
    ''' </summary>
    Public Event OnItemMove(Item As PRListViewItem, Position As Integer)

    Public Event LoadedRowFromTable(ByRef sender As PRListView, ByRef e As PopulateEventArgs)

    ''' <summary>
    ''' Values double as indexes into rbrMain.Items through the default Button property and match
    ''' the order of _Buttons.
    ''' </summary>
    Enum ToolbarButtonEnum
        [New] = 0
        Add = 1
        Edit = 2
        Delete = 3
        Remove = 4
        MoveUp = 5
        MoveDown = 6
        Print = 7
        Export = 8
        Refresh = 9
    End Enum

    ''' <summary>
    ''' Order matters: the resource manager must exist before the name setters use GetString, and
    ''' the bi* buttons must exist before _Buttons and TextImageRelation use them.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        InitLocalization()
        InitImages()

        ' Set through the field, because the ItemsName setter on the next line reapplies ItemName
        ' and builds every tooltip once.
        _ItemName = "Record"
        ItemsName = "Records"

        ' With MultiSelect off, AllowBatchEdit and AllowBatchDelete read as False whatever their
        ' stored flags are.
        MultiSelect = False

        _AllowBatchDelete = False
        _AllowBatchEdit = False

        _AutoRemove = True
        _AutoMoveUpDown = True

        ShowNew = True
        ShowEdit = True
        ShowDelete = True
        ShowRefresh = True

        ShowAdd = False
        ShowExport = False
        ShowPrint = False
        ShowRemove = False
        ShowMoveUpDown = False

        ' Built after InitializeComponent, because the bi* fields are created there.
        _Buttons = New ReadOnlyCollection(Of DevComponents.DotNetBar.ButtonItem)(New DevComponents.DotNetBar.ButtonItem() {biNew, biAdd, biEdit, biDelete, biRemove,
                                                                                                                                            biMoveUp, biMoveDown, biPrint, biExport, biRefresh})

        ' Must follow the _Buttons assignment, because the setter iterates Buttons.
        TextImageRelation = TextImageRelation.ImageAboveText
    End Sub

    ''' <summary>
    ''' Called from the constructor and again whenever ImageSize changes, so every button picks up
    ''' the new _ImageSize.
    ''' </summary>
    Private Sub InitImages()
        biNew.Image = Images.NewFile(_ImageSize)
        biAdd.Image = Images.Add(_ImageSize)
        biEdit.Image = Images.Edit(_ImageSize)
        biDelete.Image = Images.Delete(_ImageSize)
        biRemove.Image = Images.Remove(_ImageSize)
        biPrint.Image = Images.Print(_ImageSize)
        biExport.Image = Images.Excel(_ImageSize)
        biRefresh.Image = Images.Refresh(_ImageSize)
        biMoveUp.Image = Images.Arrow(DirectionEnum.Up, _ImageSize)
        biMoveDown.Image = Images.Arrow(DirectionEnum.Down, _ImageSize)
    End Sub

    Private Sub InitLocalization()
        resources = New System.ComponentModel.ComponentResourceManager(GetType(ListManager))
        resources.ApplyResources(Me.lblCount, "lblCount")
    End Sub

    ''' <summary>
    ''' Chooses the singular name only for exactly one item, so 1 gives "1 Record listed.", 3 gives
    ''' "3 Records listed." and 0 gives "0 Records listed."; the last word comes from resource key
    ''' "ItemsListed" with "listed." as the fallback.
    ''' </summary>
    Private Function CountItems() As String
        If lvwData.Items.Count = 1 Then
            Return "1 " & _ItemName & " " & GetString(resources, "ItemsListed", "listed.")
        Else
            Return lvwData.Items.Count.ToString.Trim & " " & _ItemsName & " " & GetString(resources, "ItemsListed", "listed.")
        End If
    End Function

    Public ReadOnly Property ListView As PRListView
        Get
            Return Me.lvwData
        End Get
    End Property

    Public ReadOnly Property ButtonBar As DevComponents.DotNetBar.RibbonBar
        Get
            Return Me.rbrMain
        End Get
    End Property

    Public ReadOnly Property Statusbar As DevComponents.DotNetBar.Bar
        Get
            Return Me.barStatus
        End Get
    End Property

    Public Property ItemName As String
        Get
            Return _ItemName
        End Get
        Set
            ' Export and Refresh tooltips use the plural _ItemsName, and all others use the
            ' singular.
            _ItemName = Value
            biAdd.Tooltip = FormatStr(GetString(resources, "tsbAdd.ToolTipText", "Add an existing {0}"), _ItemName)
            biNew.Tooltip = FormatStr(GetString(resources, "tsbNew.ToolTipText", "Create a New {0}"), _ItemName)
            biEdit.Tooltip = FormatStr(GetString(resources, "tsbEdit.ToolTipText", "Edit the selected {0}"), _ItemName)
            biDelete.Tooltip = FormatStr(GetString(resources, "tsbDelete.ToolTipText", "Delete the selected {0}"), _ItemName)
            biRemove.Tooltip = FormatStr(GetString(resources, "tsbRemove.ToolTipText", "Remove the selected {0}"), _ItemName)
            biPrint.Tooltip = FormatStr(GetString(resources, "tsbPrint.ToolTipText", "Print the selected {0}"), _ItemName)
            biExport.Tooltip = FormatStr(GetString(resources, "tsbExport.ToolTipText", "Export the list of {0}"), _ItemsName)
            biRefresh.Tooltip = FormatStr(GetString(resources, "tsbRefresh.ToolTipText", "Refresh the list of {0}"), _ItemsName)
            biMoveUp.Tooltip = FormatStr(GetString(resources, "tsbMoveUp.ToolTipText", "Move the selected {0} up"), _ItemName)
            biMoveDown.Tooltip = FormatStr(GetString(resources, "tsbMoveDown.ToolTipText", "Move the selected {0} down"), _ItemName)
        End Set
    End Property

    Public Property ItemsName As String
        Get
            Return _ItemsName
        End Get
        Set
            _ItemsName = Value
            ' Reassigning ItemName rebuilds the tooltips so the two plural ones pick up the new
            ' value; DoCount then updates the label.
            ItemName = _ItemName
            DoCount()
        End Set
    End Property

    <DefaultValue(False)>
    Public Property AllowBatchEdit As Boolean
        Get
            ' The stored flag applies only while MultiSelect is on, so turning MultiSelect on
            ' later reactivates a previously set flag.
            Return _AllowBatchEdit And MultiSelect
        End Get
        Set
            _AllowBatchEdit = Value
        End Set
    End Property

    <DefaultValue(False)>
    Public Property AllowBatchDelete As Boolean
        Get
            Return _AllowBatchDelete And MultiSelect
        End Get
        Set
            _AllowBatchDelete = Value
        End Set
    End Property

    <DefaultValue(False)>
    Public Property MultiSelect As Boolean
        Get
            Return lvwData.MultiSelect
        End Get
        Set
            lvwData.MultiSelect = Value
        End Set
    End Property

    <DefaultValue(True)>
    Public Property AutoRemove As Boolean
        Get
            Return _AutoRemove
        End Get
        Set
            _AutoRemove = Value
        End Set
    End Property

    <DefaultValue(True)>
    Public Property AutoMoveUpDown As Boolean
        Get
            Return _AutoMoveUpDown
        End Get
        Set
            _AutoMoveUpDown = Value
        End Set
    End Property

    <DefaultValue(True)>
    Public Property AllowColumnDragging As Boolean
        Get
            Return lvwData.AllowColumnDragging
        End Get
        Set
            lvwData.AllowColumnDragging = Value
        End Set
    End Property

    <DefaultValue(1)>
    Public Property AllowColumnSorting As ListViews.PRListView.ColumnSortingEnum
        Get
            Return lvwData.AllowColumnSorting
        End Get
        Set
            lvwData.AllowColumnSorting = Value
        End Set
    End Property

    <DefaultValue(True)>
    Public Property UseExportDialog As Boolean = True

    Public Property TextImageRelation As TextImageRelation
        Get
            Return _TextImageRelation
        End Get
        Set(ByVal value As TextImageRelation)
            _TextImageRelation = value
            ' Top with autosized sizing covers ImageAboveText and is the default; TextAboveImage
            ' only changes the position to Bottom.
            Dim Pos As DevComponents.DotNetBar.eImagePosition = DevComponents.DotNetBar.eImagePosition.Top
            Dim AutoSz As Boolean = True
            Select Case _TextImageRelation
                Case TextImageRelation.ImageBeforeText
                    Pos = DevComponents.DotNetBar.eImagePosition.Left
                    AutoSz = False
                Case TextImageRelation.TextBeforeImage
                    Pos = DevComponents.DotNetBar.eImagePosition.Right
                    AutoSz = False
                Case TextImageRelation.TextAboveImage
                    Pos = DevComponents.DotNetBar.eImagePosition.Bottom
            End Select

            ' Define image position for all buttons
            For idx As Integer = 0 To Buttons.Count - 1
                Buttons(idx).ImagePosition = Pos

                ' Sizes are recalculated right after the position change, so the sizes copied
                ' below reflect the new layout.
                Buttons(idx).RecalcSize()
            Next

            ' The side-by-side layouts (image left or right) let the ribbon autosize items; the
            ' stacked layouts keep fixed sizes instead.
            rbrMain.AutoSizeItems = Not AutoSz

            ' Redefine width of the first 3 buttons to be the same width as the Delete button
            If AutoSz Then
                ' For stacked layouts, the New, Add and Edit buttons take the Delete button's size
                ' so those buttons line up; sizes are read through the default indexer, which
                ' reads rbrMain.Items.
                Dim RestSz As Size = Me(ToolbarButtonEnum.Delete).Size
                For Each val As ToolbarButtonEnum In {ToolbarButtonEnum.Add, ToolbarButtonEnum.Edit, ToolbarButtonEnum.New}
                    Me(val).Size = RestSz
                Next
            End If

            rbrMain.AutoSize = True
        End Set
    End Property

    <DefaultValue(16)>
    Public Property ImageSize As Integer
        Get
            Return _ImageSize
        End Get
        Set(value As Integer)
            ' Stores the size first, because InitImages reads _ImageSize.
            _ImageSize = value
            InitImages()
        End Set
    End Property

    <DefaultValue(True)>
    Public Property ShowNew As Boolean
        Get
            ' Each Show* getter reports Enabled, and each setter sets both Visible and Enabled to
            ' the same value.
            Return biNew.Enabled
        End Get
        Set
            biNew.Enabled = Value
            biNew.Visible = Value
        End Set
    End Property

    <DefaultValue(False)>
    Public Property ShowAdd As Boolean
        Get
            Return biAdd.Enabled
        End Get
        Set
            biAdd.Visible = Value
            biAdd.Enabled = Value
        End Set
    End Property

    <DefaultValue(True)>
    Public Property ShowEdit As Boolean
        Get
            Return biEdit.Enabled
        End Get
        Set
            biEdit.Visible = Value
            biEdit.Enabled = Value
        End Set
    End Property

    <DefaultValue(True)>
    Public Property ShowDelete As Boolean
        Get
            Return biDelete.Enabled
        End Get
        Set
            biDelete.Visible = Value
            biDelete.Enabled = Value
            ' When Delete is hidden, Remove starts a new button group.
            biRemove.BeginGroup = Not Value
        End Set
    End Property

    <DefaultValue(False)>
    Public Property ShowRemove As Boolean
        Get
            Return biRemove.Enabled
        End Get
        Set(ByVal value As Boolean)
            biRemove.Visible = value
            biRemove.Enabled = value
        End Set
    End Property

    <DefaultValue(False)>
    Public Property ShowPrint As Boolean
        Get
            Return biPrint.Enabled
        End Get
        Set
            biPrint.Visible = Value
            biPrint.Enabled = Value
        End Set
    End Property

    <DefaultValue(False)>
    Public Property ShowExport As Boolean
        Get
            Return biExport.Enabled
        End Get
        Set
            biExport.Visible = Value
            biExport.Enabled = Value
        End Set
    End Property

    <DefaultValue(True)>
    Public Property ShowRefresh As Boolean
        Get
            Return biRefresh.Enabled
        End Get
        Set
            biRefresh.Visible = Value
            biRefresh.Enabled = Value
        End Set
    End Property

    Public Property ShowLastSep() As Boolean = False

    <DefaultValue(False)>
    Public Property ShowMoveUpDown As Boolean
        Get
            ' Reads only the Move Down button; the setter keeps both move buttons in step.
            Return biMoveDown.Enabled
        End Get
        Set
            biMoveDown.Enabled = Value
            biMoveDown.Visible = Value
            biMoveUp.Enabled = Value
            biMoveUp.Visible = Value
        End Set
    End Property

    Private Sub tsbNew_Click(sender As Object, e As EventArgs) Handles biNew.Click
        ' DoCount runs after the event so a handler that adds rows is reflected in the label.
        RaiseEvent OnNew()
        DoCount()
    End Sub

    Private Sub tsbAdd_Click(sender As Object, e As EventArgs) Handles biAdd.Click
        RaiseEvent OnAdd()
        DoCount()
    End Sub

    Private Sub tsbEdit_Click(sender As Object, e As EventArgs) Handles biEdit.Click
        ' With no selection nothing happens; one item raises OnEditItem, and several raise
        ' OnEditItems only when AllowBatchEdit is true.
        If lvwData.SelectedItems.Count = 0 Then Exit Sub
        If lvwData.SelectedItems.Count = 1 Then
            RaiseEvent OnEditItem(lvwData.SelectedItems(0))
        Else
            If AllowBatchEdit Then
                RaiseEvent OnEditItems(lvwData.SelectedItems)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Activating a single item edits it directly, without looking at the selection count.
    ''' </summary>
    Private Sub lvwData_ItemActivated(ByRef sender As PRListView, ByRef Item As PRListViewItem) Handles lvwData.ItemActivated
        RaiseEvent OnEditItem(Item)
    End Sub

    ''' <summary>
    ''' Activating several items edits them only when batch edit is allowed; otherwise the
    ''' activation is ignored.
    ''' </summary>
    Private Sub lvwData_ItemsActivated(ByRef sender As PRListView) Handles lvwData.ItemsActivated
        If AllowBatchEdit Then
            RaiseEvent OnEditItems(lvwData.SelectedItems)
        End If
    End Sub

    ''' <summary>
    ''' The control never deletes rows itself; handlers receive the selection collection even for
    ''' one item, and multiple items are passed only when AllowBatchDelete is true.
    ''' </summary>
    Private Sub tsbDelete_Click(sender As Object, e As EventArgs) Handles biDelete.Click
        If lvwData.SelectedItems.Count = 0 Then Exit Sub
        If lvwData.SelectedItems.Count = 1 Then
            RaiseEvent OnDelete(lvwData.SelectedItems)
        Else
            If AllowBatchDelete Then
                RaiseEvent OnDelete(lvwData.SelectedItems)
            End If
        End If
        DoCount()
    End Sub

    Private Sub tsbRemove_Click(sender As Object, e As EventArgs) Handles biRemove.Click
        If lvwData.SelectedItems.Count = 0 Then Exit Sub
        ' With AutoRemove off, the host decides what to remove through OnRemove, and OnAfterRemove
        ' is not raised.
        If Not _AutoRemove Then
            RaiseEvent OnRemove(lvwData.SelectedItems)
        Else
            On Error Resume Next

            ' Walks the selection from last to first so that removing an item doesn't shift the
            ' entries still to be visited.
            For idx As Integer = lvwData.SelectedItems.Count - 1 To 0 Step -1
                lvwData.Items.RemoveAt(lvwData.SelectedItems(idx).Index)
            Next

            RaiseEvent OnAfterRemove()
        End If
        DoCount()
    End Sub

    Private Sub tsbPrint_Click(sender As Object, e As EventArgs) Handles biPrint.Click
        ' Raised even when nothing is selected, with the selection collection passed as is.
        RaiseEvent OnPrintItem(lvwData.SelectedItems)
    End Sub

    Private Sub tsbRefresh_Click(sender As Object, e As EventArgs) Handles biRefresh.Click
        RaiseEvent OnRefresh()
        DoCount()
    End Sub

    Private Sub tsbExport_Click(sender As Object, e As EventArgs) Handles biExport.Click
        Dim Cancel As Boolean = False
        RaiseEvent OnBeforeExport(Cancel)
        If Cancel Then Exit Sub

        ' DoEvents lets the wait cursor show before the export work, which may take a while.
        Me.Cursor = Cursors.WaitCursor
        Application.DoEvents()

        If UseExportDialog Then
            Dim frmV As ExcelReportPrompt = Nothing
            Try
                ' The workbook bytes use _ItemsName and the 2007 format, matching the "xlsx"
                ' extension passed to the prompt.
                Dim bytes() = lvwData.SaveToExcel_Array(_ItemsName, 2007)
                frmV = New ExcelReportPrompt(bytes, True, "xlsx")
            Catch ex As Exception
                ' A failure while building the bytes is shown in the same prompt, built from the
                ' exception instead of the data.
                frmV = New ExcelReportPrompt(ex, True)
            Finally
                ' The Finally block shows the prompt whether the bytes or the exception was used
                ' to build it.
                frmV.ShowDialog()
                frmV.Dispose()
                frmV = Nothing
            End Try
        Else
            Try
                Dim FD As New System.Windows.Forms.SaveFileDialog
                FD.Filter = "MS Excel 2007 Workbooks|*.xlsx|MS Excel 2003 Workbooks|*.xls"
                FD.Title = "Export to Excel"
                If FD.ShowDialog = Windows.Forms.DialogResult.OK Then
                    ' The user is asked to open the file only when SaveToExcel returns True;
                    ' Process.Start opens it with the application associated with the file type.
                    If lvwData.SaveToExcel(FD.FileName, _ItemsName) Then
                        If MsgBox("The file was successfully saved.  Would you like to open it now?", MsgBoxStyle.Information Or MsgBoxStyle.YesNo,
                                  "Excel Export Result") = MsgBoxResult.Yes Then
                            Process.Start(FD.FileName)
                        End If
                    End If
                End If
                RaiseEvent OnAfterExport(FD.FileName)
            Catch ex As Exception
                ' Any error on this path, including during saving, is shown in an ErrorBox titled
                ' with the plural item name.
                ErrorBox.Show(ex, "Error Exporting " & _ItemsName, Nothing)
            End Try

        End If

        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Updates the list item matching the row's primary key, or adds one if it is missing. StoreRow
    ''' is passed through to Populate. Both branches raise LoadedRowFromTable with the item, row,
    ''' index and current count. For example, if key 42 is absent from a five-item list, a new item
    ''' is added, its Index becomes idx, and the count passed is 6.
    ''' </summary>
    Public Sub RefreshItem(ByVal Row As DataRow, Optional StoreRow As Boolean = False)
        ' The key column value is converted with CInt, so the primary key must convert to an
        ' Integer.
        Dim MyKey As Integer = CInt(Row(ListView.PrimaryKeyColumn.FieldName))
        ' IndexOf is called with the key, not an item, and a negative result means no item has
        ' that key.
        Dim idx = lvwData.Items.IndexOf(MyKey)

        If idx >= 0 Then
            lvwData.Items(idx).Populate(Row, StoreRow)
            RaiseEvent LoadedRowFromTable(lvwData, New PopulateEventArgs(lvwData.Items(idx), Row, idx, lvwData.Items.Count))
        Else
            Dim itm = lvwData.Items.Add(MyKey)
            itm.Populate(Row, StoreRow)
            idx = itm.Index
            itm = Nothing
            RaiseEvent LoadedRowFromTable(lvwData, New PopulateEventArgs(lvwData.Items(idx), Row, idx, lvwData.Items.Count))
        End If
    End Sub

    ''' <summary>
    ''' Public so hosts can refresh the label after loading data themselves, since only toolbar
    ''' actions call it here.
    ''' </summary>
    Public Sub DoCount()
        lblCount.Text = CountItems()
    End Sub

    ''' <summary>
    ''' Forwards rows loaded by the list itself, so hosts get one event for both list loads and
    ''' RefreshItem.
    ''' </summary>
    Private Sub lvwData_LoadedRowFromTable(ByRef sender As PRListView, ByRef e As PopulateEventArgs) Handles lvwData.LoadedRowFromTable
        RaiseEvent LoadedRowFromTable(sender, e)
    End Sub

    ''' <summary>
    ''' As the Default property it allows me(ToolbarButtonEnum.Delete); it indexes rbrMain.Items by
    ''' enum value, so the ribbon's item order must match the enum.
    ''' </summary>
    Default ReadOnly Property Button(ByVal Idx As ToolbarButtonEnum) As DevComponents.DotNetBar.ButtonItem
        Get
            Return rbrMain.Items(Idx)
        End Get
    End Property

    Public ReadOnly Property Buttons As ReadOnlyCollection(Of DevComponents.DotNetBar.ButtonItem)
        Get
            Return _Buttons
        End Get
    End Property

    Private Sub tsbMoveUp_Click(sender As Object, e As EventArgs) Handles biMoveUp.Click
        ' Moves apply only when exactly one item is selected; with AutoMoveUpDown off, the host
        ' must do the move in its OnItemMove handler.
        If lvwData.SelectedItems.Count <> 1 Then Exit Sub
        If _AutoMoveUpDown Then
            lvwData.SelectedItems(0).MoveUp()
        End If
        RaiseEvent OnItemMove(lvwData.SelectedItems(0), -1)
    End Sub

    Private Sub tsbMoveDown_Click(sender As Object, e As EventArgs) Handles biMoveDown.Click
        ' Same rules as Move Up, but the item moves down and the position passed is 1.
        If lvwData.SelectedItems.Count <> 1 Then Exit Sub
        If _AutoMoveUpDown Then
            lvwData.SelectedItems(0).MoveDown()
        End If
        RaiseEvent OnItemMove(lvwData.SelectedItems(0), 1)
    End Sub

    Private Sub lvwData_SelectionChanged(ByRef sender As PRListView) Handles lvwData.SelectionChanged
        ' Passes this control as sender along with the inner list.
        RaiseEvent SelectionChanged(Me, sender)
    End Sub
End Class
