' Shared WinForms helpers with no state of their own. They fill data-request field lists from list
' views, run the connection-builder dialog and copy its choices back into a connection object, and
' search sequences of combo items. They also apply localized resources, host forms inside tabs and
' export a C1FlexGrid to Excel through Syncfusion XlsIO. The export runs in one order: SaveToExcel
' picks the file and format, SaveToExcel_Array builds the workbook in memory, and SaveWorksheet
' writes cells and styles, then merges the ranges found by GetMergedRanges and sizes the columns
' last.
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Editor
Imports C1.Win.C1SpellChecker
Imports DevComponents.DotNetBar
Imports DevComponents.Editors
Imports DevComponents.Tree
Imports System.IO
Imports Syncfusion.XlsIO
Imports BrareNex.Common.Extensions

Namespace CommonTypes

Public Module CommonMod

  ''' <summary>
  ''' Loads the field list of a list view into a data request.
  ''' </summary>
  Public Sub LoadFieldList(ByRef Req As Libraries.TransportObjects.DataListRequest, Lvw As ListViews.PRListView, Optional ClearFirst As Boolean = True)

    ' Add the primary key column
    If ClearFirst Then Req.FieldList.Clear()
    ' The key field goes first, so the request lists it ahead of the visible columns. Nothing here
    ' removes duplicates, so a key column that is also in Columns appears twice.
    If Lvw.PrimaryKeyColumn.FieldName.Trim <> "" Then Req.FieldList.Add(Lvw.PrimaryKeyColumn.FieldName)

    ' Add other list fields
    For I As Integer = 0 To Lvw.Columns.Count - 1
      ' Columns with a blank field name are skipped, and the names that are kept are trimmed
      ' before they are added.
      If Not Lvw.Columns(I).FieldName.Trim = "" Then Req.FieldList.Add(Lvw.Columns(I).FieldName.Trim)
    Next

  End Sub


  ''' <summary>
  ''' Returns True only when the builder returns a connection. In that case cn is given the new
  ''' type, connection string and data source, and no other property of cn is changed.
  ''' </summary>
  Public Function Show_Build(ByRef cn As Libraries.dbConnectionBase, Optional ConnectionStringOnly As Boolean = True, Optional AllowOnlySQL As Boolean = False) As Boolean
    Show_Build = False
    ' The dialog works on this separate instance. The caller's cn is written only inside the If
    ' block below, so cancelling leaves it as it was.
    Dim c As New Libraries.dbConnectionBase(cn)
    ' The second argument is the inverse of ConnectionStringOnly, so the default call passes
    ' False.
    c = dbConnectionBuilder.Show_Build(c, Not ConnectionStringOnly, AllowOnlySQL, Nothing, True, False)
    If c IsNot Nothing Then
      Show_Build = True
      cn.ConnectionType = c.ConnectionType
      cn.ConnectionString = c.ConnectionString
      cn.DataSource = c.DataSource
    End If
  End Function


  ''' <summary>
  ''' The dialog is seeded from cn and the connection it builds is used to list field names. On
  ''' cancel or on an error, the result is Nothing, and errors are reported through ErrorBox instead
  ''' of being thrown.
  ''' </summary>
  Public Function Show_GetFieldNames(ByRef cn As Libraries.dbConnectionBase, Optional UpdateConnectionDetails As Boolean = True) As List(Of String)
    Dim Box As dbConnectionBuilder = Nothing
    Try
      Box = New dbConnectionBuilder(True)
      With Box
        ' The names cross over here: the dialog's DataSource holds cn.ConnectionType, and its
        ' SqlSelect holds cn.DataSource. The write-back below reverses the same mapping.
        .DataSource = cn.ConnectionType
        .ConnectionString = cn.ConnectionString
        .SqlSelect = cn.DataSource

        If .ShowDialog() = DialogResult.OK Then
          If UpdateConnectionDetails Then
            cn.ConnectionType = .DataSource
            cn.ConnectionString = .ConnectionString
            cn.DataSource = .SqlSelect
          End If
          ' Field names come from the dialog's own Connection, so they reflect what the user chose
          ' even when UpdateConnectionDetails is False and cn is left unchanged.
          Return .Connection.GetProvider.ListFieldNames(.Connection)
        Else
          Return Nothing
        End If
      End With
    Catch ex As Exception
      ErrorBox.Show(ex, "Error Occurred - dbConnection.GetFieldNames()", Nothing)
      Return Nothing
    Finally
      ' The dialog is disposed on every path, including OK, cancel and a caught error.
      Box.Dispose()
      Box = Nothing
    End Try
  End Function

  ''' <summary>
  ''' Follows the same flow as Show_GetFieldNames, but returns the rows as a DataTable from the
  ''' provider. It returns Nothing on cancel or after a reported error.
  ''' </summary>
  Public Function Show_GetData(ByRef cn As Libraries.dbConnectionBase, Optional UpdateConnectionDetails As Boolean = True) As DataTable
    Dim Box As dbConnectionBuilder = Nothing
    Try
      Box = New dbConnectionBuilder(True)
      With Box
        .DataSource = cn.ConnectionType
        .ConnectionString = cn.ConnectionString
        .SqlSelect = cn.DataSource

        If .ShowDialog() = DialogResult.OK Then
          If UpdateConnectionDetails Then
            cn.ConnectionType = .DataSource
            cn.ConnectionString = .ConnectionString
            cn.DataSource = .SqlSelect
          End If
          ' The table is read through the dialog's connection, whether or not cn was updated.
          Return .Connection.GetProvider.GetDataTable(.Connection)
        Else
          Return Nothing
        End If
      End With
    Catch ex As Exception
      ErrorBox.Show(ex, "Error Occurred - dbConnection.GetData()", Nothing)
      Return Nothing
    Finally
      Box.Dispose()
      Box = Nothing
    End Try
  End Function


  ''' <summary>
  ''' A linear scan that returns the position of the first item with a matching ID, or -1 when none
  ''' matches or Source is empty.
  ''' </summary>
  Public Function IndexOf(Source As IEnumerable(Of Libraries.ComboItem), ID As Integer) As Integer
    For I As Integer = 0 To Source.Count - 1
      If Source(I).ID = ID Then Return I
    Next
    Return -1
  End Function
  Public Function IndexOf(Source As IEnumerable(Of Libraries.ComboItem), Code As String, Optional CaseSensitive As Boolean = True) As Integer
    For I As Integer = 0 To Source.Count - 1
      ' AndAlso binds tighter than OrElse, so exactly one branch applies. Without case
      ' sensitivity, both sides are lowered, so "ab" matches "AB".
      If CaseSensitive AndAlso Source(I).Code = Code OrElse
        Not CaseSensitive AndAlso Source(I).Code.ToLower = Code.ToLower Then Return I
    Next
    Return -1
  End Function
  ''' <summary>
  ''' Returns the first item whose Text matches. By default the match is exact and ignores case, and
  ''' the result is -1 when nothing matches.
  ''' </summary>
  Public Function FindText(Source As IEnumerable(Of Libraries.ComboItem), Text As String, Optional ExactMatch As Boolean = True,
                           Optional CaseSensitive As Boolean = False) As Integer
    For I As Integer = 0 To Source.Count - 1
      Dim txt As String = Text, I_Value As String = Source(I).Text
      If Not CaseSensitive Then
        txt = txt.ToLower
        I_Value = I_Value.ToLower
      End If
      ' A partial match uses Contains. For example, Text "ann" finds "Joanne". An empty Text
      ' matches the first item, because every string contains the empty string.
      If ExactMatch AndAlso txt = I_Value OrElse
        Not ExactMatch AndAlso I_Value.Contains(txt) Then Return I
    Next
    Return -1
  End Function

  Public Sub SetActiveSpellChecking(SpellChecker As C1SpellChecker, TextCtl As PRTextbox, SpellChecking As Boolean)
    ' Spell checking is attached to the wrapped Base control, not to the PRTextbox itself.
    SpellChecker.SetActiveSpellChecking(TextCtl.Base, SpellChecking)
  End Sub

  Public Function GetString(Src As System.ComponentModel.ComponentResourceManager, name As String, DefaultValue As String) As String
    Dim Ret As Object = Src.GetString(name)
    ' GetString returns Nothing for a missing resource name, and that is when DefaultValue is
    ' returned.
    If Ret Is Nothing Then Return DefaultValue Else Return Ret.ToString
  End Function

