/*
 * Describes worksheet content in memory as rows, columns, single cells and styled ranges, and
 * writes it into a Syncfusion XlsIO worksheet. Columns are held as strings that are either a
 * number or a column letter, and each is turned into a numeric column index against the target
 * sheet only at write time. RowCell.ToExcel writes a formula, number, date or text and then styles
 * the cell through Range.ApplyStyle, which Range.ToExcel also uses for whole ranges. Each type
 * exposes a KeyForItem string so it can be stored in keyed collections.
 */
using BrareNex.Common.Extensions;
using BrareNex.Libraries;
using Syncfusion.XlsIO;
using System;
using System.Data;
using System.Linq;

namespace BrareNex.DataServices.Excel
{
  [Serializable]
  public class Row: IIndexableObject<string>
  {
    /// <summary>
    /// Cells are keyed by their column string, so a row holds one entry per column key.
    /// </summary>
    public KeyedCollection<string, RowCell> Cells { get; } = new KeyedCollection<string, RowCell>();
    public bool AutoSize { get; set; } = false;
    public int Size { get; set; } = -1;
    public CellStyle Style { get; set; } = null;

    public RowCell AddCell(string ColumnName, string Formula = "", object Value = null, SqlDbType Type = SqlDbType.Variant)
    {
      var c = new RowCell(ColumnName, "", null, SqlDbType.Variant) { Formula = Formula, Value = Value, DataType = Type };
      Cells.Add(c);
      return c;
    }

    public RowCell AddCell(int ColumnIndex, string Formula = "", object Value = null, SqlDbType Type = SqlDbType.Variant)
    {
      // The index becomes a numeric string such as "3", which GetColumnIndex later reads as column
      // 3 rather than a letter.
      return AddCell(ColumnIndex.ToString(), Formula, Value, Type);
    }

    public string KeyForItem => Index.ToString();

    public override string ToString() => Index.ToString();

    public int Index { get; set; } = 1;

    public Row(int RowNr)
    {
      Index = RowNr;
    }
  }

  [Serializable]
  public class Column : IIndexableObject<string>
  {
    public int Index { get; set; } = 1;
    public string Name { get; set; } = "";
    public bool AutoSize { get; set; } = false;
    public int Size { get; set; } = -1;
    public CellStyle Style { get; set; } = null;

    /// <summary>
    /// A named column is keyed by its name and an unnamed one by its index, e.g. Column(4) gives
    /// "4" and Column("B") gives "B".
    /// </summary>
    public string KeyForItem => Name.IsEmpty() ? Index.ToString() : Name;

    public override string ToString() => KeyForItem;

    public Column(int idx, bool AutoSize = false, int Size = -1)
    {
      Index = idx; Name = ""; this.AutoSize = AutoSize; this.Size = Size;
    }

    public Column(string name, bool AutoSize = false, int Size = -1)
    {
      // Index is -1 for name-based columns, so only the name identifies them.
      Index = -1; Name = name; this.AutoSize = AutoSize; this.Size = Size;
    }
  }

  public class RowCell : IIndexableObject<string>
  {
    public string Column { get; set; } = "A";
    public string Formula { get; set; } = "";
    public object Value { get; set; } = null;
    public SqlDbType DataType { get; set; } = SqlDbType.Variant;
    public CellStyle Style { get; set; } = new CellStyle();

    public virtual string KeyForItem => Column;

    public override string ToString() => Column;

    public RowCell(string ColName, string Formula = "", object Value = null, SqlDbType Type = SqlDbType.Variant)
    {
      Column = ColName; this.Formula = Formula; this.Value = Value; DataType = Type;
    }

    /// <summary>
    /// A positive numeric string is used directly as the column number; anything else is resolved
    /// through the sheet by addressing row 1, e.g. "C" looks up Sht.Range["C1"].Column and gets 3.
    /// </summary>
    private int GetColumnIndex(IWorksheet Sht)
    {
      int c = -1;
      if (Column.IsInteger())
      {
        c = Column.ToInt16(0, false);
      }
      if (c > 0)
        return c;
      else
        return Sht.Range[Column + "1"].Column;
    }

    internal void ToExcel(int Row, IWorksheet Sheet)
    {
      int c = GetColumnIndex(Sheet);
      // The sheet's migrant range is positioned at (Row, c) before the write, so the value and
      // style below land in that cell.
      IRange rng = Sheet.MigrantRange[Row, c];
      Sheet.MigrantRange.ResetRowColumn(Row, c);
      ToExcel(rng);
    }

    private void ToExcel(IRange Rng)
    {
      // A negative indent level means the cell's existing indent is left alone.
      if (Style.IndentLevel >= 0) Rng.IndentLevel = Style.IndentLevel;
      // A formula wins over Value; numeric types write Value as a double with 0 as the fallback;
      // date types write only a non-null value and otherwise leave the cell unchanged; all other
      // types write text, with null becoming "".
      if (!Formula.IsEmpty()) Rng.Formula = Formula; else
      if (DataType.IsNumeric()) Rng.Number = Value.ToDouble(0); else
      if (DataType.IsDateTime()) { if(!Value.IsNull()) Rng.DateTime = Convert.ToDateTime(Value); } else
        Rng.Value = Value.OnNull("").ToString();
      // Styling runs after the value is written; a null Style does nothing.
      Range.ApplyStyle(Rng, Style);
    }
  }

