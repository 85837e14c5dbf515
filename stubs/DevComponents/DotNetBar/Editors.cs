// Stand-in for DevComponents DotNetBar: the Editors namespace (ComboItem, IntegerInput, DateTimeAdv.DateTimeInput).
using System;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;
using DevComponents.DotNetBar;

namespace DevComponents.Editors
{
    /// <summary>An entry of a ComboBoxEx: its text, value, image and look.</summary>
    [ToolboxItem(false), DesignTimeVisible(false)]
    public class ComboItem : Component
    {
        public string Text { get; set; } = "";
        public object Value { get; set; }
        public object Tag { get; set; }
        public Image Image { get; set; }
        public int ImageIndex { get; set; } = -1;
        public HorizontalAlignment ImagePosition { get; set; }
        public StringAlignment TextAlignment { get; set; }
        public Color BackColor { get; set; } = Color.Empty;
        public Color ForeColor { get; set; } = Color.Empty;
        public string FontName { get; set; } = "";
        public float FontSize { get; set; }
        public FontStyle FontStyle { get; set; }

        public override string ToString() => Text;

        /// <summary>An item equals another object when that object is its Value, so a list finds an item by its value.</summary>
        public override bool Equals(object obj) => ReferenceEquals(this, obj) || (obj != null && !(obj is ComboItem) && Equals(Value, obj));
        public override int GetHashCode() => base.GetHashCode();
    }

    /// <summary>The settings of an editor's button (clear, drop-down, free text).</summary>
    public class InputButtonSettings
    {
        public eShortcut Shortcut { get; set; }
        public bool Visible { get; set; }
        public int DisplayPosition { get; set; }

        internal bool Matches(Keys key) =>
            Shortcut == eShortcut.Del ? key == Keys.Delete : Shortcut == eShortcut.F2 ? key == Keys.F2 : Shortcut == eShortcut.F4 && key == Keys.F4;
    }

    /// <summary>An up-down box holding an int no lower than MinValue, shown with DisplayFormat.</summary>
    public class IntegerInput : NumericUpDown
    {
        public IntegerInput() { Minimum = int.MinValue; Maximum = int.MaxValue; }

        public ElementStyle BackgroundStyle { get; } = new ElementStyle();
        public InputButtonSettings ButtonFreeText { get; } = new InputButtonSettings();
        public string DisplayFormat { get; set; } = "";
        /// <summary>
        /// ShowUpDown is only stored here. The NumericUpDown base always shows its spin buttons,
        /// while in DotNetBar the up-down buttons of an IntegerInput show only when this is true.
        /// </summary>
        public bool ShowUpDown { get; set; }
        public eHorizontalAlignment InputHorizontalAlignment { get => (eHorizontalAlignment)(int)TextAlign; set => TextAlign = (HorizontalAlignment)(int)value; }
        public int MinValue { get => (int)Minimum; set => Minimum = value; }
        public new int Value { get => (int)base.Value; set => base.Value = Math.Max(Minimum, Math.Min(Maximum, value)); }

        protected override void UpdateEditText()
        {
            UserEdit = false;
            ChangingText = true;
            Text = ((int)base.Value).ToString(DisplayFormat, CultureInfo.CurrentCulture);
        }

        /// <summary>Reads the typed number, ignoring the DisplayFormat's other characters.</summary>
        protected override void ValidateEditText()
        {
            var digits = new string(Array.FindAll(Text.ToCharArray(), c => char.IsDigit(c) || c == '-'));
            UserEdit = false;
            if (int.TryParse(digits, out var v)) Value = v;
            UpdateEditText();
        }

        /// <summary>The typed number is taken on leaving the box too, not only on Enter.</summary>
        protected override void OnLeave(EventArgs e) { ValidateEditText(); base.OnLeave(e); }
    }
}

