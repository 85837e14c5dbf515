// Stand-in for Syncfusion XlsIO (not served by any registry): a worksheet, its ranges and DataTable export/import, handing the work on to EPPlus.
using System;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using OfficeOpenXml;
using Syncfusion.XlsIO.Implementation;

namespace Syncfusion.XlsIO
{
    public interface IWorksheet
    {
        string Name { get; set; }
        IRange UsedRange { get; }
        /// <summary>Cells addressed on the sheet: ["B2"], ["A1:C5"], [row, col] or [row1, col1, row2, col2], all 1-based.</summary>
        WorksheetRanges Range { get; }
        IMigrantRange MigrantRange { get; }
        bool IsStringsPreserved { get; set; }
        DataTable ExportDataTable(IRange Range, ExcelExportDataTableOptions Options);
        void ImportDataTable(DataTable Table, bool IsFieldNameShown, int FirstRow, int FirstColumn);
        void SetColumnWidthInPixels(int Column, int Pixels);
        /// <summary>Height in pixels; 0 hides the row.</summary>
        void SetRowHeightInPixels(int Row, int Pixels);
        void AutofitColumn(int Column);
        /// <summary>Whole columns by 0-based position.</summary>
        WorksheetColumns Columns { get; }
        /// <summary>Cells by address, as Range[Address].</summary>
        IRange this[string Address] { get; }
        ChartShapes Charts { get; }
    }

    internal class Worksheet : IWorksheet
    {
        internal readonly ExcelWorksheet Sheet;
        public Worksheet(ExcelWorksheet ws)
        {
            Sheet = ws;
            Range = new WorksheetRanges(this);
            MigrantRange = new MigrantRangeImpl(this);
        }

        public string Name { get => Sheet.Name; set => Sheet.Name = value; }
        public WorksheetRanges Range { get; }
        public IMigrantRange MigrantRange { get; }
        public bool IsStringsPreserved { get; set; } = false;

        public IRange UsedRange
        {
            get
            {
                var d = Sheet.Dimension;
                // An empty sheet gives a range of no rows and no columns.
                if (d == null) return new RangeImpl(this, 1, 1, 0, 0);
                return new RangeImpl(this, d.Start.Row, d.Start.Column, d.End.Row, d.End.Column);
            }
        }

        public IRange this[string Address] => Range[Address];
        public WorksheetColumns Columns => new WorksheetColumns(this);
        private ChartShapes _charts;
        public ChartShapes Charts => _charts ?? (_charts = new ChartShapes(this));

        public void SetRowHeightInPixels(int Row, int Pixels)
        {
            // Row height is kept in points, 3/4 of a pixel.
            Sheet.Row(Row).Hidden = Pixels == 0;
            if (Pixels > 0) Sheet.Row(Row).Height = Pixels * 0.75;
        }

        public void AutofitColumn(int Column) { Sheet.Column(Column).AutoFit(); }

        public void SetColumnWidthInPixels(int Column, int Pixels)
        {
            // Column width is kept in characters of about 7 pixels.
            Sheet.Column(Column).Width = Pixels / 7.0;
        }

        public DataTable ExportDataTable(IRange Range, ExcelExportDataTableOptions Options)
        {
            var dt = new DataTable(Name);
            if (Range.LastRow < Range.Row || Range.LastColumn < Range.Column) return dt;
            bool has(ExcelExportDataTableOptions o) => (Options & o) == o;

            var cols = new List<int>();
            for (int c = Range.Column; c <= Range.LastColumn; c++)
                if (has(ExcelExportDataTableOptions.ExportHiddenColumns) || !Sheet.Column(c).Hidden) cols.Add(c);
            int first = Range.Row;
            var rows = new List<int>();
            for (int r = has(ExcelExportDataTableOptions.ColumnNames) ? first + 1 : first; r <= Range.LastRow; r++)
                if (has(ExcelExportDataTableOptions.ExportHiddenRows) || !Sheet.Row(r).Hidden) rows.Add(r);

            bool computed = has(ExcelExportDataTableOptions.ComputedFormulaValues);
            if (computed) Sheet.Calculate();

            for (int i = 0; i < cols.Count; i++)
            {
                string name = has(ExcelExportDataTableOptions.ColumnNames) ? Sheet.Cells[first, cols[i]].Text.Trim() : "";
                if (name == "") name = "Column" + (i + 1);
                if (dt.Columns.Contains(name)) name += "_" + (i + 1);
                Type t = typeof(string);
                if (has(ExcelExportDataTableOptions.DetectColumnTypes)) t = DetectType(rows, cols[i], computed);
                dt.Columns.Add(name, t);
            }

            foreach (int r in rows)
            {
                var dr = dt.NewRow();
                for (int i = 0; i < cols.Count; i++)
                {
                    object v = CellValue(r, cols[i], computed);
                    if (v == null) continue;
                    var t = dt.Columns[i].DataType;
                    dr[i] = t == typeof(string) ? (object)CellText(r, cols[i], computed) : Convert.ChangeType(v, t, CultureInfo.InvariantCulture);
                }
                dt.Rows.Add(dr);
            }
            return dt;
        }

