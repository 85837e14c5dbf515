/*
 * Describes one data field on top of DataFieldBase: a caption, display format, null text, default
 * value, lookup table number and a list of option flags. Read-only, insert-only, nullable, hidden
 * and primary-key behaviour all live as entries in that Options list, and the computed properties
 * read them back. The init methods change those flags and return the same instance, so they can be
 * chained after one of the New factories. Copying always goes through initFrom, which New(Field),
 * ToDerived, Clone and Clone<TOut> all use.
 */
using BrareNex.Common.Extensions;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Linq;

namespace BrareNex.Common.Data {
    [Serializable()]
    public class Field : Libraries.DataFieldBase {

        #region Child Properties

        private string _Text = "";

        [DefaultValue("")]
        public virtual string Text {
            get { return _Text; }
            // Every assignment raises PropertyChanged, even when the text does not change.
            set {
                _Text = value;
                PropertyChanged(nameof(Text), value);
            }
        }

        /// <summary>
        /// The list itself cannot be replaced, only edited. Content visibility makes a designer
        /// serialize its items rather than the list reference.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        public List<FieldOptionEnum> Options { get; } = new List<FieldOptionEnum>();

        [DefaultValue("")]
        public string DisplayFormat {
            get { return _DisplayFormat; }
            set {
                _DisplayFormat = value;
                PropertyChanged(nameof(DisplayFormat), value);
            }
        }
        private string _DisplayFormat = "";

        [DefaultValue("")]
        public string NullValueText {
            get { return _NullValueText; }
            set {
                _NullValueText = value;
                PropertyChanged(nameof(NullValueText), value);
            }
        }
        private string _NullValueText = "";

        [DefaultValue(null)]
        public object Tag { get; set; } = null;

        [DefaultValue(null)]
        public object DefaultValue { get; set; } = null;

        [DefaultValue(-1)]
        public int LookupTableNo { get; set; } = -1;

        #endregion


        #region Additional Properties

        /// <summary>
        /// Encodes the update rule as a number: 1 means Read_Only, 2 means Insert_Only, and 0 means
        /// neither. Read_Only wins if both flags are present.
        /// </summary>
        public int Updatable {
            get {
                if (Options.Contains(FieldOptionEnum.Read_Only)) {
                    return 1;
                } else if (Options.Contains(FieldOptionEnum.Insert_Only)) {
                    return 2;
                } else { return 0; }
            }
            // Both flags are cleared first, so at most one is left afterwards. For example,
            // setting 2 leaves only Insert_Only and the getter then returns 2, while setting 0 or
            // any value other than 1 or 2 leaves neither.
            set {
                Options.Remove(FieldOptionEnum.Read_Only);
                Options.Remove(FieldOptionEnum.Insert_Only);
                if (value == 1) {
                    Options.Add(FieldOptionEnum.Read_Only);
                } else if (value == 2) {
                    Options.Add(FieldOptionEnum.Insert_Only);
                }
            }
        }

        /// <summary>
        /// Computed only from the Allow_Null flag, which initNullable sets.
        /// </summary>
        public bool AllowNull { get { return Options.Contains(FieldOptionEnum.Allow_Null); } }

        #endregion


        #region Core Override Functions

        public override string ToString() { return Text; }

        #endregion


        #region Constructors

        public Field() { }

        /// <summary>
        /// Virtual so derived fields can return a copy of their own type. Here it returns a plain
        /// Field copy made through initFrom.
        /// </summary>
        public virtual Field ToDerived() { return Field.New(this); }

        /// <summary>
        /// Initialises / Sets what the Null Behaviour should be.
        /// </summary>
        public Field initNullable(bool AllowNull, string NullValueText = "") {
            // Removing before adding keeps Allow_Null present at most once when this is called
            // repeatedly.
            if (Options.Contains(FieldOptionEnum.Allow_Null)) { Options.Remove(FieldOptionEnum.Allow_Null); }
            if (AllowNull) { Options.Add(FieldOptionEnum.Allow_Null); }

            this.NullValueText = NullValueText;
            // Raised by hand because AllowNull has no setter of its own to notify.
            PropertyChanged(nameof(AllowNull), AllowNull);

            return this;
        }

