// Stand-in for Krypton Toolkit (ComponentFactory.Krypton.Toolkit): header group, drop button and context menu built on plain Windows Forms.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace ComponentFactory.Krypton.Toolkit
{
    public enum PaletteMode { Global, ProfessionalSystem, Office2007Blue, Office2007Silver, Office2007Black, Office2010Blue, Office2010Silver, Office2010Black }
    public enum PaletteButtonSpecStyle { Generic, Close, ArrowUp, ArrowDown, ArrowLeft, ArrowRight }
    public enum PaletteButtonStyle { Standalone, ButtonSpec, BreadCrumb }
    public enum PaletteRectangleAlign { Inherit, Local, Control, Form }
    public enum PaletteRelativeAlign { Inherit, Near, Center, Far }
    public enum VisualOrientation { Top, Bottom, Left, Right }

    // ---------------- palette values (stored, read when painting) ----------------
    public class PaletteText { public Font Font { get; set; } public PaletteRectangleAlign ImageAlign { get; set; } public PaletteRelativeAlign TextH { get; set; } public Color Color1 { get; set; } public Color Color2 { get; set; } }
    public class PaletteImage { public PaletteRelativeAlign ImageH { get; set; } }
    public class PaletteContent { public PaletteText ShortText { get; } = new PaletteText(); public PaletteText LongText { get; } = new PaletteText(); public PaletteImage Image { get; } = new PaletteImage(); public Padding Padding { get; set; } }
    public class PaletteTriple { public PaletteContent Content { get; } = new PaletteContent(); }
    public class PaletteHeaderGroupState { public PaletteTriple HeaderPrimary { get; } = new PaletteTriple(); public PaletteTriple HeaderSecondary { get; } = new PaletteTriple(); }
    public class PaletteItemText { public PaletteText LongText { get; } = new PaletteText(); public PaletteText ShortText { get; } = new PaletteText(); }
    public class PaletteContextMenuState { public PaletteItemText ItemTextStandard { get; } = new PaletteItemText(); public PaletteItemText ItemTextAlternate { get; } = new PaletteItemText(); }

    public class ButtonValues
    {
        readonly Control owner; Image image;
        internal ButtonValues(Control c) { owner = c; }
        public string Text { get => owner.Text; set => owner.Text = value; }
        public Image Image { get => image; set { image = value; owner.Invalidate(); } }
    }

    public class HeaderValues
    {
        readonly Control owner; string heading = "", description = ""; Image image;
        internal HeaderValues(Control c) { owner = c; }
        public string Heading { get => heading; set { heading = value; owner.Invalidate(); } }
        public string Description { get => description; set { description = value; owner.Invalidate(); } }
        public Image Image { get => image; set { image = value; owner.Invalidate(); } }
    }

    // ---------------- context menu ----------------
    public class ContextPositionMenuArgs : CancelEventArgs
    {
        public ContextPositionMenuArgs(KryptonContextMenu menu) { KryptonContextMenu = menu; }
        public KryptonContextMenu KryptonContextMenu { get; }
    }

    public abstract class KryptonContextMenuItemBase : Component
    {
        public object Tag { get; set; }
        public bool Visible { get; set; } = true;
        internal abstract void AddTo(ToolStripItemCollection target, PaletteContextMenuState state);
    }

    public class KryptonContextMenuCollection : IEnumerable<KryptonContextMenuItemBase>
    {
        readonly List<KryptonContextMenuItemBase> list = new List<KryptonContextMenuItemBase>();
        public int Count => list.Count;
        public KryptonContextMenuItemBase this[int i] => list[i];
        public void Add(KryptonContextMenuItemBase item) => list.Add(item);
        public void AddRange(KryptonContextMenuItemBase[] items) => list.AddRange(items);
        public void Insert(int index, KryptonContextMenuItemBase item) => list.Insert(index, item);
        public void RemoveAt(int index) => list.RemoveAt(index);
        public void Clear() => list.Clear();
        public IEnumerator<KryptonContextMenuItemBase> GetEnumerator() => list.GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => list.GetEnumerator();
    }

    public class KryptonContextMenuHeading : KryptonContextMenuItemBase
    {
        public string Text { get; set; } = "Heading";
        public string ExtraText { get; set; } = "";
        internal override void AddTo(ToolStripItemCollection target, PaletteContextMenuState state)
        {
            if (!Visible) return;
            var l = new ToolStripLabel(string.IsNullOrEmpty(ExtraText) ? Text : Text + "  " + ExtraText) { Font = new Font(Control.DefaultFont, FontStyle.Bold), BackColor = SystemColors.ControlLight };
            target.Add(l);
        }
    }

    public class KryptonContextMenuItem : KryptonContextMenuItemBase
    {
        ToolStripMenuItem shown;
        public KryptonContextMenuItem() { }
        public KryptonContextMenuItem(string text) { Text = text; }
        public KryptonContextMenuItem(string text, EventHandler click) : this(text) { if (click != null) Click += click; }
        public event EventHandler Click;
        public string Text { get; set; } = "";
        public string ExtraText { get; set; } = "";
        public Image Image { get; set; }
        public bool Enabled { get; set; } = true;
        /// <summary>False keeps the menu open after this item is clicked.</summary>
        public bool AutoClose { get; set; } = true;
        bool check;
        public bool Checked { get => check; set { check = value; if (shown != null) shown.Checked = value; } }
        public void PerformClick() => Click?.Invoke(this, EventArgs.Empty);
        internal override void AddTo(ToolStripItemCollection target, PaletteContextMenuState state)
        {
            if (!Visible) return;
            shown = new ToolStripMenuItem(Text, Image) { Checked = check, Enabled = Enabled, ShortcutKeyDisplayString = ExtraText, Tag = this };
            shown.Click += (s, e) => PerformClick();
            target.Add(shown);
        }
    }

    public class KryptonContextMenuItems : KryptonContextMenuItemBase
    {
        public KryptonContextMenuCollection Items { get; } = new KryptonContextMenuCollection();
        /// <summary>
        /// StandardStyle is only stored and changes nothing here, whereas in Krypton it switches
        /// the items between the standard and the alternate item text styling.
        /// </summary>
        public bool StandardStyle { get; set; } = true;
        internal override void AddTo(ToolStripItemCollection target, PaletteContextMenuState state)
        {
            if (!Visible) return;
            foreach (var i in Items) i.AddTo(target, state);
        }
    }

    public class KryptonContextMenu : Component
    {
        public KryptonContextMenuCollection Items { get; } = new KryptonContextMenuCollection();
        /// <summary>
        /// StateCommon is passed to every AddTo call but no item reads it, so its fonts and colours
        /// change nothing here, whereas in Krypton they style the menu's items.
        /// </summary>
        public PaletteContextMenuState StateCommon { get; } = new PaletteContextMenuState();

        /// <summary>Builds a menu strip from the items and shows it at the screen point.</summary>
        public void Show(Point screen)
        {
            var strip = new ContextMenuStrip();
            foreach (var i in Items) i.AddTo(strip.Items, StateCommon);
            strip.Closing += (s, e) =>
            {
                if (e.CloseReason == ToolStripDropDownCloseReason.ItemClicked && strip.GetItemAt(strip.PointToClient(Cursor.Position))?.Tag is KryptonContextMenuItem k && !k.AutoClose) e.Cancel = true;
            };
            strip.Closed += (s, e) => strip.BeginInvoke((Action)strip.Dispose);
            strip.Show(screen);
        }
    }

    /// <summary>A button that opens its KryptonContextMenu; with Splitter only the arrow part opens it and the rest clicks.</summary>
    public class KryptonDropButton : Button
    {
        const int Arrow = 16;
        public KryptonDropButton() { Values = new ButtonValues(this); }
        public event EventHandler<ContextPositionMenuArgs> DropDown;
        public ButtonValues Values { get; }
        public PaletteTriple StateCommon { get; } = new PaletteTriple();
        public KryptonContextMenu KryptonContextMenu { get; set; }
        public VisualOrientation DropDownOrientation { get; set; } = VisualOrientation.Bottom;
        /// <summary>
        /// PaletteMode is only stored; this stub always paints with ButtonRenderer and system
        /// colours, whereas in Krypton it picks the palette the button is drawn with.
        /// </summary>
        public PaletteMode PaletteMode { get; set; }
        public bool Splitter { get; set; } = true;

        protected override void OnClick(EventArgs e)
        {
            if (Splitter && PointToClient(Cursor.Position).X < Width - Arrow) { base.OnClick(e); return; }
            var a = new ContextPositionMenuArgs(KryptonContextMenu);
            DropDown?.Invoke(this, a);
            if (a.Cancel || KryptonContextMenu == null) return;
            // Only Right opens the menu at the button's right edge; Top, Left and Bottom all open
            // it below the button, whereas Krypton opens it on the side the orientation names.
            KryptonContextMenu.Show(PointToScreen(DropDownOrientation == VisualOrientation.Right ? new Point(Width, 0) : new Point(0, Height)));
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            var g = e.Graphics;
            ButtonRenderer.DrawButton(g, ClientRectangle, Enabled ? System.Windows.Forms.VisualStyles.PushButtonState.Normal : System.Windows.Forms.VisualStyles.PushButtonState.Disabled);
            var c = StateCommon.Content; int x = Math.Max(0, c.Padding.Left) + 3, right = Width - Arrow - 2;
            var img = Values.Image;
            bool near = c.ShortText.TextH == PaletteRelativeAlign.Near;
            if (img != null)
            {
                int ix = c.Image.ImageH == PaletteRelativeAlign.Near || near ? x : (right - img.Width) / 2;
                g.DrawImage(img, ix, (Height - img.Height) / 2, img.Width, img.Height); x = ix + img.Width + 3;
            }
            var flags = TextFormatFlags.VerticalCenter | TextFormatFlags.EndEllipsis | (near || img != null ? TextFormatFlags.Left : TextFormatFlags.HorizontalCenter);
            TextRenderer.DrawText(g, Text, c.ShortText.Font ?? Font, Rectangle.FromLTRB(x, 0, right, Height), Enabled ? ForeColor : SystemColors.GrayText, flags);
            int ax = Width - Arrow / 2 - 4, ay = Height / 2;
            g.FillPolygon(Enabled ? SystemBrushes.ControlText : SystemBrushes.GrayText,
                DropDownOrientation == VisualOrientation.Right ? new[] { new Point(ax - 2, ay - 4), new Point(ax + 2, ay), new Point(ax - 2, ay + 4) } : new[] { new Point(ax - 4, ay - 2), new Point(ax + 4, ay - 2), new Point(ax, ay + 2) });
            if (Splitter) g.DrawLine(SystemPens.ControlDark, Width - Arrow - 1, 4, Width - Arrow - 1, Height - 5);
            if (Focused && ShowFocusCues) ControlPaint.DrawFocusRectangle(g, Rectangle.Inflate(ClientRectangle, -3, -3));
        }
    }

    // ---------------- header group ----------------
    public class ButtonSpecHeaderGroup : Component
    {
        /// <summary>
        /// Style is ignored, and only a spec of Type ArrowUp is drawn here, as an arrow that
        /// toggles collapse; other types show no button, whereas Krypton shows a button in the
        /// header for each spec.
        /// </summary>
        public PaletteButtonStyle Style { get; set; }
        public PaletteButtonSpecStyle Type { get; set; }
        public string UniqueName { get; set; }
    }

    public class KryptonGroupPanel : Panel, ISupportInitialize { public void BeginInit() { } public void EndInit() { } }

    /// <summary>A panel with a heading bar above its inner Panel and an optional second bar below; an ArrowUp button spec collapses it to the heading.</summary>
    public class KryptonHeaderGroup : Control, ISupportInitialize
    {
        bool secondary = true, collapsed; int expandedHeight;
        public KryptonHeaderGroup()
        {
            SetStyle(ControlStyles.ResizeRedraw | ControlStyles.OptimizedDoubleBuffer | ControlStyles.AllPaintingInWmPaint, true);
            ValuesPrimary = new HeaderValues(this); ValuesSecondary = new HeaderValues(this);
            Panel = new KryptonGroupPanel { BackColor = SystemColors.Window };
            Controls.Add(Panel);
        }
        public KryptonGroupPanel Panel { get; }
        public HeaderValues ValuesPrimary { get; }
        public HeaderValues ValuesSecondary { get; }
        public PaletteHeaderGroupState StateCommon { get; } = new PaletteHeaderGroupState();
        public List<ButtonSpecHeaderGroup> ButtonSpecs { get; } = new List<ButtonSpecHeaderGroup>();
        /// <summary>
        /// PaletteMode is only stored; the header colours are fixed in OnPaint, whereas in Krypton
        /// it picks the palette the group is drawn with.
        /// </summary>
        public PaletteMode PaletteMode { get; set; }
        public bool HeaderVisibleSecondary { get => secondary; set { secondary = value; PerformLayout(); Invalidate(); } }
        public void BeginInit() { }
        public void EndInit() => PerformLayout();

        Font PrimaryFont => StateCommon.HeaderPrimary.Content.ShortText.Font ?? new Font(Font, FontStyle.Bold);
        int PrimaryHeight => Math.Max(PrimaryFont.Height, ValuesPrimary.Image?.Height ?? 0) + (ValuesPrimary.Description != "" ? Font.Height : 0) + 8;
        int SecondaryHeight => secondary ? Font.Height + 6 : 0;
        // The inner Panel fills the room between the two bars.
        public override Rectangle DisplayRectangle => new Rectangle(1, PrimaryHeight, Math.Max(0, Width - 2), Math.Max(0, Height - PrimaryHeight - SecondaryHeight - 1));
        protected override void OnInvalidated(InvalidateEventArgs e) { base.OnInvalidated(e); if (Panel != null && !collapsed && Panel.Bounds != DisplayRectangle) Panel.Bounds = DisplayRectangle; }
        public override Size GetPreferredSize(Size proposed)
        {
            var inner = Panel.GetPreferredSize(proposed);
            return new Size(Math.Max(inner.Width + 2, 50), (collapsed ? 0 : inner.Height) + PrimaryHeight + SecondaryHeight + 1);
        }
        protected override void OnLayout(LayoutEventArgs e) { base.OnLayout(e); if (Panel != null && !collapsed) Panel.Bounds = DisplayRectangle; }
        Rectangle ArrowRect => new Rectangle(Width - PrimaryHeight + 2, 2, PrimaryHeight - 6, PrimaryHeight - 6);

        protected override void OnPaint(PaintEventArgs e)
        {
            var g = e.Graphics; int ph = PrimaryHeight;
            using (var b = new System.Drawing.Drawing2D.LinearGradientBrush(new Rectangle(0, 0, Math.Max(1, Width), ph), Color.FromArgb(227, 239, 255), Color.FromArgb(175, 210, 255), 90f)) g.FillRectangle(b, 0, 0, Width, ph);
            int x = 4;
            if (ValuesPrimary.Image != null) { g.DrawImage(ValuesPrimary.Image, x, (ph - ValuesPrimary.Image.Height) / 2); x += ValuesPrimary.Image.Width + 4; }
            TextRenderer.DrawText(g, ValuesPrimary.Heading, PrimaryFont, new Point(x, 4), Color.FromArgb(21, 66, 139));
            if (ValuesPrimary.Description != "") TextRenderer.DrawText(g, ValuesPrimary.Description, Font, new Point(x, 4 + PrimaryFont.Height), SystemColors.ControlText);
            foreach (var s in ButtonSpecs)
                if (s.Type == PaletteButtonSpecStyle.ArrowUp)
                {
                    var a = ArrowRect; int mx = a.Left + a.Width / 2, my = a.Top + a.Height / 2;
                    g.FillPolygon(SystemBrushes.ControlText, collapsed ? new[] { new Point(mx - 4, my - 2), new Point(mx + 4, my - 2), new Point(mx, my + 2) } : new[] { new Point(mx - 4, my + 2), new Point(mx + 4, my + 2), new Point(mx, my - 2) });
                }
            if (secondary)
            {
                var r = new Rectangle(0, Height - SecondaryHeight - 1, Width, SecondaryHeight + 1);
                g.FillRectangle(SystemBrushes.ControlLight, r);
                // Only the secondary Heading is drawn; ValuesSecondary's Description and Image are
                // stored but never shown, whereas a Krypton header shows all three.
                TextRenderer.DrawText(g, ValuesSecondary.Heading, Font, new Point(4, r.Top + 3), SystemColors.ControlText);
            }
            ControlPaint.DrawBorder(g, ClientRectangle, Color.FromArgb(101, 147, 207), ButtonBorderStyle.Solid);
        }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            base.OnMouseDown(e);
            if (!ButtonSpecs.Exists(s => s.Type == PaletteButtonSpecStyle.ArrowUp) || !ArrowRect.Contains(e.Location)) return;
            collapsed = !collapsed; Panel.Visible = !collapsed;
            if (collapsed) { expandedHeight = Height; if (Dock != DockStyle.Fill) Height = PrimaryHeight + SecondaryHeight + 1; }
            else if (Dock != DockStyle.Fill && expandedHeight > 0) Height = expandedHeight;
            Invalidate();
        }
    }
}
