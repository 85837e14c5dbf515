''' <summary> Built-in regex patterns, and a table written to Excel and read back. </summary>
Public Class TextAndFileTests

    <Fact>
    Public Sub RegExPatterns_ComeFromTheResources()
        ' Each enum value selects a stored pattern.
        Dim Pf As String = GetRegExPattern(RegExPatternEnum.Positive_Float)
        Assert.Matches(Pf, "3.5")
        ' The positive-float pattern rejects a leading minus.
        Assert.DoesNotMatch(Pf, "-3.5")
        Assert.Matches(GetRegExPattern(RegExPatternEnum.Date__yyyyMMdd), "2024-02-29")
        ' Hours run from 00 to 23, so 24:00 must not match.
        Assert.DoesNotMatch(GetRegExPattern(RegExPatternEnum.Time__HHmm), "24:00")
    End Sub

    <Fact>
    Public Sub Excel_WrittenThenReadBack()
        Dim Tbl As New DataTable("Stock")
        Tbl.Columns.Add("Item", GetType(String))
        Tbl.Columns.Add("Qty", GetType(Integer))
        Tbl.Rows.Add("Apples", 3) : Tbl.Rows.Add("Pears", 5)
        Dim Fn As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString("N") & ".xlsx")
        Try
            WriteExcel(Tbl, Fn, "Stock")
            ' The sheet is found by name, and its header row becomes the column names.
            Dim Back As DataTable = DataServices.FromExcel(Fn, "Stock")
            Assert.Equal({"Item", "Qty"}, Back.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName).ToArray())
            Assert.Equal("Pears", Back.Rows(1)("Item"))
            ' Compared as text, since the column type after reading need not be Integer.
            Assert.Equal("5", Back.Rows(1)("Qty").ToString())
            ' A second table goes into the same workbook as a new sheet.
            Dim Prices As New DataTable("Prices")
            Prices.Columns.Add("Item", GetType(String))
            Prices.Rows.Add("Plums")
            ' Writing to an existing workbook adds a sheet, and the earlier Stock sheet keeps its
            ' two rows.
            WriteExcel(Prices, Fn, "Prices")
            Assert.Equal("Plums", DataServices.FromExcel(Fn, "Prices").Rows(0)("Item"))
            Assert.Equal(2, DataServices.FromExcel(Fn, "Stock").Rows.Count)
        Finally
            ' Finally removes the temp file even when an assert fails.
            IO.File.Delete(Fn)
        End Try
    End Sub
End Class
