/*
 * Describes one row of an input form. InputRowBase adds a numeric field ID and an input type to
 * DataFieldBase and chooses the key used for indexing: the field name, or else the ID. InputRow
 * adds captions and an Options object whose concrete class is chosen from InputType the first time
 * Options is read and is then kept. Each options class holds editor settings and works out
 * HasValue and DisplayText by reading the owning row's Value through Parent, which the Options
 * setter fills in. Because creation is lazy, InputType should be set before Options is first read;
 * changing it later does not replace the existing object.
 */
using BrareNex.Common.Extensions;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Windows.Forms;

namespace BrareNex.Common.Editors {
    [Serializable]
    public class InputRowBase : BrareNex.Libraries.DataFieldBase, Libraries.IIndexableObject<string> {

        /// <summary>
        /// Example: an empty FieldName with FieldID 7 gives the key "7".
        /// </summary>
        public override string KeyForItem => FieldName.IsEmpty() ? FieldID.ToString() : FieldName;

        public override string ToString() { return FieldName.IsEmpty() ? $"Field: {FieldID}" : FieldName; }

        /// <summary>
        /// False for a fresh row, whose name is empty and whose ID is -1.
        /// </summary>
        public bool HasKey => !FieldName.IsEmpty() || FieldID >= 0;

        /// <summary>
        /// Derived only from the base IsNull. Options classes apply their own, stricter tests.
        /// </summary>
        public bool HasValue => !IsNull;

        public int FieldID { get; set; } = -1;

        /// <summary>
        /// Heading is the default, and OptionsBase.IsMeta treats such rows as meta rows.
        /// </summary>
        public InputTypeEnum InputType { get; set; } = InputTypeEnum.Heading;

        #region Constructors

        public InputRowBase() { }

        /// <summary>
        /// Copies only the base-level identity, type, lookup and value. Captions and Options of an
        /// InputRow source are not carried over.
        /// </summary>
        public InputRowBase(InputRowBase Src) {
            FieldID = Src.FieldID;
            FieldName = Src.FieldName;
            DataType = Src.DataType;
            EnforceDataTypeOnValue = Src.EnforceDataTypeOnValue;

            InputType = Src.InputType;
            LookupFieldName = Src.LookupFieldName;
            Value = Src.Value;
            ValueText = Src.ValueText;
        }

        #endregion


    }


    [Serializable]
    public class InputRow : InputRowBase {

        #region Core Properties and Functions

        public string Text { get; set; } = "";

        public string HelpText { get; set; } = "";

        public string WatermarkText { get; set; } = "";

        /// <summary>
        /// Stays null until an options object is assigned or lazily created.
        /// </summary>
        protected OptionsBase _Options = null;

        public OptionsBase Options {
            // When nothing is assigned yet, CreateOptionsObject stores a new object through the
            // setter, so later reads return that same instance with Parent already linked.
            get { return _Options != null ? _Options : CreateOptionsObject(); }
            set {
                _Options = value;
                // Linking Parent lets the options read this row's Value and WatermarkText.
                // Assigning null is allowed, and the next read then creates a fresh object.
                if (_Options != null) { _Options.Parent = this; }
            }
        }

        /// <summary>
        /// Deliberately empty, so property notifications from the base class have no effect for
        /// input rows.
        /// </summary>
        protected override void PropertyChanged(string PropertyName, object Value) { }

        /// <summary>
        /// Caption first, then field name, then the ID, e.g. "Field: 7".
        /// </summary>
        public override string ToString() {
            if (!Text.IsEmpty()) { return Text; }
            return FieldName.IsEmpty() ? $"Field: {FieldID}" : FieldName;
        }