namespace DevComponents.Editors.DateTimeAdv
{
    /// <summary>Look and marked dates of a DateTimeInput's calendar.</summary>
    public class MonthCalendarSettings
    {
        /// <summary>
        /// The marked dates are only stored. The MonthCalendar that DropDown builds never receives
        /// them, while DotNetBar shows them marked in its popup calendar.
        /// </summary>
        public DateTime[] AnnuallyMarkedDates { get; set; } = new DateTime[0];
        public DateTime[] MarkedDates { get; set; } = new DateTime[0];
        public DateTime[] MonthlyMarkedDates { get; set; } = new DateTime[0];
        public DayOfWeek[] WeeklyMarkedDays { get; set; } = new DayOfWeek[0];
        public ElementStyle BackgroundStyle { get; } = new ElementStyle();
        public ElementStyle CommandsBackgroundStyle { get; } = new ElementStyle();
        public ElementStyle NavigationBackgroundStyle { get; } = new ElementStyle();
        public Size CalendarDimensions { get; set; } = new Size(1, 1);
        public bool ClearButtonVisible { get; set; }
        public bool TodayButtonVisible { get; set; }
        /// <summary>
        /// Nothing here reads this, and the popup always closes once a day is picked. In DotNetBar,
        /// a false value keeps the popup open after a day click.
        /// </summary>
        public bool DayClickAutoClosePopup { get; set; } = true;
        public DateTime DisplayMonth { get; set; } = DateTime.Today;
    }

    /// <summary>A date box: typed text is read on leaving; the arrow (unless its click is cancelled) drops a calendar; the clear button empties it.</summary>
    public class DateTimeInput : Control, System.ComponentModel.ISupportInitialize
    {
        // While the designer sets the properties, ValueChanged waits.
        bool initializing;
        public void BeginInit() { initializing = true; }
        public void EndInit() { initializing = false; }
        readonly CheckBox check = new CheckBox { Dock = DockStyle.Left, Width = 18, Visible = false };
        readonly DotNetBar.Controls.TextBoxX box = new DotNetBar.Controls.TextBoxX { Dock = DockStyle.Fill, BorderStyle = BorderStyle.None };
        readonly Button clear = new Button { Dock = DockStyle.Right, Width = 18, Text = "×", FlatStyle = FlatStyle.Flat, Visible = false, TabStop = false };
        readonly Button drop = new Button { Dock = DockStyle.Right, Width = 18, Text = "▾", FlatStyle = FlatStyle.Flat, TabStop = false };
        DateTime value = DateTime.Today;
        bool isEmpty, allowEmpty;
        eDateTimePickerFormat format;
        string customFormat = "";

        public DateTimeInput()
        {
            BackColor = SystemColors.Window;
            Padding = new Padding(2);
            Controls.AddRange(new Control[] { box, clear, drop, check });
            clear.FlatAppearance.BorderSize = drop.FlatAppearance.BorderSize = 0;
            box.WatermarkBehavior = eWatermarkBehavior.HideNonEmpty;
            box.Leave += (s, e) => ReadText();
            box.KeyDown += OnBoxKeyDown;
            clear.Click += (s, e) => { if (allowEmpty) IsEmpty = true; };
            drop.Click += (s, e) => DropDown();
            check.CheckedChanged += (s, e) => LockUpdateChanged?.Invoke(this, EventArgs.Empty);
            ShowText();
        }

        public event EventHandler ValueChanged;
        public event EventHandler LockUpdateChanged;
        public event CancelEventHandler ButtonDropDownClick;

