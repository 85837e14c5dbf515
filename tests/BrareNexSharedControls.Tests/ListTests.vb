Imports BrareNex.SharedControls.ListViews
Imports BrareNex.SharedControls.Reporting

Public Class ListTests

    Private Shared Function People() As DataTable
        Dim T As New DataTable("People")
        T.Columns.Add("ID", GetType(Integer)) : T.Columns.Add("Name", GetType(String)) : T.Columns.Add("Born", GetType(Date))
        ' Rows are added in ID order, so index 1 is Alan (ID 2).
        T.Rows.Add(1, "Ada", New Date(1815, 12, 10))
        T.Rows.Add(2, "Alan", New Date(1912, 6, 23))
        T.Rows.Add(3, "Grace", New Date(1906, 12, 9))
        Return T
    End Function

    Private Shared Sub AddColumns(ByVal L As PRListView)
        ' The key column is set apart from Columns, which is why Columns.Count is 2 and not 3.
        L.PrimaryKeyColumn.FieldName = "ID"
        L.Columns.Add("Name", "Name", SqlDbType.VarChar, 120)
        L.Columns.Add("Born", "Born", SqlDbType.DateTime, 100)
    End Sub

    <Fact>
    Sub PRListViewListsSelectsFiltersAndExports()
        Dim L As New PRListView
        Dim F = Host(L)
        AddColumns(L)
        L.Populate(People())
        Assert.Equal(3, L.Items.Count)
        Assert.Equal("Alan", L.Items(1)("Name").Value)
        Assert.Equal(2, L.Columns.Count)
        L.SelectItemByID(3)
        Assert.Equal({3}, L.SelectedItems.GetIDs_AsInteger())
        ' ApplyFilter returns the number of items still shown. "A" with True leaves 2 of the 3,
        ' and an empty filter brings all 3 back.
        Assert.Equal(2, L.ApplyFilter("A", True))
        Assert.Equal(3, L.ApplyFilter(""))
        Dim FN = TempFile("people.xlsx")
        If File.Exists(FN) Then File.Delete(FN)
        ' In the workbook, column A holds the key and column B holds Name. Row 1 holds the
        ' headings, so Grace (ID 3) is on row 4.
        Assert.True(L.SaveToExcelIO(FN, "People"))
        Assert.Equal("Name", ReadCell(FN, "B1"))
        Assert.Equal("Grace", ReadCell(FN, "B4"))
        Assert.Equal("3", ReadCell(FN, "A4"))
        F.Close()
    End Sub

    <Fact>
    Sub PRListViewMergesRowsKeepsTextKeysAndRemovesColumns()
        Dim L As New PRListView
        Dim F = Host(L)
        AddColumns(L)
        L.Populate(People())
        ' Without ClearFirst, a listed key is refilled in place and new keys follow it.
        Dim More = People().Clone()
        More.Rows.Add(2, "Alan T.", New Date(1912, 6, 23)) : More.Rows.Add(4, "Edsger", New Date(1930, 5, 11))
        ' Key 2 is refilled at index 1 with "Alan T.", and key 4 is appended at index 3.
        L.Populate(More, False)
        Assert.Equal({1, 2, 3, 4}, L.Items.GetIDs_AsInteger())
        Assert.Equal("Alan T.", L.Items(1)("Name").Value)
        Assert.Equal("Edsger", L.Items(3)("Name").Value)
        ' Removing the Name column leaves Born as column 0. The items and their keys are kept.
        L.Columns.RemoveAt(0)
        Assert.Equal("Born", L.Columns(0).FieldName)
        Assert.Equal({1, 2, 3, 4}, L.Items.GetIDs_AsInteger())
        F.Close()

        Dim Codes As New PRListView
        F = Host(Codes)
        ' The key here is text, so items are found by their string code.
        Codes.PrimaryKeyColumn.FieldName = "Code" : Codes.PrimaryKeyColumn.DataType = SqlDbType.NVarChar
        Codes.Columns.Add("Name", "Name", SqlDbType.NVarChar, 120)
        Dim T As New DataTable
        T.Columns.Add("Code", GetType(String)) : T.Columns.Add("Name", GetType(String))
        T.Rows.Add("NL", "Netherlands") : T.Rows.Add("ZA", "South Africa")
        Codes.Populate(T)
        Assert.Equal("ZA", Codes.Items(1).ID)
        ' A string index starting with "*" finds the item by key. Lower-case "za" still finds the
        ' "ZA" row.
        Assert.Equal("South Africa", Codes.Items("*za")("Name").Value)
        F.Close()
    End Sub

    <Fact>
    Sub ListManagerRemovesAndExportsThroughThePrompt()
        Dim M As New ListManager With {.ItemName = "Person", .ItemsName = "People", .ShowRemove = True, .ShowExport = True}
        Dim F = Host(M)
        AddColumns(M.ListView)
        M.ListView.Populate(People())
        ' DoCount refreshes the count text that the assert after the removal reads.
        M.DoCount()
        M.ListView.SelectItemByID(2)
        ' Remove takes out the selected item (ID 2) with no prompt, leaving keys 1 and 3.
        ClickItem(M, M(ListManager.ToolbarButtonEnum.Remove))
        Assert.Equal({1, 3}, M.ListView.Items.GetIDs_AsInteger())
        ' The count text is searched among both control texts and tool strip item texts, and it
        ' uses ItemsName.
        Assert.Contains("2 People listed.", AllControls(M).Select(Function(c) c.Text).Concat(
                        AllControls(M).OfType(Of ToolStrip).SelectMany(Function(s) s.Items.Cast(Of ToolStripItem)).Select(Function(i) i.Text)))
        Dim FN = TempFile("export.xlsx")
        If File.Exists(FN) Then File.Delete(FN)
        ' The export opens the report prompt; the user saves the workbook to a file.
        WithModal(Sub() ClickItem(M, M(ListManager.ToolbarButtonEnum.Export)),
                  Sub(Prompt)
                      WithModal(Sub() Press(Prompt, "Save to File"),
                                Sub(Save)
                                    AllControls(Save).OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = FN
                                    Press(Save, "Save")
                                End Sub)
                  End Sub)
        ' With Alan removed, the remaining names fill B2 and B3 under the heading row.
        Assert.Equal("Ada", ReadCell(FN, "B2"))
        Assert.Equal("Grace", ReadCell(FN, "B3"))
        F.Close()
    End Sub

    <Fact>
    Sub ExcelReportControlGroupsAndExportsEveryTab()
        Dim R As New ExcelReportControl
        Dim F = Host(R)
        Dim G = R.AddGrid("sales", "Sales", True)
        G.Cols.Count = 2
        G.Cols(0).Name = "Region" : G.Cols(1).Name = "Amount"
        G.Cols(1).DataType = GetType(Double)
        ' UserData holds each column's aggregate. Amount is summed when rows are grouped.
        G.Cols(1).UserData = C1.Win.C1FlexGrid.AggregateEnum.Sum
        G.Rows.Count = 5
        G.SetData(0, 0, "Region") : G.SetData(0, 1, "Amount")
        G.SetData(1, 0, "North") : G.SetData(1, 1, 10.0)
        G.SetData(2, 0, "North") : G.SetData(2, 1, 5.0)
        G.SetData(3, 0, "South") : G.SetData(3, 1, 7.0)
        G.SetData(4, 0, "South") : G.SetData(4, 1, 1.0)
        R.AddGrid("notes", "Notes")
        Assert.Equal(2, R.Count)
        Assert.True(R.Contains("notes"))
        ' The user right-clicks the Amount header... then "Group on this" of the Region column.
        Dim Menu = Part(Of ContextMenuStrip)(R, "cmsGrouping")
        ' The grouping handler reads the grid from the menu's Tag and the column index from the
        ' item's Tag. Here that is column 0, Region.
        Menu.Tag = G
        Dim GroupOn = Part(Of ToolStripMenuItem)(R, "tsmGroupOnThis")
        GroupOn.Tag = 0
        NoDialog(Sub() GroupOn.PerformClick())
        ' Group rows are inserted between the data rows, so the count grows past the five rows
        ' (one heading, four data).
        Assert.True(G.Rows.Count > 5)
        ' Rows of one region that are not listed together still get one group row.
        Dim U = R.AddGrid("returns", "Returns", True)
        U.Cols.Count = 2 : U.Cols(1).DataType = GetType(Double) : U.Cols(1).UserData = C1.Win.C1FlexGrid.AggregateEnum.Sum
        U.Rows.Count = 4
        U.SetData(1, 0, "North") : U.SetData(2, 0, "South") : U.SetData(3, 0, "North")
        Menu.Tag = U
        NoDialog(Sub() GroupOn.PerformClick())
        ' One heading and three data rows make four. Grouping adds one row for North and one for
        ' South, giving 6 even though the two North rows were not next to each other.
        Assert.Equal(6, U.Rows.Count)
        Dim FN = TempFile("Quarterly.xlsx")
        If File.Exists(FN) Then File.Delete(FN)
        ' The export writes every tab to one workbook. The save dialog here takes the path in its
        ' first TextBox.
        WithModal(Sub() R.Export("Quarterly", True),
                  Sub(Dlg)
                      AllControls(Dlg).OfType(Of TextBox)().First().Text = FN
                      Press(Dlg, "Save")
                  End Sub)
        Assert.Equal("Region", ReadCell(FN, "A1"))
        ' A1 holds the Region heading and A3 a North value from the grouped sales grid.
        Assert.Equal("North", ReadCell(FN, "A3"))
        F.Close()
    End Sub

    <Fact>
    Sub ZipFilePreviewListsTheEntries()
        Dim FN = TempFile("two.zip")
        If File.Exists(FN) Then File.Delete(FN)
        Using Z = IO.Compression.ZipFile.Open(FN, IO.Compression.ZipArchiveMode.Create)
            ' A 3,000-character entry is listed with a FileSize of 3.0, so the grid shows a scaled
            ' size rather than a byte count.
            Using W As New StreamWriter(Z.CreateEntry("a.txt").Open()) : W.Write(New String("x"c, 3000)) : End Using
            Using W As New StreamWriter(Z.CreateEntry("b.txt").Open()) : W.Write("b") : End Using
        End Using
        Dim P As New ZipFilePreview(New BrareNex.Libraries.ZipFile(FN))
        P.Show()
        Dim G = Part(Of C1.Win.C1FlexGrid.C1FlexGrid)(P, "grdFiles")
        ' Three rows are one heading row plus one row for each of the two entries.
        Assert.Equal(3, G.Rows.Count)
        Assert.Equal("a.txt", G.GetData(1, "Filename"))
        Assert.Equal(3.0, CDbl(G.GetData(1, "FileSize")))
        Assert.Equal("b.txt", G.GetData(2, "Filename"))
        P.Close()
    End Sub

End Class