        /// <summary>
        /// Initialises / Sets that this is a primary key.
        /// </summary>
        /// <param name="AllowInsert">Whether to allow insertion on it.</param>
        /// <param name="GenerateNewValue">Whether to generate a new primary key when one is not yet set. Must also have allowSave enabled since its insert.</param>
        /// <param name="AllowUpdate">Whether to allow the updating of the primary key. (Cascading Primary Keys)</param>
        public Field initPK(bool AllowInsert = false, bool GenerateNewValue = false, bool AllowUpdate = false) {
            // Primary-key flag added only once. Example: AllowInsert=true, GenerateNewValue=true,
            // AllowUpdate=false leaves IsPrimaryKey, Insert_Only and GenerateNewValueOnInsert, so
            // Updatable reads 2. With AllowUpdate=true neither restriction is added and Updatable
            // reads 0.
            if (!Options.Contains(FieldOptionEnum.IsPrimaryKey)) { Options.Add(FieldOptionEnum.IsPrimaryKey); }

            Options.Remove(FieldOptionEnum.Read_Only);
            Options.Remove(FieldOptionEnum.Insert_Only);
            if (!AllowUpdate) { Options.Add(AllowInsert ? FieldOptionEnum.Insert_Only : FieldOptionEnum.Read_Only); }

            // GenerateNewValue has no effect unless AllowInsert is also true.
            if (AllowInsert && GenerateNewValue) { Options.Add(FieldOptionEnum.GenerateNewValueOnInsert); }

            return this;
        }

        /// <summary>
        /// Initialises statistical / display properties.
        /// Recommended to set these before initialising more important properties about the field, as they will raise events to the controls.
        /// </summary>
        public Field initBehaviour(string Format, int LookupNo = -1, bool IsVisible = true) {
            DisplayFormat = Format;
            LookupTableNo = LookupNo;

            // Visibility is stored as the presence of Hidden, so it is removed first and re-added
            // only when not visible. The "Visible" notification name is not a property of this
            // class.
            Options.Remove(FieldOptionEnum.Hidden);
            if (!IsVisible) { Options.Add(FieldOptionEnum.Hidden); }
            PropertyChanged("Visible", IsVisible);

            return this;
        }

        /// <summary>
        /// Copies all properties from the source field.
        /// </summary>
        public virtual Field initFrom(Field Src) {
            FieldName = Src.FieldName;
            Text = Src.Text;
            DataType = Src.DataType;
            EnforceDataTypeOnValue = Src.EnforceDataTypeOnValue;

            // The source's options replace these ones wholesale rather than being merged.
            Options.Clear();
            Options.AddRange(Src.Options);
            NullValueText = Src.NullValueText;
            DefaultValue = Src.DefaultValue;

            Value = Src.Value;
            ValueText = Src.ValueText;
            Tag = Src.Tag;
            DisplayFormat = Src.DisplayFormat;
            LookupTableNo = Src.LookupTableNo;
            LookupFieldName = Src.LookupFieldName;
            // A single "All" notification follows the per-property ones raised by the individual
            // setters.
            PropertyChanged("All", null);

            return this;
        }

        /// <summary>
        /// Adds options to the options list.
        /// </summary>
        public virtual Field initOptions(params FieldOptionEnum[] values) {
            // Existing options are skipped, so repeated calls never duplicate a flag. Listeners
            // get one notification for the whole batch.
            for (int i = 0; i < values.Length; i++) {
                if (!Options.Contains(values[i])) { Options.Add(values[i]); }
            }
            PropertyChanged(nameof(Options), Options);

            return this;
        }

        /// <summary>
        /// The argument order separates the two overloads: this one takes the SqlDbType second, the
        /// next takes the caption second. So New("Code", "Caption") resolves to the next overload
        /// with VarChar.
        /// </summary>
        public static Field New(string FieldName, SqlDbType type, string Text = "") {
            Field n = new Field {
                FieldName = FieldName,
                Text = Text,
                DataType = type
            };

            return n;
        }

        public static Field New(string FieldName, string Text, SqlDbType type = SqlDbType.VarChar) {
            Field n = new Field()
            {
                FieldName = FieldName,
                Text = Text,
                DataType = type
            };

            return n;
        }

        public static Field New(Field Src) {
            Field n = new Field();
            return n.initFrom(Src);
        }

        /// <summary>
        /// Always produces a plain Field, even for derived instances; use Clone&lt;TOut&gt; to keep
        /// a derived type.
        /// </summary>
        public override object Clone() { return Field.New(this); }

        public TOut Clone<TOut>() where TOut : Field {
            // Activator needs TOut to have a parameterless constructor. Because initFrom is
            // virtual, an override in TOut runs for the copy.
            TOut n = (TOut)Activator.CreateInstance(typeof(TOut));
            n.initFrom(this);
            return n;
        }

        #endregion


    }

}