        /// <summary>
        /// DateTime and DateRange share DateOptions. Heading and any unlisted type get a plain
        /// OptionsBase. No case creates FileOptions, so that class has to be assigned through the
        /// setter.
        /// </summary>
        public OptionsBase CreateOptionsObject() {
            switch (InputType) {
                case InputTypeEnum.DateTime:
                case InputTypeEnum.DateRange:
                    Options = new DateOptions();
                    break;
                case InputTypeEnum.Numeric:
                    Options = new NumberOptions();
                    break;
                case InputTypeEnum.Text:
                    Options = new TextOptions();
                    break;
                case InputTypeEnum.DropdownList:
                    Options = new DropdownOptions();
                    break;
                case InputTypeEnum.DropdownTree:
                    Options = new TreeOptions();
                    break;
                case InputTypeEnum.BrowseButton:
                    Options = new BrowseButtonOptions();
                    break;
                case InputTypeEnum.Custom:
                    Options = new CustomControlOptions();
                    break;
                default:
                    Options = new OptionsBase();
                    break;
            }
            return Options;
        }

        #endregion


        #region Constructors

        public InputRow() { }

        #endregion


        #region Options Classes

        [Serializable]
        public class OptionsBase {

            /// <summary>
            /// Null until the object is assigned through InputRow.Options.
            /// </summary>
            internal InputRow Parent { get; set; } = null;

            public FieldWidthEnum Width { get; set; } = FieldWidthEnum.DefaultLong;

            public bool CanEdit { get; set; } = true;

            public bool CanView { get; set; } = true;

            public bool IsRequired { get; set; } = true;

            public bool UseDefaultForNew { get; set; } = false;

            public int NodelLevel { get; set; } = -1;

            /// <summary>
            /// Write-only: true picks Short, and false resets to DefaultLong rather than to any
            /// earlier width.
            /// </summary>
            public bool IsShort {
                set { Width = value ? FieldWidthEnum.Short : FieldWidthEnum.DefaultLong; }
            }

            /// <summary>
            /// With no parent row there is nothing to show, so this reports false.
            /// </summary>
            public virtual bool HasValue => Parent?.HasValue ?? false;

            /// <summary>
            /// The value's ToString when the row has a value, otherwise the row's watermark.
            /// </summary>
            public virtual string DisplayText => HasValue ? Parent.Value.ToString() : Parent.WatermarkText;

            public virtual bool IsMeta => Parent.InputType == InputTypeEnum.Heading;

            /// <summary>
            /// Copies only the settings declared here. Among the classes below, only TextOptions
            /// overrides this to copy more.
            /// </summary>
            public virtual void CopyFrom(OptionsBase Source) {
                UseDefaultForNew = Source.UseDefaultForNew;
                Width = Source.Width;
                CanEdit = Source.CanEdit;
                CanView = Source.CanView;
                IsRequired = Source.IsRequired;
                NodelLevel = Source.NodelLevel;
            }

            public OptionsBase() { }

        }

        [Serializable]
        public class CustomControlOptions : OptionsBase {

            public bool ShowAsPopup { get; set; } = false;

            /// <summary>
            /// Tests the value with ObjectsExt.IsNull rather than the row's own IsNull. The display
            /// text then comes from ValueText instead of Value.
            /// </summary>
            public override bool HasValue => !ObjectsExt.IsNull(Parent.Value);

            public override string DisplayText {
                get {
                    if (Parent == null) { return base.DisplayText; }
                    return HasValue ? Parent.ValueText : Parent.WatermarkText;
                }
            }

            public CustomControlOptions() { }

        }

        [Serializable]
        public class TreeOptions : OptionsBase {

            public BrareNex.Libraries.ComboTreeItem DefaultValue { get; set; } = null;

            public BrareNex.Libraries.ComboTreeItem NullValue { get; set; } = null;

            public IList<BrareNex.Libraries.ComboTreeItem> Values { get; set; } = null;

            public DropdownReturnTypeEnum ReturnType { get; set; } = DropdownReturnTypeEnum.Int16;

            /// <summary>
            /// Excluded from serialization, so it is null after a round trip and must be set again.
            /// </summary>
            [NonSerialized]
            public ImageList ImageList = null;

            /// <summary>
            /// Both the row's own null check and ObjectsExt.IsNull on the value must pass.
            /// </summary>
            public override bool HasValue {
                get {
                    if (!base.HasValue) { return false; }
                    return !ObjectsExt.IsNull(Parent.Value);
                }
            }

