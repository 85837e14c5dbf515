using System;
using System.Data;
using System.Drawing;
using BrareNex.Common.Extensions;

namespace BrareNex.Libraries
{
    /// <summary>
    /// Optional item to use when dealing with an item for a combo box. Most controls and libraries that deal with items in a Combo box with a ComboItemCollection will be able to use this combo item. Just add it as needed.
    /// <para>The benefithe of this item is that we can use it on <see cref="BrareNex.Controls.PRComboBox"/> to allow the UI to deal with validation of non-listed rows</para>
    /// </summary>
    [Serializable()]
    public class ComboItem : Common.LookupValue
    {
        /// <summary>
        /// Gets/sets the code value of the item
        /// </summary>
        public string Code { get; set; } = "";

        /// <summary>
        /// An item is empty only when the base value and Code are both empty.
        /// </summary>
        public override bool IsEmpty() {
            return base.IsEmpty() && Code.IsEmpty();
        }

        /// <summary>
        /// This is always -1 unless a derived type overrides it.
        /// </summary>
        public virtual int Index { get => -1;  }


        /// <summary>
        /// Gets or sets extra information to be included with the combo item.
        /// <para>Example, could be the password to this item (for security), </para>
        /// </summary>
        public virtual string ExtraInfo { get; set; } = "";

        /// <summary>
        /// Gets or sets the tag element of the item; default is null
        /// </summary>
        public object Tag { get; set; } = null;

        /// <summary>
        /// Gets or sets the key mode used to reference the unique index of this comboItem given the current state of its values
        /// <para>To use the Key as an independent property, use ComboItem.GetKey(ID,Code,<paramref name="KeyMode"/>);</para>
        /// </summary>
        public ComboKeyModeEnum KeyMode { get; set; } = ComboKeyModeEnum._Default;

        /// <summary>
        /// Connects the ComboItem to a displayable image reference
        /// </summary>
        public virtual ItemImage Image { get; set; } = null;

        public virtual void Refresh() { }

        /// <summary>
        /// Connects the ComboItem to a specific styling to apply for the item
        /// </summary>
        public virtual ItemStyle Style { get; set; } = null;



        #region Constructors

        public ComboItem() { }

        public ComboItem(int id, string code, string text)
        {
            ID = id;
            Text = text;
            Code = code;
        }

        public ComboItem(int id, string text) : this(id, "", text) { }

        /// <summary>
        /// An ID of -1 marks an item that has only a code. In the Code_or_ID and Name modes such an
        /// item is keyed by its code.
        /// </summary>
        public ComboItem(string code, string text) : this(-1, code, text) { }

        public ComboItem(DataRow Row, string fldID, string fldText, string fldExtra = "") : base(Row,fldID,fldText)
        {
            // An existing column with a value fills ExtraInfo. Otherwise a name containing "[" is
            // passed to Row.GetValue. In every other case ExtraInfo stays "".
            if (!fldExtra.IsEmpty())
            {
                if (Row.Table.Columns.Contains(fldExtra) && !Row[fldExtra].IsNull())
                    ExtraInfo = Row[fldExtra].OnNull("").ToString();
                else if (fldExtra.Contains("["))
                    ExtraInfo = Row.GetValue(fldExtra, true, "|;", "|:");
            }
        }

        /// <summary>
        /// Tag, Style and Image are shared with Src, not cloned.
        /// </summary>
        public ComboItem(ComboItem Src) : this(Src.ID, Src.Code, Src.Text) {
            ExtraInfo = Src.ExtraInfo;
            KeyMode = Src.KeyMode;
            Tag = Src.Tag;
            Style = Src.Style;
            Image = Src.Image;
        }

        #endregion

        #region Indexable implementation

        public override string KeyForItem {
            // The key follows the current ID, Code and KeyMode. Changing any of them after the
            // item is stored in a keyed collection leaves the stored key out of date.
            get => GetKey(ID, Code,KeyMode);
        }

