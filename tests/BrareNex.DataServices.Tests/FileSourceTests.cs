/*
 * Tests each file source by writing a small file into the temporary folder, opening it through its
 * connection type and checking the DataTable or DataSet that comes back. CSV and fixed-width text
 * are split line by line with detected or given delimiters and widths. Excel, JSON and XML files
 * are made from the one Sample DataSet and read back, filtered to a named table. The SQL script
 * source rebuilds typed tables from INSERT statements.
 */
using System;
using System.Data;
using System.IO;
using System.Linq;
using BrareNex.DataServices.Extensions;
using BrareNex.Libraries;
using Xunit;
using CT = BrareNex.DataServices.ConnectionTypes;

namespace BrareNex.DataServices.Tests
{
    /// <summary>The file data sources, each read through its connection as the program builds it.</summary>
    public class FileSourceTests : IDisposable
    {
        private readonly TempFolder Tmp = new TempFolder();
        public void Dispose() => Tmp.Dispose();

        [Fact]
        public void Csv_DetectsDelimiterAndReadsRowsUnderHeadings()
        {
            var f = Tmp.Write("people.csv", "Id;Name;City;Age\n1;Ann;Oslo;31\n2;Bob;Rome;42\n");
            // DetectDelimiters returns an opening quote, a separator and a closing quote. An
            // unquoted file gives empty quotes around the semicolon.
            var Delims = CT.Csv.DetectDelimiters(f);
            Assert.Equal(new[] { "", ";", "" }, Delims);

            // The table name comes from the file name without its extension, and the first line
            // supplies the column names.
            DataTable dt = new CT.Csv(f, Delims).GetDataTable();

            Assert.Equal("people", dt.TableName);
            Assert.Equal(new[] { "Id", "Name", "City", "Age" }, dt.Columns.Cast<DataColumn>().Select(c => c.ColumnName));
            Assert.Equal(2, dt.Rows.Count);
            Assert.Equal("Rome", dt.Rows[1]["City"]);

            // Short rows are data too: one of five characters, and one with a single filled field.
            var Short = new CT.Csv(Tmp.Write("short.csv", "A;B;C\n1;2;3\n4;;\n"), Delims).GetDataTable();
            Assert.Equal(new object[] { "1", "2", "3" }, Short.Rows[0].ItemArray);
            // Empty fields between separators come back as empty strings, not DBNull.
            Assert.Equal(new object[] { "4", "", "" }, Short.Rows[1].ItemArray);
        }

        [Fact]
        public void Csv_QuotedFieldsLoseOuterQuotesAndHeadingsAreMadeUnique()
        {
            var f = Tmp.Write("q.csv", "\"Id\",\"Name\",\"\",\"Id\"\n\"1\",\"Ann Lee\",\"x\",\"7\"\n\"2\",\"Bob\"\n");
            // MinimumFields is 2 here. The detected separator is the three characters quote,
            // comma, quote, with a lone quote as the opening and closing entries.
            var Delims = CT.Csv.DetectDelimiters(f, MinimumFields: 2);
            Assert.Equal(new[] { "\"", "\",\"", "\"" }, Delims);

            // Built through the base class, the Csv type is chosen from DataSourceTypeEnum.Csv.
            // This also checks the string form that DelimitersToString gives the delimiters.
            var dt = new dbConnectionBase(DataSourceTypeEnum.Csv, f, CT.Csv.DelimitersToString(Delims)).GetDataTable();

            var Names = dt.Columns.Cast<DataColumn>().Select(c => c.ColumnName).ToList();
            Assert.Equal(4, Names.Distinct().Count());
            // The empty third heading is named after its index 2, and the repeated Id is renamed
            // so all four names differ.
            Assert.Equal("Column_2", Names[2]);
            Assert.Equal("Ann Lee", dt.Rows[0][1]);
            // A short row is padded to the heading count.
            Assert.Equal("", dt.Rows[1][3]);
        }

        [Fact]
        public void FixedText_CutsColumnsByWidthAndTakesNamesFromHeader()
        {
            // Each record is 5 + 10 + 3 = 18 characters, with Qty right-aligned. The expected
            // value "7" shows the padding is trimmed on reading.
            string Line(string a, string b, string c) => a.PadRight(5) + b.PadRight(10) + c.PadLeft(3);
            // The third line, "Z9   Short", is 10 characters, well under the 18 of a full record.
            var f = Tmp.Write("stock.txt", string.Join("\n", Line("Code", "Name", "Qty"), Line("A001", "Widget", "12"), "Z9   Short", Line("B002", "Gadget", "7")) + "\n");

            // Widths 5, 10 and 3 with empty delimiters, and a flag under which the first line
            // gives the column names. Rebuilding from ToOneString checks that the widths and the
            // flag survive the string form.
            var cn = new CT.FixedText(f, new[] { "", "", "" }, new[] { 5, 10, 3 }, true);
            var Back = (CT.FixedText)dbConnectionBase.NewFromOneString(cn.ToOneString());
            var dt = Back.GetDataTable();

            Assert.Equal(new[] { "Code", "Name", "Qty" }, dt.Columns.Cast<DataColumn>().Select(c => c.ColumnName));
            // The line far shorter than a record is skipped.
            Assert.Equal(2, dt.Rows.Count);
            Assert.Equal(new object[] { "B002", "Gadget", "7" }, dt.Rows[1].ItemArray);
        }