            public override string DisplayText {
                get {
                    // Returns an empty string instead of touching a missing parent.
                    if (Parent == null) { return ""; }
                    return HasValue ? Parent.Value.ToString() : Parent.WatermarkText;
                }
            }

            public TreeOptions() { }

        }

        [Serializable]
        public class DropdownOptions : OptionsBase {

            public DropdownEditorOptionEnum Editor { get; set; } = DropdownEditorOptionEnum.Internal;

            public BrareNex.Libraries.ComboItem DefaultValue { get; set; } = null;

            public BrareNex.Libraries.ComboItem NullValue { get; set; } = null;

            public List<BrareNex.Libraries.ComboItem> Values { get; set; } = null;

            public DataTable tblValues { get; set; } = null;

            /// <summary>
            /// Defaults to a DataFieldBase named "ID" of SqlDbType.Int.
            /// </summary>
            public BrareNex.Libraries.DataFieldBase fldID { get; set; } = new BrareNex.Libraries.DataFieldBase("ID", SqlDbType.Int, null, true);

            public string fldText { get; set; } = "";

            public string fldExtra { get; set; } = "";

            public List<string> Columns { get; set; } = null;

            public DropdownReturnTypeEnum ReturnType { get; set; } = DropdownReturnTypeEnum.Int16;

            /// <summary>
            /// Same two-stage null test as TreeOptions.
            /// </summary>
            public override bool HasValue {
                get {
                    if (!base.HasValue) { return false; }
                    return !ObjectsExt.IsNull(Parent.Value);
                }
            }

            public override string DisplayText {
                get {
                    if (Parent == null) { return ""; }
                    return HasValue ? Parent.Value.ToString() : Parent.WatermarkText;
                }
            }

            public DropdownOptions() { }

        }

        [Serializable]
        public class FileOptions : OptionsBase {

            /// <summary>
            /// Selects a group of dialog filters through ApplyFilterPreset. All_Files, or any value
            /// without its own case, resets the list to the single "All Files" entry.
            /// </summary>
            public enum FilterPresetEnum : byte {
                Documents = 0,
                Images = 1,
                Archives = 2,
                Videos = 3,
                Audio = 4,
                All_Media = 5,
                All_Presets = 10,
                All_Files = 20,
            }

            public bool CanRename { get; set; } = true;

            /// <summary>
            /// Extensions are listed without dots.
            /// </summary>
            public List<string> BlockedFileTypes { get; set; } = new List<string>(new string[] { "exe", "com", "cmd", "js", "vbs", "bat", "wsf" });

            /// <summary>
            /// Each entry pairs a display name, its Key, with an array of extensions, its Value1.
            /// The default is one "All Files" entry with "*.*".
            /// </summary>
            public List<Object<string[]>> OpenDialogFilters { get; set; } = new List<Object<string[]>>(new Object<string[]>[] { new Object<string[]>("All Files", new string[] { "*.*" }) });

            public string OpenDialogTitle { get; set; } = "Select a File";

            public string SaveDialogTitle { get; set; } = "Save File As...";

            public int MaxFileSize { get; set; } = 0;

            public string OpenDialogFilter() {
                List<string> f = new List<string>();
                // Pipes are stripped from names because the filter text uses "|" to separate names
                // from patterns. Each entry contributes a name, then its extension list joined
                // with ";". All entries are then joined with "|".
                f.AddRange(OpenDialogFilters.Select(item => item.Key.Replace("|", "") + "|" + StringExt.ToString(item.Value1, ";", "", "*.", "", "*.", "")));
                return StringExt.ToString(f, "|", "", "", "", "", "");
            }

            public override bool HasValue => !ObjectsExt.IsNull(Parent.Value);

