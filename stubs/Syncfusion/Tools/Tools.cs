// Stand-in for Syncfusion Windows Forms Tools (Syncfusion.Windows.Forms.Tools): plain Windows Forms controls with the members this project calls.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;
using Syncfusion.Drawing;

namespace Syncfusion.Windows.Forms.Tools
{
    public enum CaptionAlignment { Office2007_Horizontal, Office2007_Vertical }
    public enum CaptionStyle { Top, Bottom, Office2007 }
    public enum ToolStripBorderStyle { None, Office2007, StaticEdge }
    public enum FlowAlignment { Center, Near, Far }
    public enum FlowLayoutMode { Horizontal, Vertical }
    public enum TreeSelectionMode { Single, MultiSelectSameLevel, MultiSelectAll }

    public class SelectedIndexChangingArgs : CancelEventArgs
    {
        public SelectedIndexChangingArgs(int newIndex, int prevIndex) { NewIndex = newIndex; PrevIndex = prevIndex; }
        public int NewIndex { get; }
        public int PrevIndex { get; }
    }

    public class MouseClickCancelEventArgs : CancelEventArgs
    {
        public MouseClickCancelEventArgs(Point point) { MouseClickPoint = point; }
        public Point MouseClickPoint { get; }
    }

    public class TextBoxExt : TextBox, ISupportInitialize
    {
        public string OverflowIndicatorToolTipText { get; set; }
        public void BeginInit() { }
        public void EndInit() { }
    }

    public class ComboBoxAdv : ComboBox, ISupportInitialize
    {
        /// <summary>
        /// Border3DStyle, IgnoreThemeBackground and Style are only stored, so the box draws as a
        /// plain ComboBox; in Syncfusion they change its border and visual style.
        /// </summary>
        public Border3DStyle Border3DStyle { get; set; }
        public bool IgnoreThemeBackground { get; set; }
        public VisualStyle Style { get; set; }
        public void BeginInit() { }
        public void EndInit() { }
    }

    public class RadioButtonAdv : RadioButton { }

    public class ButtonAdv : Button
    {
        /// <summary>
        /// Appearance and UseVisualStyle are only stored and the button draws as a standard Button,
        /// whereas Syncfusion's ButtonAdv draws itself in the chosen appearance.
        /// </summary>
        public ButtonAppearance Appearance { get; set; }
        public bool UseVisualStyle { get; set; }
    }

    /// <summary>Settings of the drop-down calendar; the picker's own calendar does the picking.</summary>
    public class MonthCalendarAdv : Control, ISupportInitialize
    {
        public bool AllowMultipleSelection { get; set; }
        public CultureInfo Culture { get; set; } = CultureInfo.CurrentCulture;
        public Font DaysFont { get; set; }
        public Font HeaderFont { get; set; }
        public Font WeekFont { get; set; }
        public Syncfusion.Windows.Forms.Grid.GridBorderStyle GridLines { get; set; }
        public Color HeaderStartColor { get; set; }
        public Color HeaderEndColor { get; set; }
        public Color HeadForeColor { get; set; }
        public bool HeadGradient { get; set; }
        public int HeaderHeight { get; set; }
        public Size ScrollButtonSize { get; set; }
        public DateTime[] SelectedDates { get; set; } = new DateTime[0];
        public bool SizeToFit { get; set; }
        public VisualStyle Style { get; set; }
        public BrushInfo WeekInterior { get; set; }
        public ButtonAdv NoneButton { get; } = new ButtonAdv { Text = "None" };
        public ButtonAdv TodayButton { get; } = new ButtonAdv { Text = "Today" };
        public void BeginInit() { }
        public void EndInit() { }
    }