        /// <summary>
        /// Two tables with int, string, double and DateTime columns, one of them holding a time of
        /// day. The Excel, JSON and XML tests share it, so each format must keep names, types and
        /// table order.
        /// </summary>
        private static DataSet Sample()
        {
            var ds = new DataSet("Book");
            var t = ds.Tables.Add("Orders");
            t.Columns.Add("Id", typeof(int));
            t.Columns.Add("Item", typeof(string));
            t.Columns.Add("Price", typeof(double));
            t.Columns.Add("Due", typeof(DateTime));
            t.Rows.Add(1, "Bolt", 2.5, new DateTime(2024, 3, 1));
            t.Rows.Add(2, "Nut", 0.75, new DateTime(2024, 3, 2, 14, 30, 0));
            var n = ds.Tables.Add("Notes");
            n.Columns.Add("Text", typeof(string));
            n.Rows.Add("hello");
            return ds;
        }

        [Fact]
        public void Excel_DataSetSavedAsWorkbookReadsBackSheetByName()
        {
            var f = Tmp.File_("book.xlsx");
            Sample().SaveToExcel(f);

            // The lower-case sheet name still finds Orders, and the table keeps the sheet's own
            // spelling.
            var cn = new CT.Excel(f, "orders");
            // Sheets are listed in the order the DataSet's tables were saved.
            Assert.Equal(new[] { "Orders", "Notes" }, cn.ListDataSources());
            var ds = cn.GetDataSet();

            var t = Assert.Single(ds.Tables.Cast<DataTable>());
            Assert.Equal("Orders", t.TableName);
            Assert.Equal(new[] { "Id", "Item", "Price", "Due" }, t.Columns.Cast<DataColumn>().Select(c => c.ColumnName));
            Assert.Equal(2, t.Rows.Count);
            Assert.Equal(0.75, Convert.ToDouble(t.Rows[1]["Price"]));
            // The time of day must survive the workbook, and the cell must come back as a DateTime
            // rather than a number.
            Assert.Equal(new DateTime(2024, 3, 2, 14, 30, 0), t.Rows[1]["Due"]);

            var All = new DataSet();
            // LoadFromExcel fills the DataSet with tables named after the sheets, Notes among
            // them.
            All.LoadFromExcel(f);
            Assert.Equal("hello", All.Tables["Notes"].Rows[0]["Text"]);
        }

        [Fact]
        public void Json_ReadsDataSetFileKeepingNamedTables()
        {
            var f = Tmp.Write("data.json", Sample().ToJson());

            // The table name matches regardless of case here too. With no name, as in the last
            // assertion, both tables are read.
            var ds = new CT.Json(f, "notes").GetDataSet();

            var t = Assert.Single(ds.Tables.Cast<DataTable>());
            Assert.Equal("Notes", t.TableName);
            Assert.Equal("hello", t.Rows[0]["Text"]);
            Assert.Equal(2, new CT.Json(f).GetDataSet().Tables.Count);
        }

        [Fact]
        public void Xml_ReadsDataSetFileAndListsItsTables()
        {
            var f = Tmp.File_("data.xml");
            // WriteSchema puts the schema inline, so the reader can restore column types such as
            // DateTime for Due.
            Sample().WriteXml(f, XmlWriteMode.WriteSchema);

            var cn = new CT.XML(f, "Orders");
            Assert.Equal(new[] { "Orders", "Notes" }, cn.ListDataSources());
            var t = Assert.Single(cn.GetDataSet().Tables.Cast<DataTable>());
            Assert.Equal("Nut", t.Rows[1]["Item"]);
            Assert.Equal(typeof(DateTime), t.Columns["Due"].DataType);
        }

        [Fact]
        public void SqlScript_RebuildsTablesFromInsertStatements()
        {
            // The script covers a doubled quote and a comma inside a string, and a NULL. It has
            // VALUES on the same line, on the next line, and after a line break following the
            // column list.
            var f = Tmp.Write("dump.sql",
                "INSERT INTO Customers (Id, Name, dtmJoined) VALUES (1, 'O''Neil, Pat', '2024-01-02')\n" +
                "INSERT INTO Customers (Id, Name, dtmJoined) VALUES\n(2, NULL, '2024-02-03')\n" +
                "INSERT INTO Customers (Id, Name, dtmJoined)\nVALUES (3, 'Ann', '2024-03-01')\n" +
                "INSERT INTO Orders (OrderNo, Amount) VALUES (10, 12.5)\n");

            var ds = new CT.SqlScript(f).GetDataSet();

            var c = ds.Tables["Customers"];
            Assert.Equal(3, c.Rows.Count);
            // Column types are inferred from the values: whole numbers give int, 12.5 gives
            // decimal, and the quoted text in dtmJoined gives DateTime.
            Assert.Equal(typeof(int), c.Columns["Id"].DataType);
            Assert.Equal("O'Neil, Pat", c.Rows[0]["Name"]);
            Assert.Equal(DBNull.Value, c.Rows[1]["Name"]);
            Assert.Equal(new DateTime(2024, 2, 3), c.Rows[1]["dtmJoined"]);
            Assert.Equal(new object[] { 3, "Ann", new DateTime(2024, 3, 1) }, c.Rows[2].ItemArray);
            Assert.Equal(12.5m, ds.Tables["Orders"].Rows[0]["Amount"]);

            // A second constructor argument limits the result to the named table.
            var Only = new CT.SqlScript(f, "Orders").GetDataSet();
            Assert.Equal("Orders", Assert.Single(Only.Tables.Cast<DataTable>()).TableName);
        }
    }
}
