// Stand-in for Syncfusion XlsIO (not served by any registry): charts on a worksheet, handing the work on to EPPlus charts.
using OfficeOpenXml.Drawing.Chart;

namespace Syncfusion.XlsIO
{
    public class ChartShapes
    {
        private readonly Worksheet _ws;
        internal ChartShapes(Worksheet ws) { _ws = ws; }

        /// <summary>A new column chart on the sheet.</summary>
        public IChartShape Add()
        {
            // Legend positions are matched by name on both sides. EPPlus has no position named
            // Corner, so setting Corner throws, and reading an EPPlus TopRight position throws as
            // well. Syncfusion accepts Corner.
            var c = _ws.Sheet.Drawings.AddChart("Chart" + (_ws.Sheet.Drawings.Count + 1), eChartType.ColumnClustered);
            return new ChartShape(c);
        }
    }

    public interface IChartShape
    {
        /// <summary>Values plotted; each row (IsSeriesInRows) or column is a series.</summary>
        IRange DataRange { get; set; }
        bool IsSeriesInRows { get; set; }
        ChartCategoryAxis PrimaryCategoryAxis { get; }
        ChartValueAxis PrimaryValueAxis { get; }
        ChartLegend Legend { get; }
        int TopRow { get; set; }
        int BottomRow { get; set; }
        int LeftColumn { get; set; }
        int RightColumn { get; set; }
    }

    public class ChartCategoryAxis
    {
        private readonly ChartShape _c;
        internal ChartCategoryAxis(ChartShape c) { _c = c; }
        private IRange _labels;
        public IRange CategoryLabels { get => _labels; set { _labels = value; _c.BuildSeries(); } }
    }

    public class ChartValueAxis
    {
        private readonly ExcelChart _c;
        internal ChartValueAxis(ExcelChart c) { _c = c; }
        public double MajorUnit { get => _c.YAxis.MajorUnit ?? 0; set => _c.YAxis.MajorUnit = value; }
    }

    public class ChartLegend
    {
        private readonly ExcelChart _c;
        internal ChartLegend(ExcelChart c) { _c = c; }
        public ExcelLegendPosition Position
        {
            get => (ExcelLegendPosition)System.Enum.Parse(typeof(ExcelLegendPosition), _c.Legend.Position.ToString());
            set => _c.Legend.Position = (eLegendPosition)System.Enum.Parse(typeof(eLegendPosition), value.ToString());
        }
    }

    internal class ChartShape : IChartShape
    {
        private readonly ExcelChart _c;
        private IRange _data;
        private bool _inRows;

        public ChartShape(ExcelChart c)
        {
            _c = c;
            PrimaryCategoryAxis = new ChartCategoryAxis(this);
            PrimaryValueAxis = new ChartValueAxis(c);
            Legend = new ChartLegend(c);
        }

        public IRange DataRange { get => _data; set { _data = value; BuildSeries(); } }
        public bool IsSeriesInRows { get => _inRows; set { _inRows = value; BuildSeries(); } }
        public ChartCategoryAxis PrimaryCategoryAxis { get; }
        public ChartValueAxis PrimaryValueAxis { get; }
        public ChartLegend Legend { get; }

        // Anchors are 1-based like the sheet; EPPlus counts from 0.
        public int TopRow { get => _c.From.Row + 1; set => _c.From.Row = value - 1; }
        public int BottomRow { get => _c.To.Row + 1; set => _c.To.Row = value - 1; }
        public int LeftColumn { get => _c.From.Column + 1; set => _c.From.Column = value - 1; }
        public int RightColumn { get => _c.To.Column + 1; set => _c.To.Column = value - 1; }

        private static string Address(IRange r, int r1, int c1, int r2, int c2) =>
            Implementation.RangeImpl.GetCellName(c1, r1) + ":" + Implementation.RangeImpl.GetCellName(c2, r2);

        /// <summary>Rebuilds the series from the data range, the orientation and the category labels.</summary>
        internal void BuildSeries()
        {
            while (_c.Series.Count > 0) _c.Series.Delete(0);
            // Every row or column of the data range becomes a series with no name, header cells
            // included. Syncfusion instead takes series names and category labels from text
            // headers inside the range.
            if (_data == null) return;
            var lbl = PrimaryCategoryAxis.CategoryLabels;
            string x = lbl == null ? null : Address(lbl, lbl.Row, lbl.Column, lbl.LastRow, lbl.LastColumn);
            if (_inRows)
                for (int r = _data.Row; r <= _data.LastRow; r++) _c.Series.Add(Address(_data, r, _data.Column, r, _data.LastColumn), x);
            else
                for (int c = _data.Column; c <= _data.LastColumn; c++) _c.Series.Add(Address(_data, _data.Row, c, _data.LastRow, c), x);
        }
    }
}