    public class DateTimePickerAdv : DateTimePicker, ISupportInitialize
    {
        public Border3DStyle Border3DStyle { get; set; }
        public BorderStyle BorderStyle { get; set; }
        public MonthCalendarAdv Calendar { get; } = new MonthCalendarAdv();
        public DateTimePickerFormat ClipboardFormat { get; set; }
        public Image DropDownImage { get; set; }
        public VisualStyle Style { get; set; }
        /// <summary>The earliest date; values before the picker's own minimum are clamped to it.</summary>
        public DateTime MinValue
        {
            get => MinDate;
            set => MinDate = value < DateTimePicker.MinimumDateTime ? DateTimePicker.MinimumDateTime : value;
        }
        public void BeginInit() { }
        public void EndInit() { }
    }

    public class ContextMenuStripEx : ContextMenuStrip
    {
        public enum ContextMenuStyle { Default, SAPExplorer, Office2007, Metro }
        public ContextMenuStripEx() { }
        public ContextMenuStripEx(IContainer container) : base(container) { }
        /// <summary>
        /// MetroColor and Style are only stored and the menu renders as a plain ContextMenuStrip,
        /// while Syncfusion's ContextMenuStripEx draws in the chosen style.
        /// </summary>
        public Color MetroColor { get; set; }
        public ContextMenuStyle Style { get; set; }
    }

    public class ToolStripEx : ToolStrip
    {
        public enum ColorScheme { Blue, Silver, Black, Managed }
        /// <summary>
        /// These settings are only stored, so no caption, image or launcher button is drawn, which
        /// Syncfusion's ToolStripEx shows when ShowCaption and ShowLauncher are set.
        /// </summary>
        public new ToolStripBorderStyle BorderStyle { get; set; }
        public CaptionAlignment CaptionAlignment { get; set; }
        public CaptionStyle CaptionStyle { get; set; }
        public Image Image { get; set; }
        public ColorScheme OfficeColorScheme { get; set; }
        public bool ShowCaption { get; set; }
        public bool ShowLauncher { get; set; }
    }

    public class TabRendererMetro { }

    public class TabPageAdv : TabPage
    {
        public TabPageAdv() { }
        public TabPageAdv(string text) : base(text) { }
    }

    /// <summary>A tab control whose tabs can carry a close button and be renamed by double-clicking them.</summary>
    public class TabControlAdv : TabControl, ISupportInitialize
    {
        bool closeButton;
        public BorderStyle BorderStyle { get; set; }
        public bool LabelEdit { get; set; }
        /// <summary>
        /// TabStyle is stored but never read, so tabs keep the standard TabControl look; in
        /// Syncfusion the type given here picks the tab renderer, such as TabRendererMetro.
        /// </summary>
        public Type TabStyle { get; set; }
        public bool ThemesEnabled { get; set; }
        public bool ShowTabCloseButton
        {
            get => closeButton;
            set { closeButton = value; DrawMode = value ? TabDrawMode.OwnerDrawFixed : TabDrawMode.Normal; Padding = value ? new Point(14, 3) : new Point(6, 3); }
        }
        public void BeginInit() { }
        public void EndInit() { }