' -----------------------------------------------------------------------------
  ''' <summary>
  ''' Applies the language resources to all the specified controls
  ''' </summary>
  ''' <param name="Src">The resource manager to pull the localized resource from</param>
  ''' <param name="Controls">The list of controls to apply the localization to</param>
  Public Sub ApplyResources(Src As System.ComponentModel.ComponentResourceManager, ParamArray Controls() As Control)
    For I As Integer = 0 To Controls.Count - 1
      ' Each control's Name is the resource key prefix, so resource entries must use the control's
      ' current name.
      Src.ApplyResources(Controls(I), Controls(I).Name)
    Next
  End Sub
  Public Sub ApplyResources(Src As System.ComponentModel.ComponentResourceManager, ParamArray Controls() As DevComponents.DotNetBar.BaseItem)
    For I As Integer = 0 To Controls.Count - 1
      Src.ApplyResources(Controls(I), Controls(I).Name)
    Next
  End Sub


  ''' <summary>
  ''' The values are stored as a Byte. DoNothing is 0, which is also the enum's default value.
  ''' </summary>
  Public Enum OnDuplicateTabEnum As Byte
    '''<summary>The tab will be created regardless of a pre-existing tab with the same form and name.</summary>
    AddAnyway = 1
    '''<summary>No new tab will be added if a tab with the same form and name exists. Nothing is returned.</summary>
    DoNothing = 0
    '''<summary>No new tab will be added. An existing tab with the same form and name will be returned.</summary>
    ReturnExistingTab = 2
    '''<summary>Any existing tabs with the same name will be removed. A new tab will be added for this form.</summary>
    RemoveExistingTabFirst = 3
  End Enum
  ''' <summary>
  ''' Adds a form as a top-level tabitem on the tabcontrol.
  ''' </summary>
  ''' <param name="tabCtl">the tab control to add the new tab to</param>
  ''' <param name="Frm">the form to place on the new tab</param>
  ''' <param name="OnDuplicate">specifies what to do if a tab has already been added using this form
  ''' and name</param>
  ''' <param name="SelectNewTab">Optional. Indicates whether to select the new tab after creating it.
  ''' If <c>OnDuplicate</c> is <see cref="OnDuplicateTabEnum.ReturnExistingTab"/> and SelectNewTab is
  ''' true, then the existing tab will be selected.</param>
  Public Function AddForm(tabCtl As SuperTabControl, Frm As Form, Optional OnDuplicate As OnDuplicateTabEnum = OnDuplicateTabEnum.RemoveExistingTabFirst, Optional SelectNewTab As Boolean = True) As SuperTabItem
    ' Check for existing tab with this form
    Dim tabName As String = "tbi_Frm_" + Frm.Name + Frm.AccessibleName, ExistingTabIndex As Integer = -1
    ' The tab name joins the form's Name and AccessibleName. For example, frmOrders with
    ' AccessibleName "42" gives "tbi_Frm_frmOrders42", so two instances of one form can have
    ' separate tabs. Only the first match is recorded.
    For I As Integer = 0 To tabCtl.Tabs.Count - 1
      If tabCtl.Tabs(I).Name = tabName Then ExistingTabIndex = I : Exit For
    Next
    ' The first true case wins. Because ExistingTabIndex < 0 is tested first, the later cases
    ' always have a valid index to work with.
    Select Case True
      Case ExistingTabIndex < 0, OnDuplicate = OnDuplicateTabEnum.AddAnyway
        ' now just add it below
      Case OnDuplicate = OnDuplicateTabEnum.DoNothing
        Return Nothing
      Case OnDuplicate = OnDuplicateTabEnum.ReturnExistingTab
        ' bring the existing tab forward and return it
        If SelectNewTab Then tabCtl.SelectedTabIndex = ExistingTabIndex
        Return CType(tabCtl.Tabs(ExistingTabIndex), SuperTabItem)
      ' Only the first tab with this name is removed.
      Case OnDuplicate = OnDuplicateTabEnum.RemoveExistingTabFirst
        ' remove the tab, then add a new one
        tabCtl.Tabs.RemoveAt(ExistingTabIndex)
    End Select

    ' Add the new tab
    Dim NewTab As SuperTabItem = tabCtl.CreateTab(Frm.Text, 0)
    ' The form's icon is rendered at 16 pixels for the tab image.
    NewTab.Image = Common.GetIconImage(Frm.Icon, 16)
    NewTab.Name = tabName
    Frm.FormBorderStyle = FormBorderStyle.None
    ' A form must stop being top-level before it can be added to another control's Controls
    ' collection; otherwise WinForms throws.
    Frm.TopLevel = False
    Frm.Size = New Size(1, 1)
    NewTab.AttachedControl.Controls.Add(Frm)
    ' Dock is set after the form is parented, so it fills the tab's attached panel.
    Frm.Dock = DockStyle.Fill
    Frm.Visible = True
    ' CreateTab was given insert position 0, so the new tab sits at index 0.
    If SelectNewTab Then tabCtl.SelectedTabIndex = 0
    Return NewTab

  End Function


  Public Function CaptureToImage(Source As IWin32Window) As Image
    ' The window is captured through its handle.
    Return BrareNex.Common.Helpers.Imaging.CaptureWindow(Source.Handle)
  End Function


