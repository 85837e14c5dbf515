/*
 * Holds display styling for one filter value, either as a colour with bold and italic flags or as
 * a CSS string. It is keyed by the value's text so FilterField can find it through a FilterValue's
 * KeyForItem.
 */
using BrareNex.Common.Extensions;
using BrareNex.Libraries;
using System;

namespace BrareNex.Common.ManagerForms
{
  [Serializable]
  public class FilterValueStyle: IIndexableObject<string>
  {
    public string KeyForItem {
      // A null value is keyed "NULL", the same key FilterField uses to spot a null entry.
      get { return (Value.IsNull()) ? "NULL" : Value.ToString(); }
    }

    public override string ToString()
    {
      return KeyForItem;
    }

    public object Value { get; set; } = null;
    public string Css { get; set; } = "";
    public string Color { get; set; } = "";
    public bool Bold { get; set; } = false;
    public bool Italic { get; set; } = false;

    public FilterValueStyle(object value, string color, bool bold, bool italic = false)
    {
      Value = value;
      Color = color;
      Bold = bold;
      Italic = italic;
    }

    public FilterValueStyle(object value, string css)
    {
      Value = value;
      Css = css;
    }
  }
}
