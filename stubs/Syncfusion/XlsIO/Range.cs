// Stand-in for Syncfusion XlsIO (not served by any registry): cell ranges, values and styles, handing the work on to EPPlus.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Globalization;
using OfficeOpenXml;
using OfficeOpenXml.Style;

namespace Syncfusion.XlsIO
{
    public interface IRange
    {
        /// <summary>First and last row and column of the range on its sheet, 1-based.</summary>
        int Row { get; }
        int Column { get; }
        int LastRow { get; }
        int LastColumn { get; }
        /// <summary>A cell of the range's sheet by its 1-based row and column.</summary>
        IRange this[int Row, int Column] { get; }
        IList<IRange> Rows { get; }
        IList<IRange> Columns { get; }
        string Formula { get; set; }
        double Number { get; set; }
        DateTime DateTime { get; set; }
        /// <summary>Text of the first cell. A set text is stored as a number or date when it reads as one, unless strings are preserved.</summary>
        string Value { get; set; }
        object Value2 { get; set; }
        /// <summary>Text of the first cell; a set text is stored as text.</summary>
        string Text { get; set; }
        /// <summary>Height of the range's first row in points.</summary>
        double RowHeight { get; set; }
        void Merge(bool CheckForData);
        string NumberFormat { get; set; }
        bool IsStringsPreserved { get; set; }
        int IndentLevel { get; set; }
        bool WrapText { get; set; }
        ExcelHAlign HorizontalAlignment { get; set; }
        ExcelVAlign VerticalAlignment { get; set; }
        CellStyle CellStyle { get; }
        void BorderAround(ExcelLineStyle Style, Color BorderColor);
        void BorderAround(ExcelLineStyle Style, ExcelKnownColors BorderColor);
        void BorderInside(ExcelLineStyle Style, Color BorderColor);
        void BorderInside(ExcelLineStyle Style, ExcelKnownColors BorderColor);
        void AutofitRows();
    }

    public interface IMigrantRange : IRange
    {
        /// <summary>Moves this one reused range to the cell and returns it.</summary>
        new IRange this[int Row, int Column] { get; }
        void ResetRowColumn(int Row, int Column);
    }

}

namespace Syncfusion.XlsIO.Implementation
{
    /// <summary>A block of cells on one sheet, and the A1-style naming of columns and cells.</summary>
    public class RangeImpl : IRange
    {
        /// <summary>1 gives "A", 27 gives "AA".</summary>
        public static string GetColumnName(int Column)
        {
            string s = "";
            for (; Column > 0; Column = (Column - 1) / 26) s = (char)('A' + (Column - 1) % 26) + s;
            return s;
        }

        /// <summary>"A" gives 1, "AA" gives 27.</summary>
        public static int GetColumnIndex(string ColumnName)
        {
            int c = 0;
            foreach (char ch in ColumnName.ToUpperInvariant()) c = c * 26 + (ch - 'A' + 1);
            return c;
        }

        public static string GetCellName(int Column, int Row) => GetColumnName(Column) + Row;


        private protected readonly Worksheet Ws;
        private bool? _preserved;
        public int Row { get; protected set; }
        public int Column { get; protected set; }
        public int LastRow { get; protected set; }
        public int LastColumn { get; protected set; }

        internal RangeImpl(Worksheet ws, int r1, int c1, int r2, int c2) { Ws = ws; Row = r1; Column = c1; LastRow = r2; LastColumn = c2; }

        internal ExcelRange Cells => Ws.Sheet.Cells[Row, Column, LastRow, LastColumn];
        private ExcelRange First => Ws.Sheet.Cells[Row, Column];

        public IRange this[int Row, int Column] => new RangeImpl(Ws, Row, Column, Row, Column);

        public IList<IRange> Rows
        {
            get
            {
                var l = new List<IRange>();
                for (int r = Row; r <= LastRow; r++) l.Add(new RangeImpl(Ws, r, Column, r, LastColumn));
                return l;
            }
        }

        public IList<IRange> Columns
        {
            get
            {
                var l = new List<IRange>();
                for (int c = Column; c <= LastColumn; c++) l.Add(new RangeImpl(Ws, Row, c, LastRow, c));
                return l;
            }
        }