            public override string DisplayText {
                get {
                    if (Parent == null) { return base.DisplayText; }

                    // The value must be a BrareNex.Libraries.File when set. Size is shown in
                    // kilobytes: a FileSize of 2,560,000 gives "report.pdf  (2,500kb)", and a
                    // FileSize of 0 shows no size suffix.
                    BrareNex.Libraries.File f = ObjectsExt.IsNull(Parent.Value) ? null : (BrareNex.Libraries.File)Parent.Value;
                    if (HasValue) {
                        return f.Filename + (f.FileSize != 0 ? "  (" + (f.FileSize / 1024).ToString("#,###") + "kb)" : "");
                    }
                    return Parent.WatermarkText;
                }
            }

            /// <summary>
            /// Write-only. Documents and Images get a combined entry ahead of their groups, while
            /// Archives does not. Each preset clears the list first.
            /// </summary>
            public FilterPresetEnum ApplyFilterPreset {
                set {
                    switch (value) {
                        case FilterPresetEnum.Documents:
                            InitFilter_Documents(true, true);
                            break;
                        case FilterPresetEnum.Images:
                            InitFilter_Images(true, true);
                            break;
                        case FilterPresetEnum.Videos:
                        case FilterPresetEnum.Audio:
                        case FilterPresetEnum.All_Media:
                            // Audio is turned off for Videos and video for Audio. For example,
                            // Videos passes AddAudio=false and AddVideo=true, and All_Media passes
                            // true for both.
                            InitFilter_Media(true, value != FilterPresetEnum.Videos, value != FilterPresetEnum.Audio, true);
                            break;
                        case FilterPresetEnum.Archives:
                            InitFilter_Archives(true, false);
                            break;
                        case FilterPresetEnum.All_Presets:
                            // Only the first call clears. The others append, and a combined "All
                            // File Types" entry built from everything already added is then put at
                            // the top.
                            InitFilter_Documents(true, true);
                            InitFilter_Images(false, true);
                            InitFilter_Media(false, true, true, true);
                            InitFilter_Archives(false, false);
                            OpenDialogFilters.Insert(0, AllItemsFilter("All File Types", OpenDialogFilters));
                            break;
                        default:
                            OpenDialogFilters.Clear();
                            OpenDialogFilters.Add(new Object<string[]>("All Files", new string[] { "*.*" }));
                            break;
                    }
                }
            }

            /// <summary>
            /// Each InitFilter method follows the same steps: optionally clear, build its groups,
            /// optionally add one combined entry, and append the groups after it. The combined
            /// entry therefore comes first within the block.
            /// </summary>
            public void InitFilter_Archives(bool ClearFirst = true, bool AddAllItemsItem = false) {
                if (ClearFirst) { OpenDialogFilters.Clear(); }

                List<Object<string[]>> f = new List<Object<string[]>>();
                f.Add(new Object<string[]>("Common Archive Types", new string[] { "zip", "zipx", "rar", "7z", "s7z" }));
                f.Add(new Object<string[]>("Uncommon Archive Types", new string[] { "arj", "lzh", "cab", "ace" }));

                if (AddAllItemsItem) { OpenDialogFilters.Add(AllItemsFilter("All Archive Types", f)); }
                OpenDialogFilters.AddRange(f);
            }

            public void InitFilter_Images(bool ClearFirst = true, bool AddAllItemsItem = true) {
                if (ClearFirst) { OpenDialogFilters.Clear(); }

                List<Object<string[]>> f = new List<Object<string[]>>();
                f.Add(new Object<string[]>("JPEG", new string[] { "jpg", "jpeg", "jfif", "jpe" }));
                f.Add(new Object<string[]>("Portable (Png / Gif)", new string[] { "png", "gif", "svg" }));
                f.Add(new Object<string[]>("Bitmaps", new string[] { "bmp", "dib", "tif", "tiff" }));

                if (AddAllItemsItem) { OpenDialogFilters.Add(AllItemsFilter("All Image Formats", f)); }
                OpenDialogFilters.AddRange(f);
            }

