/*
 * Describes one display column as a Field plus a width, a text alignment and an image alignment,
 * and each of the three setters reports its change through PropertyChanged. Columns are built by
 * the constructors or the static New helpers, and copying goes through initFrom, which Clone also
 * uses. Bit-typed fields get centred text and image alignment, but only through the three-argument
 * constructor or when copied from a source that is not exactly a Column.
 */
using BrareNex.Common.Data;
using BrareNex.Common.Extensions;
using System;
using System.ComponentModel;
using System.Drawing;

namespace BrareNex.Common.ManagerForms
{
  [Serializable]
  public class Column : Field
  {
    /// <summary>
    /// -1 matches the DefaultValue attribute on Width.
    /// </summary>
    private int _Width = -1;
    private ContentAlignment _Align = ContentAlignment.MiddleLeft;
    private ImageAlignEnum _ImageAlign = ImageAlignEnum.LeftCenter;

    public Column()
    {
    }

    public Column(string Text, string FieldName, System.Data.SqlDbType Type)
    {
      this.Text = Text;
      this.FieldName = FieldName;
      this.DataType = Type;
      // For example, Column("Active", "IsActive", SqlDbType.Bit) ends up with MiddleCenter and
      // CenterCenter instead of the left-aligned defaults.
      if (Type == System.Data.SqlDbType.Bit) {
        Align = ContentAlignment.MiddleCenter;
        ImageAlign = ImageAlignEnum.CenterCenter;
      }
    }

    public Column(Field Src) : this()
    {
      initFrom(Src);
    }

    [DefaultValue(-1)]
    public int Width {
      get { return _Width; }
      set {
        _Width = value;
        PropertyChanged("Width", value);
      }
    }

    [DefaultValue(typeof(ContentAlignment), "MiddleLeft")]
    public ContentAlignment Align {
      get { return _Align; }
      set {
        _Align = value;
        PropertyChanged("Align", value);
      }
    }

    [DefaultValue(typeof(ImageAlignEnum), "LeftCenter")]
    public ImageAlignEnum ImageAlign {
      get { return _ImageAlign; }
      set {
        _ImageAlign = value;
        PropertyChanged("ImageAlign", value);
      }
    }

    /// <summary>
    /// Always -1 here. It is virtual so derived columns can report a real position.
    /// </summary>
    public virtual int Index {
      get { return -1; }
    }

    public override Field initFrom(Field Src)
    {
      // The check is on the exact type, so a source whose type derives from Column does not have
      // its width and alignments copied. Such a source with a Bit type falls into the centring
      // branch instead.
      if (Src.GetType() == typeof(Column)) {
        Column c = (Column)Src;
        Width = c.Width;
        Align = c.Align;
        ImageAlign = c.ImageAlign;
      }
      else if (Src.DataType == System.Data.SqlDbType.Bit) {
        Align = ContentAlignment.MiddleCenter;
        ImageAlign = ImageAlignEnum.CenterCenter;
      }
      base.initFrom(Src);
      return this;
    }

    public override object Clone()
    {
      // Always builds a plain Column and fills it through initFrom.
      Column ret = new Column();
      ret.initFrom(this);
      return ret;
    }

    /// <summary>
    /// Empty here. It is a virtual hook for derived columns.
    /// </summary>
    public virtual void AutoSize(bool IgnoreFixedWidth = false)
    {
    }

    /// <summary>
    /// These helpers use an object initializer rather than the three-argument constructor, so a Bit
    /// type passed here keeps the left-aligned defaults.
    /// </summary>
    public static Column New(
      string FieldName,
      System.Data.SqlDbType type,
      string Text = ""
    )
    {
      Column col = new Column() {
        FieldName = FieldName,
        Text = Text,
        DataType = type
      };
      return col;
    }

    /// <summary>
    /// This overload differs from the one above only in parameter order. New("Name", "Label") binds
    /// here, and the type defaults to VarChar.
    /// </summary>
    public static Column New(
      string FieldName,
      string Text,
      System.Data.SqlDbType type = System.Data.SqlDbType.VarChar
    )
    {
      Column col = new Column() {
        FieldName = FieldName,
        Text = Text,
        DataType = type
      };
      return col;
    }

    public static Column New(Field Src)
    {
      Column col = new Column(Src);
      return col;
    }
  }
}