        public string Formula { get => First.Formula == "" ? "" : "=" + First.Formula; set => Cells.Formula = (value ?? "").TrimStart('='); }
        public double Number { get => Convert.ToDouble(First.Value ?? 0d); set => Cells.Value = value; }

        public DateTime DateTime
        {
            get { var v = First.Value; return v is double d ? DateTime.FromOADate(d) : Convert.ToDateTime(v); }
            set { Cells.Value = value; if (!Worksheet.IsDateFormat(Cells.Style.Numberformat.Format)) Cells.Style.Numberformat.Format = "yyyy-mm-dd hh:mm:ss"; }
        }

        public string Value
        {
            get => First.Text;
            set
            {
                if (!IsStringsPreserved && double.TryParse(value, NumberStyles.Float, CultureInfo.InvariantCulture, out var d)) Cells.Value = d;
                else if (!IsStringsPreserved && System.DateTime.TryParse(value, CultureInfo.InvariantCulture, DateTimeStyles.None, out var dt)) DateTime = dt;
                else Cells.Value = value;
            }
        }

        public object Value2 { get => First.Value; set => Cells.Value = value; }
        public string Text { get => First.Text; set => Cells.Value = value; }
        public double RowHeight { get => Ws.Sheet.Row(Row).Height; set => Ws.Sheet.Row(Row).Height = value; }
        public void Merge(bool CheckForData) { Cells.Merge = true; }
        public string NumberFormat { get => First.Style.Numberformat.Format; set => Cells.Style.Numberformat.Format = value; }
        public bool IsStringsPreserved { get => _preserved ?? Ws.IsStringsPreserved; set => _preserved = value; }
        public int IndentLevel { get => First.Style.Indent; set => Cells.Style.Indent = value; }
        public bool WrapText { get => First.Style.WrapText; set => Cells.Style.WrapText = value; }

        private static readonly ExcelHorizontalAlignment[] HMap = { ExcelHorizontalAlignment.General, ExcelHorizontalAlignment.Left, ExcelHorizontalAlignment.Center, ExcelHorizontalAlignment.Right, ExcelHorizontalAlignment.Fill, ExcelHorizontalAlignment.Justify, ExcelHorizontalAlignment.CenterContinuous, ExcelHorizontalAlignment.Distributed };
        private static readonly ExcelVerticalAlignment[] VMap = { ExcelVerticalAlignment.Top, ExcelVerticalAlignment.Center, ExcelVerticalAlignment.Bottom, ExcelVerticalAlignment.Justify, ExcelVerticalAlignment.Distributed };

        public ExcelHAlign HorizontalAlignment
        {
            get => (ExcelHAlign)Array.IndexOf(HMap, First.Style.HorizontalAlignment);
            set => Cells.Style.HorizontalAlignment = HMap[(int)value];
        }

        public ExcelVAlign VerticalAlignment
        {
            get => (ExcelVAlign)Array.IndexOf(VMap, First.Style.VerticalAlignment);
            set => Cells.Style.VerticalAlignment = VMap[(int)value];
        }

        public CellStyle CellStyle => new CellStyle(this);

        internal static ExcelBorderStyle ToBorder(ExcelLineStyle s)
        {
            switch (s)
            {
                case ExcelLineStyle.None: return ExcelBorderStyle.None;
                case ExcelLineStyle.Medium_dashed: return ExcelBorderStyle.MediumDashed;
                case ExcelLineStyle.Dash_dot: return ExcelBorderStyle.DashDot;
                case ExcelLineStyle.Medium_dash_dot: return ExcelBorderStyle.MediumDashDot;
                case ExcelLineStyle.Dash_dot_dot: return ExcelBorderStyle.DashDotDot;
                case ExcelLineStyle.Medium_dash_dot_dot: return ExcelBorderStyle.MediumDashDotDot;
                case ExcelLineStyle.Slanted_dash_dot: return ExcelBorderStyle.DashDot;
                default: return (ExcelBorderStyle)Enum.Parse(typeof(ExcelBorderStyle), s.ToString());
            }
        }

        internal static Color ToColor(ExcelKnownColors c)
        {
            switch (c)
            {
                case ExcelKnownColors.White: return Color.White;
                case ExcelKnownColors.Grey_40_percent: return Color.FromArgb(150, 150, 150);
                case ExcelKnownColors.Grey_80_percent: return Color.FromArgb(51, 51, 51);
                default: return Color.Black;
            }
        }