            public void InitFilter_Documents(bool ClearFirst = true, bool AddAllItemsItem = true) {
                if (ClearFirst) { OpenDialogFilters.Clear(); }

                List<Object<string[]>> f = new List<Object<string[]>>();
                f.Add(new Object<string[]>("Word Processor Documents", new string[] { "pdf", "docx", "doc", "dot", "dotx", "odt", "docm", "dotm", "rtf", "txt", "wpd", "xps" }));
                f.Add(new Object<string[]>("Spreadsheets", new string[] { "xlsx", "xls", "ods", "xlsm" }));
                f.Add(new Object<string[]>("Presentations", new string[] { "pptx", "ppt", "odp", "pptm" }));
                f.Add(new Object<string[]>("Other Office Files", new string[] { "mpp", "vsd", "vsdx", "vsdm", "vst", "vstx" }));
                f.Add(new Object<string[]>("Data Files", new string[] { "csv", "xml", "json", "mdb", "prn", "dat", "log", "sql", "accdb" }));
                f.Add(new Object<string[]>("Internet Documents", new string[] { "htm", "html", "xhtml", "mhtml" }));

                if (AddAllItemsItem) { OpenDialogFilters.Add(AllItemsFilter("All Document Formats", f)); }
                OpenDialogFilters.AddRange(f);
            }

            public void InitFilter_Media(bool ClearFirst = true, bool AddAudio = true, bool AddVideo = true, bool AddAllItemsItem = true) {
                if (ClearFirst) { OpenDialogFilters.Clear(); }

                List<Object<string[]>> f = new List<Object<string[]>>();
                if (AddAudio) { f.Add(new Object<string[]>("Audio Files", new string[] { "mp3", "aif", "mid", "mpa", "ogg", "wav", "wma" })); }
                if (AddVideo) { f.Add(new Object<string[]>("Video Formats", new string[] { "mp4", "mov", "mpg", "mpeg", "wmv", "avi", "m4v", "mkv", "vob", "3gp", "flv" })); }

                if (AddAllItemsItem) { OpenDialogFilters.Add(AllItemsFilter("All Media Files", f)); }
                OpenDialogFilters.AddRange(f);
            }

            /// <summary>
            /// Concatenates the extension arrays of the given entries in order, with no removal of
            /// repeats.
            /// </summary>
            internal Object<string[]> AllItemsFilter(string AllItemsName, List<Object<string[]>> Items) {
                List<string> f = new List<string>();
                for (int x = 0; x < Items.Count; x++) {
                    f.AddRange(Items[x].Value1);
                }
                return new Object<string[]>(AllItemsName, f.ToArray());
            }

            public FileOptions() { }

        }

        [Serializable]
        public class NumberOptions : OptionsBase {

            public int Decimals { get; set; } = 0;

            public string Format { get; set; } = "";

            public decimal Increment { get; set; } = 1m;

            public decimal? MinValue { get; set; } = null;

            public decimal? MaxValue { get; set; } = null;

            public decimal? DefaultValue { get; set; } = null;

            public NumberOptions() {
                // Numeric editors start short; DateOptions does the same.
                IsShort = true;
            }

            /// <summary>
            /// An explicit Format wins. Otherwise Decimals 2 gives "#,##0.00", and 0 or a negative
            /// count gives "#,##0".
            /// </summary>
            public string DisplayFormat() {
                if (!Format.IsEmpty()) {
                    return Format;
                } else if (Decimals > 0) {
                    return "#,##0." + new string('0', Decimals);
                } else {
                    return "#,##0";
                }
            }

            public override bool HasValue {
                get {
                    if (!base.HasValue) { return false; }
                    // A value counts only if its text contains a digit. For example, "-" or "abc"
                    // gives false, while "-5" gives true.
                    if (Parent.Value.ToString().IsEmpty()) { return false; }
                    return StringExt.ContainsAny(Parent.Value.ToString(), new string[] { "0", "1", "2", "3", "4", "5", "6", "7", "8", "9" });
                }
            }