  [Serializable]
  public class Cell : RowCell
  {
    public int Row { get; set; } = 1;

    /// <summary>
    /// The key joins column and row, e.g. column "B" and row 5 give "B5".
    /// </summary>
    public override string KeyForItem => $"{Column}{Row}";

    public override string ToString()
    {
      return $"{Column}{Row}";
    }

    public Cell(int Row, string Col, string Formula = "", object Value = null, SqlDbType Type = SqlDbType.Variant): base(Col, Formula, Value, Type)
    {
      this.Row = Row;
    }
    internal void ToExcel(IWorksheet Sheet)
    {
      // The cell passes its own row to the inherited row-based write.
      ToExcel(Row, Sheet);
    }
  }

  [Serializable]
  public class Range : IIndexableObject<string>
  {
    public int Row1 { get; set; } = 1;
    public int Row2 { get; set; } = 1;
    public string Col1 { get; set; } = "A";
    public string Col2 { get; set; } = "A";
    public CellStyle Style { get; set; } = null;

    /// <summary>
    /// The key is an address such as "A1:C3", built from the stored strings even when the columns
    /// are numeric.
    /// </summary>
    public string KeyForItem => $"{Col1}{Row1}:{Col2}{Row2}";

    public override string ToString() => KeyForItem;

    public Range(int Row1, string Col1, int Row2, string Col2)
    {
      this.Row1 = Row1; this.Row2 = Row2; this.Col1 = Col1; this.Col2 = Col2;
    }

    public Range(int Row1, int Col1, int Row2, int Col2) : this (Row1, Col1.ToString(), Row2, Col2.ToString())
    {
    }
  
    /// <summary>
    /// When both columns are letters the address string is used directly; otherwise each side
    /// becomes a number, numeric strings parsed and letters looked up through a one-cell range,
    /// e.g. Range(2, "B", 4, "5") gives c1 = 2, c2 = 5 and Sht.Range[2, 2, 4, 5].
    /// </summary>
    internal IRange GetIRange(IWorksheet Sht)
    {
      int c1, c2;
      if (!Col1.IsInteger() && !Col2.IsInteger())
      {
        string rng = $"{Col1}{Row1}:{Col2}{Row2}";
        return Sht.Range[rng];
      }
      else
      {
        c1 = Col1.IsInteger() ? Col1.ToInt16(0, false) : -1;
        c2 = Col2.IsInteger() ? Col2.ToInt16(0, false) : -1;
        if (c1 < 0)
          c1 = Sht.Range[$"{Col1}{Row1}"].Column;
        if (c2 < 0)
          c2 = Sht.Range[$"{Col2}{Row2}"].Column;
        return Sht.Range[Row1, c1, Row2, c2];
      }
    }

    internal void ToExcel(IWorksheet Sht)
    {
      ApplyStyle(GetIRange(Sht), Style);
    }

    /// <summary>
    /// Only style settings that differ from their defaults are written, so anything left unset
    /// keeps the range's current formatting; the boolean flags can switch bold, italic, underline
    /// or wrap on but never off. Alignment enums are cast to XlsIO's enums by numeric value.
    /// </summary>
    internal static void ApplyStyle(IRange Rng, CellStyle Style)
    {
      if (Style == null)
        return;
      if (Style.FontBold) Rng.CellStyle.Font.Bold = Style.FontBold;
      if (Style.FontItalic) Rng.CellStyle.Font.Italic = Style.FontItalic;
      if (Style.FontUnderline) Rng.CellStyle.Font.Underline = ExcelUnderline.Single;
      if (!Style.FontName.IsEmpty()) Rng.CellStyle.Font.FontName = Style.FontName;
      if (Style.FontSize > 1D) Rng.CellStyle.Font.Size = Style.FontSize;
      if (Style.WrapText) Rng.WrapText = Style.WrapText;
      if (Style.HAlign != HAlign.General) Rng.HorizontalAlignment = (ExcelHAlign)Style.HAlign;
      if (Style.VAlign != VAlign.General) Rng.VerticalAlignment = (ExcelVAlign)Style.VAlign;
      if (!Style.FontColor.IsEmpty) Rng.CellStyle.Font.RGBColor = Style.FontColor;
      if (!Style.FillColor.IsEmpty) Rng.CellStyle.Color = Style.FillColor;
      // Borders need a line style, at least one side and a colour; All draws both the outline and
      // the inner lines.
      if (Style.BorderStyle != ExcelLineStyle.None && Style.BorderSides != 0 && !Style.BorderColor.IsEmpty)
      {
        ExcelLineStyle bs = Style.BorderStyle;
        if (Style.BorderSides.HasFlag(BorderSide.All) || Style.BorderSides.HasFlag(BorderSide.Outside))
          Rng.BorderAround(bs, Style.BorderColor);
        if (Style.BorderSides.HasFlag(BorderSide.All) || Style.BorderSides.HasFlag(BorderSide.Inside))
          Rng.BorderInside(bs, Style.BorderColor);
      }
    }
  }

}