        public void BorderAround(ExcelLineStyle Style, Color BorderColor) { Cells.Style.Border.BorderAround(ToBorder(Style), BorderColor); }
        public void BorderAround(ExcelLineStyle Style, ExcelKnownColors BorderColor) { BorderAround(Style, ToColor(BorderColor)); }

        /// <summary>Draws the lines between the cells of the range, not its outline.</summary>
        public void BorderInside(ExcelLineStyle Style, Color BorderColor)
        {
            var b = ToBorder(Style);
            if (LastRow > Row)
            {
                var top = Ws.Sheet.Cells[Row, Column, LastRow - 1, LastColumn].Style.Border.Bottom;
                top.Style = b; top.Color.SetColor(BorderColor);
            }
            if (LastColumn > Column)
            {
                var left = Ws.Sheet.Cells[Row, Column, LastRow, LastColumn - 1].Style.Border.Right;
                left.Style = b; left.Color.SetColor(BorderColor);
            }
        }
        public void BorderInside(ExcelLineStyle Style, ExcelKnownColors BorderColor) { BorderInside(Style, ToColor(BorderColor)); }

        public void AutofitRows()
        {
            // No height is measured here: clearing CustomHeight only drops the stored custom flag
            // on each row. Syncfusion computes each row's height from its content.
            for (int r = Row; r <= LastRow; r++) Ws.Sheet.Row(r).CustomHeight = false;
        }
    }

    internal class MigrantRangeImpl : RangeImpl, IMigrantRange
    {
        public MigrantRangeImpl(Worksheet ws) : base(ws, 1, 1, 1, 1) { }

        public new IRange this[int Row, int Column] { get { ResetRowColumn(Row, Column); return this; } }

        public void ResetRowColumn(int Row, int Column) { this.Row = LastRow = Row; this.Column = LastColumn = Column; }
    }

}

namespace Syncfusion.XlsIO
{
    using Syncfusion.XlsIO.Implementation;

    /// <summary>Font and fill of a range.</summary>
    public interface IExtendedFormat
    {
        CellFont Font { get; }
        Color Color { get; set; }
        ExcelHAlign HorizontalAlignment { get; set; }
    }

    public class CellStyle : IExtendedFormat
    {
        private readonly RangeImpl _rng;
        internal CellStyle(RangeImpl rng) { _rng = rng; Font = new CellFont(rng); }

        public CellFont Font { get; }

        public ExcelHAlign HorizontalAlignment { get => _rng.HorizontalAlignment; set => _rng.HorizontalAlignment = value; }

        /// <summary>Solid fill colour.</summary>
        public Color Color
        {
            get { var s = _rng.Cells.Style.Fill.BackgroundColor.Rgb; return string.IsNullOrEmpty(s) ? Color.Empty : Color.FromArgb(int.Parse(s, NumberStyles.HexNumber)); }
            set { var f = _rng.Cells.Style.Fill; f.PatternType = ExcelFillStyle.Solid; f.BackgroundColor.SetColor(value); }
        }
    }

    public class CellFont
    {
        private readonly RangeImpl _rng;
        internal CellFont(RangeImpl rng) { _rng = rng; }
        private ExcelFont F => _rng.Cells.Style.Font;

        public bool Bold { get => F.Bold; set => F.Bold = value; }
        public bool Italic { get => F.Italic; set => F.Italic = value; }
        public ExcelUnderline Underline
        {
            get => F.UnderLine ? (F.UnderLineType == ExcelUnderLineType.Double ? ExcelUnderline.Double : ExcelUnderline.Single) : ExcelUnderline.None;
            set { F.UnderLine = value != ExcelUnderline.None; if (value != ExcelUnderline.None) F.UnderLineType = value == ExcelUnderline.Double ? ExcelUnderLineType.Double : ExcelUnderLineType.Single; }
        }
        public string FontName { get => F.Name; set => F.Name = value; }
        public double Size { get => F.Size; set => F.Size = (float)value; }
        public Color RGBColor
        {
            get { var s = F.Color.Rgb; return string.IsNullOrEmpty(s) ? Color.Empty : Color.FromArgb(int.Parse(s, NumberStyles.HexNumber)); }
            set => F.Color.SetColor(value);
        }
    }
}