        private Type DetectType(List<int> rows, int col, bool computed)
        {
            Type found = null;
            foreach (int r in rows)
            {
                object v = CellValue(r, col, computed);
                if (v == null) continue;
                Type t = v is DateTime ? typeof(DateTime) : v is bool ? typeof(bool) : IsNumber(v) ? typeof(double) : typeof(string);
                if (found == null) found = t;
                else if (found != t) return typeof(string);
            }
            return found ?? typeof(string);
        }

        private static bool IsNumber(object v) => v is double || v is float || v is decimal || v is int || v is long || v is short || v is byte;

        private object CellValue(int r, int c, bool computed)
        {
            var cell = Sheet.Cells[r, c];
            if (!computed && cell.Formula != "") return "=" + cell.Formula;
            object v = cell.Value;
            if (v is string s && s == "") return null;
            // A number shown with a date format is a date.
            if (IsNumber(v) && IsDateFormat(cell.Style.Numberformat.Format))
                return DateTime.FromOADate(Convert.ToDouble(v));
            return v;
        }

        private string CellText(int r, int c, bool computed)
        {
            var cell = Sheet.Cells[r, c];
            if (!computed && cell.Formula != "") return "=" + cell.Formula;
            return cell.Text;
        }

        internal static bool IsDateFormat(string fmt)
        {
            if (string.IsNullOrEmpty(fmt) || fmt == "General") return false;
            var f = fmt.ToLowerInvariant();
            return f.Contains("yy") || f.Contains("d") && f.Contains("m") || f.Contains("h:mm");
        }

        public void ImportDataTable(DataTable Table, bool IsFieldNameShown, int FirstRow, int FirstColumn)
        {
            int r = FirstRow;
            if (IsFieldNameShown)
            {
                for (int c = 0; c < Table.Columns.Count; c++) Sheet.Cells[r, FirstColumn + c].Value = Table.Columns[c].ColumnName;
                r++;
            }
            foreach (DataRow row in Table.Rows)
            {
                for (int c = 0; c < Table.Columns.Count; c++)
                {
                    var cell = Sheet.Cells[r, FirstColumn + c];
                    object v = row[c];
                    if (v == DBNull.Value) continue;
                    cell.Value = v;
                    if (v is DateTime) cell.Style.Numberformat.Format = "yyyy-mm-dd hh:mm:ss";
                }
                r++;
            }
        }
    }

    /// <summary>Whole columns of a sheet by 0-based position.</summary>
    public class WorksheetColumns
    {
        private readonly Worksheet _ws;
        internal WorksheetColumns(Worksheet ws) { _ws = ws; }
        public IRange this[int Index] => new RangeImpl(_ws, 1, Index + 1, ExcelPackage.MaxRows, Index + 1);
    }

    /// <summary>Hands out ranges by address or by 1-based row and column numbers.</summary>
    public class WorksheetRanges
    {
        private readonly Worksheet _ws;
        internal WorksheetRanges(Worksheet ws) { _ws = ws; }

        public IRange this[string Address]
        {
            get
            {
                var a = new ExcelAddressBase(Address);
                return new RangeImpl(_ws, a.Start.Row, a.Start.Column, a.End.Row, a.End.Column);
            }
        }

        public IRange this[int Row, int Column] => new RangeImpl(_ws, Row, Column, Row, Column);

        public IRange this[int Row, int Column, int LastRow, int LastColumn] => new RangeImpl(_ws, Row, Column, LastRow, LastColumn);
    }
}