            public override string DisplayText {
                get {
                    if (Parent == null) { return ""; }
                    if (!HasValue) { return Parent.WatermarkText; }
                    // Uses the Format property directly, not DisplayFormat(). With no Format the
                    // raw text is shown, so Decimals alone does not change the display.
                    if (Format.IsEmpty()) { return Parent.Value.ToString(); }

                    // Decimals decides whether the value is formatted as a decimal or as an Int64,
                    // with 0 as the fallback in both conversions.
                    if (Decimals > 0) {
                        return dbx.ToDecimal(Parent.Value, 0m).ToString(Format);
                    }
                    return dbx.ToInt64(Parent.Value, 0L, false).ToString(Format);
                }
            }

        }

        [Serializable]
        public class DateOptions : OptionsBase {

            public string Format { get; set; } = "";

            public DateEditorOptionEnum Editor { get; set; } = DateEditorOptionEnum.Internal;

            /// <summary>
            /// Date and Time are only consulted when Format is empty.
            /// </summary>
            public bool Date { get; set; } = true;

            public bool Time { get; set; } = true;

            public DateOptions() {
                IsShort = true;
            }

            /// <summary>
            /// With no explicit Format: Date and Time give "yyyy-MM-dd HH:mm", Time alone gives
            /// "HH:mm" because Trim drops the leading space, Date alone gives "yyyy-MM-dd", and
            /// neither gives "".
            /// </summary>
            public string DisplayFormat() {
                if (!Format.IsEmpty()) { return Format; }

                string f = Format;
                if (Date) { f = "yyyy-MM-dd"; }
                if (Time) { f = (f + " HH:mm").Trim(); }
                return f;
            }

            public override bool HasValue {
                get {
                    if (!base.HasValue) { return false; }
                    // A value counts only if dbx.ToDateTime turns it into a non-null date.
                    return dbx.ToDateTime(Parent.Value, (DateTime?)null).HasValue;
                }
            }

            public override string DisplayText {
                get {
                    if (Parent == null) { return base.DisplayText; }
                    // Builds the text from the converted date and DisplayFormat(), passing the
                    // watermark along, without consulting HasValue.
                    return DataTypesExt.ToString(dbx.ToDateTime(Parent.Value, (DateTime?)null), DisplayFormat(), Parent.WatermarkText);
                }
            }

        }

        [Serializable]
        public class BrowseButtonOptions : OptionsBase {

            public override bool HasValue => !ObjectsExt.IsNull(Parent.Value);

            public override string DisplayText {
                get {
                    if (Parent == null) { return base.DisplayText; }
                    // A set value must be an Object<object>, and only its Key is shown.
                    return HasValue ? ((Object<object>)Parent.Value).Key : Parent.WatermarkText;
                }
            }

            public BrowseButtonOptions() { }

        }

        [Serializable]
        public class TextOptions : OptionsBase {

            public int MaxLength { get; set; } = 0;

            public TextEditorOptionEnum Editor { get; set; } = TextEditorOptionEnum.Single_Textbox;

            public int Rows { get; set; } = 1;

            /// <summary>
            /// A null value is treated as an empty string, so both null and "" count as no value.
            /// </summary>
            public override bool HasValue => !ObjectsExt.OnNull(Parent.Value, "").ToString().IsEmpty();

            public override string DisplayText {
                get {
                    if (Parent == null) { return base.DisplayText; }
                    if (!HasValue) { return Parent.WatermarkText; }

                    if (Editor == TextEditorOptionEnum.Password) {
                        // A password shows one ● per character, revealing only the length.
                        return new string('●', Parent.Value.ToString().Length);
                    }
                    return Parent.Value.ToString();
                }
            }

            public override void CopyFrom(OptionsBase Source) {
                base.CopyFrom(Source);
                // Only a source of exactly TextOptions, not a subclass, passes on its editor,
                // length and row settings. Any other source copies just the base settings.
                if (Source.GetType() != typeof(TextOptions)) { return; }

                TextOptions f = (TextOptions)Source;
                Editor = f.Editor;
                MaxLength = f.MaxLength;
                Rows = f.Rows;
            }

            public TextOptions() { }

        }

        #endregion


    }

}
