using System;
using System.Drawing;
using Syncfusion.XlsIO;

namespace BrareNex.DataServices.Excel
{
    /// <summary>
    /// The look of a row, column, cell or range. Range.ApplyStyle writes only what is set: -1
    /// indent, false, "", a size of 1 or less, General alignment, empty colours and no border
    /// leave the cell as it is.
    /// </summary>
    [Serializable]
    public class CellStyle
    {
        public int IndentLevel { get; set; } = -1;
        public bool FontBold { get; set; } = false;
        public bool FontItalic { get; set; } = false;
        public bool FontUnderline { get; set; } = false;
        public string FontName { get; set; } = "";
        public double FontSize { get; set; } = 0;
        public bool WrapText { get; set; } = false;
        public HAlign HAlign { get; set; } = HAlign.General;
        public VAlign VAlign { get; set; } = VAlign.General;
        public Color FontColor { get; set; } = Color.Empty;
        public Color FillColor { get; set; } = Color.Empty;
        public Color BorderColor { get; set; } = Color.Empty;
        public ExcelLineStyle BorderStyle { get; set; } = ExcelLineStyle.None;
        public BorderSide BorderSides { get; set; } = BorderSide.None;
    }
}