        /// <summary>
        /// With ID 5 and Code "AB": Code mode gives "AB", ID gives "5", Old_ID gives "A5",
        /// Code_or_ID gives "5", and Name gives "ID=5". With ID -1 and Code "AB": Code_or_ID gives
        /// "AB" and Name gives "Code=AB".
        /// </summary>
        public static string GetKey(int ID, string Code = "",ComboKeyModeEnum KeyMode = ComboKeyModeEnum._Default)
        {
            switch (KeyMode)
            {
                case ComboKeyModeEnum.Code:
                    // An empty code gives an empty key, so items without a code share the same
                    // key.
                    return Code;
                case ComboKeyModeEnum.ID:
                case ComboKeyModeEnum.Old_ID:
                    return (KeyMode == ComboKeyModeEnum.Old_ID ? "A" : "") + ID.ToString(); // With ID only and use prefix if ahyting
                case ComboKeyModeEnum.Code_or_ID:
                case ComboKeyModeEnum.Old_Code_or_ID:
                    if (!Code.IsEmpty() && ID < 0) return Code; // Code only
                    return (KeyMode == ComboKeyModeEnum.Old_Code_or_ID ? "A" : "") + ID.ToString(); // Use the ID if both are provided
                case ComboKeyModeEnum.Name:
                    if (!Code.IsEmpty() && ID < 0) return "Code=" + Code; // Code only
                    return $"ID={ID}"; // Use the ID if both are provided
            }
            // Any mode without a case ends here. For example, ID 5 and Code "AB" gives "5.AB".
            return $"{ID}.{Code}";
        }

        /// <summary>
        /// Gets a unique index value for this item using the specified key mode (default is "ID.Code")
        /// </summary>
        public string GetKey(ComboKeyModeEnum KeyMode = ComboKeyModeEnum._Default)
        {
            return GetKey(ID, Code, KeyMode);
        }
        #endregion

        #region Additional base members
        public override string ToString() => Text;
        #endregion

        /// <summary>
        /// Implements a styling to be applied on the ComboItem returned
        /// </summary>
        [Serializable()]
        public class ItemStyle
        {
            /// <summary>
            /// Color.Empty means no colour has been chosen for the item.
            /// </summary>
            public Color BackColor { get; set; } = Color.Empty;
            public Color ForeColor { get; set; } = Color.Empty;
            public string FontName { get; set; } = "";
            public decimal FontSize { get; set; } = 8;
            public FontStyle FontStyle { get; set; } = FontStyle.Regular;
            public StringAlignment Align { get; set; } = StringAlignment.Near;

            public ItemStyle() { }

            public ItemStyle(ItemStyle Src)
            {
                this.BackColor = Src.BackColor;
                this.ForeColor = Src.ForeColor;
                this.FontName = Src.FontName;
                this.FontSize = Src.FontSize;
                this.FontStyle = Src.FontStyle;
                this.Align = Src.Align;
            }
        }

        /// <summary>
        /// Implements an image element in the comboItem
        /// </summary>
        [Serializable()]
        public class ItemImage
        {
            /// <summary>
            /// Gets/Sets image to preserve in the ItemImage object
            /// </summary>
            [NonSerialized()]
            private Image _Image = null;
            /// <summary>
            /// Only this compressed copy is serialized, because the Image field is excluded.
            /// </summary>
            private byte[] _ImageData = null;
            public Image Image {
                get
                {
                    // After deserialization the image is rebuilt from the compressed bytes on
                    // first read and then cached.
                    if (_Image == null && _ImageData != null) _Image = Common.Compressor.Extract<Image>(_ImageData);
                    return _Image;
                }
                set
                {
                    _Image = value;
                    _ImageData = Common.Compressor.Compress(value, 0); // Keeps a copy of a serialized version of the image
                }
            }

            /// <summary>
            /// Gets/Sets the key of the image in a parent container (normally an image list control)
            /// </summary>
            public string Key { get; set; } = "";

            /// <summary>
            /// The value is true when Key is non-empty, when Index is 0 or more, or when an image
            /// is held. Reading Image here may trigger the extraction.
            /// </summary>
            public bool HasValue { get => !(Key.IsEmpty() && Index < 0) || Image != null; }

            /// <summary>
            /// Gets/Sets the index of the image in a parent container (normally an image list control)
            /// </summary>
            public int Index { get; set; } = -1;


            /// <summary>
            /// Gets or sets the alignment to horizontally draw the image
            /// </summary>
            public System.Windows.Forms.HorizontalAlignment Position { get; set; } = System.Windows.Forms.HorizontalAlignment.Left;

            public ItemImage() { }

            public ItemImage(string key, bool AlignLeft = true)
            {
                Key = key;
                // Passing false for AlignLeft places the image on the right.
                Position = (AlignLeft ? System.Windows.Forms.HorizontalAlignment.Left : System.Windows.Forms.HorizontalAlignment.Right);
            }

            public ItemImage(int index, bool AlignLeft = true)
            {
                Index = index;
                Position = (AlignLeft ? System.Windows.Forms.HorizontalAlignment.Left : System.Windows.Forms.HorizontalAlignment.Right);
            }

            public ItemImage(Image Img, bool AlignLeft = true)
            {
                Image = Img;
                Position = (AlignLeft ? System.Windows.Forms.HorizontalAlignment.Left : System.Windows.Forms.HorizontalAlignment.Right);
            }
        }
    }

}