#Region " Excel Export Functions "

  ''' <summary>
  ''' Collects each distinct multi-cell merged range in the grid. Every cell is queried, so a merge
  ''' across cells (0,0) to (0,2) is returned three times, and the Contains check keeps only one
  ''' copy.
  ''' </summary>
  Public Function GetMergedRanges(Source As C1FlexGrid) As List(Of CellRange)
    Dim Ret As New List(Of CellRange)
    For row As Integer = 0 To Source.Rows.Count - 1
      For col As Integer = 0 To Source.Cols.Count - 1
        Dim rng As CellRange = Source.GetMergedRange(row, col)
        ' This depends on CellRange equality to spot a range that was already found, and each
        ' lookup scans the list.
        If Not rng.IsSingleCell AndAlso Not Ret.Contains(rng) Then Ret.Add(rng)
      Next
    Next
    Return Ret
  End Function

  Public Sub SaveWorksheet(ByVal Grd As C1FlexGrid, ByRef sht As IWorksheet, Optional ByVal IgnoreStyles As Boolean = False)
    '-----------------------------------------------------------------------
    For R As Integer = 0 To Grd.Rows.Count - 1
      If Not Grd.Rows(R).Visible Then
        ' XlsIO rows and columns start at 1, hence R + 1. Hidden grid rows become zero-height
        ' rows.
        sht.SetRowHeightInPixels(R + 1, 0)
      ElseIf Grd.Rows(R).Height > 0 Then
        ' Rows with no explicit height keep the sheet's default height.
        sht.SetRowHeightInPixels(R + 1, Grd.Rows(R).Height)
      End If
      For C As Integer = 0 To Grd.Cols.Count - 1
        ' create the cell object
        Dim cell As IRange = sht.Range(R + 1, C + 1)

        '---------------------------------------------------------------------
        If Grd.Tree.Column = C Then
          'added for Grouping errors
          If Grd.Rows(R).Node IsNot Nothing AndAlso Grd.Rows(R).Node.Level > 0 Then
            ' In the tree column, nodes below the top level are indented by their node level.
            cell.IndentLevel = Grd.Rows(R).Node.Level
          End If
        End If
        ' MigrantRange is pointed at the current cell, so the Text and Number writes below land at
        ' (R + 1, C + 1).
        sht.MigrantRange.ResetRowColumn(R + 1, C + 1)

        ' Check states are exported as text: Checked and TSChecked become "x", while Unchecked,
        ' TSUnchecked and TSGrayed become a single space. Both are centred.
        If Grd.GetCellCheck(R, C).IsIn(CheckEnum.Checked, CheckEnum.TSChecked) Then
          sht.MigrantRange.Text = "x"
          DirectCast(cell.CellStyle, IExtendedFormat).HorizontalAlignment = ExcelHAlign.HAlignCenter
        ElseIf Grd.GetCellCheck(R, C).IsIn(CheckEnum.Unchecked, CheckEnum.TSUnchecked, CheckEnum.TSGrayed) Then
          sht.MigrantRange.Text = " "
          DirectCast(cell.CellStyle, IExtendedFormat).HorizontalAlignment = ExcelHAlign.HAlignCenter

        ElseIf Grd.GetData(R, C) Is Nothing OrElse IsDBNull(Grd.GetData(R, C)) Then
          '  nop
        Else
          ' Determine the data type of the data being added and set it
          If R >= Grd.Rows.Fixed AndAlso Not Grd.Cols(C).DataType Is Nothing AndAlso Grd.Cols(C).DataType.ToSqlDbType(SqlDbType.Variant) = SqlDbType.DateTime Then
            ' Typed conversion applies only below the fixed rows, so header captions always stay
            ' as text.
            cell.DateTime = Grd.GetData(R, C)
          ElseIf R >= Grd.Rows.Fixed AndAlso Not Grd.Cols(C).DataType Is Nothing AndAlso Grd.Cols(C).DataType.ToSqlDbType(SqlDbType.Variant).IsNumeric Then
            ' Val reads the leading numeric part of the value's text; text with no leading number
            ' becomes 0.
            sht.MigrantRange.Number = Val(Grd.GetData(R, C))
          Else
            ' Columns that are neither date nor numeric, and all fixed rows, are written as text.
            sht.MigrantRange.Text = Grd.GetData(R, C).ToString
          End If
        End If

        ' With IgnoreStyles on, row 0 is still styled, so the header keeps its formatting.
        If IgnoreStyles AndAlso Not R = 0 Then
          ' nop
        Else
          ' set up cell data format and move to the next column
          DirectCast(cell.CellStyle, IExtendedFormat).Font.RGBColor = Grd.GetCellStyleDisplay(R, C).ForeColor

          DirectCast(cell.CellStyle, IExtendedFormat).Font.Bold = Grd.GetCellStyleDisplay(R, C).Font.Bold
          cell.WrapText = Grd.GetCellStyleDisplay(R, C).WordWrap

          Dim themeback As Color = Grd.GetCellStyleDisplay(R, C).BackColor
          ' An explicit cell style's back colour takes precedence over the display style's colour.
          If Grd.GetCellStyle(R, C) IsNot Nothing Then
            themeback = Grd.GetCellStyle(R, C).BackColor
          End If
          ' Selection highlight colours are swapped for the Normal style's colours, so the current
          ' selection does not end up in the exported sheet.
          If themeback = SystemColors.Highlight OrElse Grd.GetCellStyleDisplay(R, C).ForeColor = SystemColors.HighlightText Then
            themeback = Grd.Styles(CellStyleEnum.Normal).BackColor
            DirectCast(cell.CellStyle, IExtendedFormat).Font.RGBColor = Grd.Styles(CellStyleEnum.Normal).ForeColor
          ElseIf themeback = SystemColors.Control Then '--------------------> was ControlLight, but sheet was too light
            themeback = Color.Silver
          ElseIf themeback = Color.Beige Then '--------------------> causes Invalid RGB Color error in xlsio
            themeback = Color.LightYellow
          End If
          ' White and Window backgrounds are left unset, so those cells keep Excel's default fill.
          If Not themeback.IsIn(Color.White, SystemColors.Window) AndAlso Not themeback.Name = "0" Then
            DirectCast(cell.CellStyle, IExtendedFormat).Color = themeback
          End If

          Dim themeborder As Color = Grd.GetCellStyleDisplay(R, C).Border.Color
          ' ControlDark borders are exported as DarkGray, and borders in the plain Control colour
          ' are left out.
          If themeborder = SystemColors.ControlDark Then themeborder = Color.DarkGray
          If Not themeborder = System.Drawing.SystemColors.Control Then
            cell.BorderAround(ExcelLineStyle.Thin, themeborder)
          End If
        End If 'If Not IgnoreStyles...

        ' Column alignment is set once, during the pass over row 0. TextAlignEnum names such as
        ' LeftCenter or RightBottom are mapped by their prefix, and General values leave Excel's
        ' default.
        If R = 0 Then
          With sht.Columns(C)
            Dim align As C1.Win.C1FlexGrid.TextAlignEnum = Grd.Cols(C).TextAlign
            If align.ToString.StartsWith("Left") Then
              .HorizontalAlignment = ExcelHAlign.HAlignLeft
            ElseIf align.ToString.StartsWith("Center") Then
              .HorizontalAlignment = ExcelHAlign.HAlignCenter
            ElseIf align.ToString.StartsWith("Right") Then
              .HorizontalAlignment = ExcelHAlign.HAlignRight
            End If
          End With
        End If

      Next

    Next
    ' Merge the cell ranges for those marked as merged
    Dim FlatRan As List(Of CellRange) = GetMergedRanges(Grd)
    ' Merging happens after all values are written, and each grid index is shifted by one for
    ' XlsIO.
    For i As Integer = 0 To FlatRan.Count - 1
      sht.Range(FlatRan(i).r1 + 1, FlatRan(i).c1 + 1, FlatRan(i).r2 + 1, FlatRan(i).c2 + 1).Merge(False)
    Next i

    For C As Integer = 0 To Grd.Cols.Count - 1
      If Grd.Cols(C).Visible Then
        ' A negative grid width means the column has no set width, so Excel auto-fits it. Hidden
        ' columns are given zero width.
        If Grd.Cols(C).Width < 0 Then
          sht.AutofitColumn(C + 1)
        Else
          sht.SetColumnWidthInPixels(C + 1, Grd.Cols(C).Width)
        End If
      Else
        sht.SetColumnWidthInPixels(C + 1, 0)
      End If
    Next

  End Sub

  ''' <summary>
  ''' Builds a single-sheet workbook from the grid and returns it as bytes.
  ''' </summary>
  Public Function SaveToExcel_Array(ByVal Grd As C1FlexGrid, Optional ByVal SheetName As String = "Sheet1",
                                    Optional ByVal ExcelVersion As Integer = 2003, Optional Compression As Byte = 5) As Byte()
    Dim ExcelEngine As Syncfusion.XlsIO.ExcelEngine = Nothing, Excel As Syncfusion.XlsIO.IApplication
    Try
      ExcelEngine = New Syncfusion.XlsIO.ExcelEngine()
      Excel = ExcelEngine.Excel
      ' Compression levels map as 0 to none, 5 to normal and 9 to best. Any other value, such as
      ' 3, uses BestSpeed.
      If Compression = 0 Then
        Excel.CompressionLevel = Syncfusion.Compression.CompressionLevel.NoCompression
      ElseIf Compression = 5 Then
        Excel.CompressionLevel = Syncfusion.Compression.CompressionLevel.Normal
      ElseIf Compression = 9 Then
        Excel.CompressionLevel = Syncfusion.Compression.CompressionLevel.Best
      Else
        Excel.CompressionLevel = Syncfusion.Compression.CompressionLevel.BestSpeed
      End If
      Dim wb As Syncfusion.XlsIO.IWorkbook
      wb = Excel.Workbooks.Create(New String() {SheetName})
      ' Any version from 2007 upward produces the Excel 2010 format; anything lower produces
      ' 97-2003.
      If ExcelVersion >= 2007 Then
        wb.Version = Syncfusion.XlsIO.ExcelVersion.Excel2010
      Else
        wb.Version = Syncfusion.XlsIO.ExcelVersion.Excel97to2003
      End If
      Dim ws As Syncfusion.XlsIO.IWorksheet
      ws = wb.Worksheets(0)

      ws.IsStringsPreserved = False

      ' Styles are included, because IgnoreStyles is left at False.
      CommonMod.SaveWorksheet(Grd, ws)

      Dim Str As New MemoryStream
      wb.SaveAs(Str, Syncfusion.XlsIO.ExcelSaveType.SaveAsXLS)

      Str.Close()
      ' MemoryStream.ToArray still returns the contents after Close.
      Return Str.ToArray()
    Catch ex As Exception
      Throw ex
    Finally
      If Not ExcelEngine Is Nothing Then
        ' This is set before disposal so that disposing an unsaved workbook, for example after an
        ' error, does not raise an exception of its own.
        ExcelEngine.ThrowNotSavedOnDestroy = False
        ExcelEngine.Dispose()
      End If
      Excel = Nothing
      ExcelEngine = Nothing
    End Try
  End Function