        Rectangle CloseRect(int i) { var r = GetTabRect(i); return new Rectangle(r.Right - 14, r.Top + (r.Height - 10) / 2, 10, 10); }
        protected override void OnDrawItem(DrawItemEventArgs e)
        {
            var r = GetTabRect(e.Index);
            TextRenderer.DrawText(e.Graphics, TabPages[e.Index].Text, Font, new Rectangle(r.Left + 2, r.Top, r.Width - 16, r.Height), ForeColor, TextFormatFlags.VerticalCenter | TextFormatFlags.Left);
            var x = CloseRect(e.Index);
            e.Graphics.DrawLine(SystemPens.ControlText, x.Left, x.Top, x.Right, x.Bottom);
            e.Graphics.DrawLine(SystemPens.ControlText, x.Right, x.Top, x.Left, x.Bottom);
        }
        protected override void OnMouseDown(MouseEventArgs e)
        {
            if (closeButton) for (int i = 0; i < TabCount; i++) if (CloseRect(i).Contains(e.Location)) { TabPages.RemoveAt(i); return; }
            base.OnMouseDown(e);
        }
        protected override void OnMouseDoubleClick(MouseEventArgs e)
        {
            base.OnMouseDoubleClick(e);
            if (!LabelEdit) return;
            for (int i = 0; i < TabCount; i++)
            {
                if (!GetTabRect(i).Contains(e.Location)) continue;
                var page = TabPages[i]; var box = new TextBox { Text = page.Text, Bounds = GetTabRect(i) };
                void Done(bool keep) { if (box.Parent == null) return; if (keep && box.Text.Trim() != "") page.Text = box.Text; Controls.Remove(box); box.Dispose(); }
                box.KeyDown += (s, k) => { if (k.KeyCode == Keys.Enter || k.KeyCode == Keys.Escape) { k.SuppressKeyPress = true; Done(k.KeyCode == Keys.Enter); } };
                box.Leave += (s, a) => Done(true);
                Controls.Add(box); box.BringToFront(); box.Focus(); box.SelectAll();
                return;
            }
        }
    }

    /// <summary>Lays out the child controls of ContainerControl in rows (Horizontal) or columns (Vertical); ReverseRows runs them from the far side.</summary>
    public class FlowLayout : Component, ISupportInitialize
    {
        Control container; FlowLayoutMode mode; bool reverse;
        public FlowLayout() { }
        public FlowLayout(IContainer container) { container?.Add(this); }
        public FlowAlignment Alignment { get; set; }
        public int HGap { get; set; }
        public int VGap { get; set; }
        public int TopMargin { get; set; }
        public int BottomMargin { get; set; }
        public int LeftMargin { get; set; }
        public FlowLayoutMode LayoutMode { get => mode; set { mode = value; container?.PerformLayout(); } }
        public bool ReverseRows { get => reverse; set { reverse = value; container?.PerformLayout(); } }
        public Control ContainerControl
        {
            get => container;
            set { if (container != null) container.Layout -= OnLayout; container = value; if (value != null) value.Layout += OnLayout; }
        }
        public void BeginInit() { }
        public void EndInit() { container?.PerformLayout(); }

        void OnLayout(object sender, LayoutEventArgs e)
        {
            var items = new List<Control>(); foreach (Control c in container.Controls) if (c.Visible) items.Add(c);
            bool horizontal = mode == FlowLayoutMode.Horizontal;
            int extent = horizontal ? container.ClientSize.Width : container.ClientSize.Height - TopMargin - BottomMargin;
            // split into lines, each no longer than the container
            var lines = new List<List<Control>>(); var line = new List<Control>(); int used = 0;
            foreach (var c in items)
            {
                int len = horizontal ? c.Width : c.Height;
                if (line.Count > 0 && used + len > extent) { lines.Add(line); line = new List<Control>(); used = 0; }
                line.Add(c); used += len + (horizontal ? HGap : VGap);
            }
            if (line.Count > 0) lines.Add(line);
            int across = horizontal ? TopMargin : LeftMargin;
            foreach (var l in lines)
            {
                int total = -(horizontal ? HGap : VGap), thick = 0;
                foreach (var c in l) { total += (horizontal ? c.Width + HGap : c.Height + VGap); thick = Math.Max(thick, horizontal ? c.Height : c.Width); }
                int pos = Alignment == FlowAlignment.Center ? (extent - total) / 2 : Alignment == FlowAlignment.Far ? extent - total : 0;
                foreach (var c in l)
                {
                    int len = horizontal ? c.Width : c.Height, at = reverse ? extent - pos - len : pos;
                    c.Location = horizontal ? new Point(at, across) : new Point(across, TopMargin + at);
                    pos += len + (horizontal ? HGap : VGap);
                }
                across += thick + (horizontal ? VGap : HGap);
            }
        }
    }
}