        public ElementStyle BackgroundStyle { get; } = new ElementStyle();
        public InputButtonSettings ButtonClear { get; } = new InputButtonSettings();
        public InputButtonSettings ButtonDropDown { get; } = new InputButtonSettings { Visible = true };
        public MonthCalendarSettings MonthCalendar { get; } = new MonthCalendarSettings();
        public bool AutoAdvance { get; set; }
        /// <summary>
        /// This is only a stored flag, so setting it neither opens nor closes the popup. In
        /// DotNetBar, setting it true opens the calendar and false closes it.
        /// </summary>
        public bool IsPopupCalendarOpen { get; set; }
        public bool ShowUpDown { get; set; }
        public string SelectNextInputCharacters { get; set; } = "";
        public eDotNetBarStyle Style { get; set; }
        public eDateTimeSelectorVisibility DateTimeSelectorVisibility { get; set; }
        public eTimeSelectorFormat TimeSelectorTimeFormat { get; set; }
        public string WatermarkText { get => box.WatermarkText; set => box.WatermarkText = value; }
        public bool ShowCheckBox { get => check.Visible; set => check.Visible = value; }
        public bool LockUpdateChecked { get => check.Checked; set => check.Checked = value; }
        public bool AllowEmptyState { get => allowEmpty; set { allowEmpty = value; ShowButtons(); } }
        public eDateTimePickerFormat Format { get => format; set { format = value; ShowText(); } }
        public string CustomFormat { get => customFormat; set { customFormat = value ?? ""; ShowText(); } }

        public DateTime Value
        {
            get => value;
            set
            {
                var changed = isEmpty || this.value != value;
                this.value = value;
                isEmpty = false;
                ShowText();
                if (changed && !initializing) ValueChanged?.Invoke(this, EventArgs.Empty);
            }
        }

        public bool IsEmpty
        {
            get => isEmpty;
            set { if (isEmpty == value) return; isEmpty = value; ShowText(); if (!initializing) ValueChanged?.Invoke(this, EventArgs.Empty); }
        }

        string Pattern =>
            format == eDateTimePickerFormat.LongDate ? "D" : format == eDateTimePickerFormat.Time || format == eDateTimePickerFormat.TimeComputer ? "T"
            : format == eDateTimePickerFormat.Custom && customFormat.Length > 0 ? customFormat : "d";

        void ShowText() { box.Text = isEmpty ? "" : value.ToString(Pattern, CultureInfo.CurrentCulture); ShowButtons(); }

        void ShowButtons()
        {
            clear.Visible = ButtonClear.Visible && allowEmpty;
            drop.Visible = ButtonDropDown.Visible;
        }

        void ReadText()
        {
            var text = box.Text.Trim();
            if (text.Length == 0) { if (allowEmpty) IsEmpty = true; else ShowText(); return; }
            if (DateTime.TryParseExact(text, Pattern, CultureInfo.CurrentCulture, DateTimeStyles.None, out var d) || DateTime.TryParse(text, out d)) Value = d;
            else ShowText();
        }

        void OnBoxKeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Enter) ReadText();
            else if (ButtonDropDown.Matches(e.KeyCode)) DropDown();
            else if (ButtonClear.Matches(e.KeyCode) && allowEmpty && box.SelectionLength == box.TextLength) IsEmpty = true;
            else if (ShowUpDown && (e.KeyCode == Keys.Up || e.KeyCode == Keys.Down)) Value = (isEmpty ? DateTime.Today : value).AddDays(e.KeyCode == Keys.Up ? 1 : -1);
            else return;
            e.Handled = true;
        }

        void DropDown()
        {
            var cancel = new CancelEventArgs();
            ButtonDropDownClick?.Invoke(this, cancel);
            if (cancel.Cancel) return;
            var calendar = new System.Windows.Forms.MonthCalendar { MaxSelectionCount = 1 };
            if (!isEmpty) calendar.SetDate(value);
            var popup = new ToolStripDropDown { Padding = Padding.Empty };
            popup.Items.Add(new ToolStripControlHost(calendar) { Padding = Padding.Empty });
            calendar.DateSelected += (s, e) => { Value = value.TimeOfDay == TimeSpan.Zero || isEmpty ? e.Start : e.Start.Date + value.TimeOfDay; popup.Close(); };
            popup.Closed += (s, e) => BeginInvoke((Action)popup.Dispose);
            popup.Show(this, new Point(0, Height));
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            ControlPaint.DrawBorder(e.Graphics, ClientRectangle, SystemColors.ControlDark, ButtonBorderStyle.Solid);
        }
    }
}