' -----------------------------------------------------------------------------
  Public Function SaveToExcel(ByVal Grd As C1FlexGrid,
       Optional ByVal FN As String = "", Optional ByVal SheetName As String = "Sheet1",
       Optional ByVal PromptToOpen As Boolean = False) As Boolean
    Try
      ' An empty FN opens a save dialog, and cancelling it returns False without writing anything.
      If FN = "" Then
        Dim fDlg As New SaveFileDialog() With {
            .Title = "Export to Excel",
            .Filter = "MS Excel 97-2003 Workbooks|*.xls|MS Excel 2007/10 Workbooks|*.xlsx"
            }
        If fDlg.ShowDialog = DialogResult.Cancel Then Return False
        FN = fDlg.FileName
      End If
      Dim ExcelVer As Integer = 2010
      ' Only a trimmed, case-insensitive ".xls" ending selects the 2003 format. "Report.XLS "
      ' gives 2003, while "Report.xlsx" keeps 2010.
      If FN.ToLower.Trim.EndsWith(".xls") Then ExcelVer = 2003

      ' Level 5 maps to normal compression in SaveToExcel_Array.
      Dim Data As Byte() = CommonMod.SaveToExcel_Array(Grd, SheetName, ExcelVer, 5)
      If Data Is Nothing Then Return False
      Call File.WriteAllBytes(FN, Data)
      If PromptToOpen Then
        If MsgBox("The workbook has been saved successfully." + vbCrLf + "Open it now?",
                    MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Grid Exported") = MsgBoxResult.Yes Then
          ' The saved file is opened with whatever application is associated with its extension.
          Process.Start(FN)
        End If

      End If
      Return True
    Catch ex As Exception
      ' Failures from the dialog, the export or the file write are all reported here, and the
      ' function returns False.
      ErrorBox.Show(ex, "Error Exporting Workbook", Nothing)
      Return False
    End Try
  End Function

#End Region

End Module

''' <summary>
''' Passes the level straight to the base class and defaults it to 9 when none is given.
''' </summary>
Public Class Compression
  Inherits BrareNex.SharedControls.Compression
  Sub New(Optional Level As Integer = 9)
    MyBase.New(Level)
  End Sub
End Class

End Namespace
