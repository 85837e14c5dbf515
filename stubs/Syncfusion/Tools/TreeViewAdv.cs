// Stand-in for Syncfusion TreeViewAdv (Syncfusion.Windows.Forms.Tools): a self-drawn check-box tree whose nodes can host a control.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Syncfusion.Drawing;

namespace Syncfusion.Windows.Forms.Tools
{
    public class TreeNodeAdvStyleInfo
    {
        public CheckState CheckState { get; set; }
        public bool EnsureDefaultOptionedChild { get; set; }
        public bool InteractiveCheckBox { get; set; }
        public bool ShowCheckBox { get; set; }
        public bool ThemesEnabled { get; set; }
    }

    public class StyleNamePair
    {
        public StyleNamePair(string name, TreeNodeAdvStyleInfo style) { Name = name; Style = style; }
        public string Name { get; }
        public TreeNodeAdvStyleInfo Style { get; }
    }

    public class TreeNodeAdvCollection : IEnumerable<TreeNodeAdv>
    {
        readonly List<TreeNodeAdv> list = new List<TreeNodeAdv>();
        readonly TreeNodeAdv ownerNode; readonly TreeViewAdv ownerTree;
        internal TreeNodeAdvCollection(TreeNodeAdv node, TreeViewAdv tree) { ownerNode = node; ownerTree = tree; }
        TreeViewAdv Tree => ownerTree ?? ownerNode?.TreeView;
        public int Count => list.Count;
        public TreeNodeAdv this[int i] => list[i];
        public int Add(TreeNodeAdv node)
        {
            node.Parent?.Nodes.Remove(node);
            node.Parent = ownerNode; node.tree = Tree; list.Add(node); node.Attach(Tree);
            Tree?.Refresh(); return list.Count - 1;
        }
        public void Remove(TreeNodeAdv node)
        {
            if (!list.Remove(node)) return;
            var t = Tree; node.Attach(null); node.Parent = null; node.tree = null; t?.Refresh();
        }
        public void Clear() { foreach (var n in list.ToArray()) Remove(n); }
        public IEnumerator<TreeNodeAdv> GetEnumerator() => list.GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => list.GetEnumerator();
    }

    public class TreeNodeAdv
    {
        internal TreeViewAdv tree; Control custom; CheckState state; bool expanded;
        public TreeNodeAdv() { Nodes = new TreeNodeAdvCollection(this, null); }
        public TreeNodeAdv(string text) : this() { Text = text; }
        public event EventHandler CheckStateChanged;
        public TreeNodeAdvCollection Nodes { get; }
        public TreeNodeAdv Parent { get; internal set; }
        public TreeViewAdv TreeView => tree;
        public object Tag { get; set; }
        public string Text { get; set; } = "";
        public Color TextColor { get; set; } = SystemColors.WindowText;
        public Font Font { get; set; } = Control.DefaultFont;
        public int Height { get; set; }
        public bool Enabled { get; set; } = true;
        public bool EnabledButtons { get; set; } = true;
        /// <summary>An interactive check box passes its state down to the child nodes and lets them set its own state.</summary>
        public bool InteractiveCheckBox { get; set; }
        public bool Expanded { get => expanded; set { expanded = value; tree?.Refresh(); } }
        public void Expand() => Expanded = true;
        public void Remove() => (Parent != null ? Parent.Nodes : tree?.Nodes)?.Remove(this);
        public bool Checked { get => state == CheckState.Checked; set => CheckState = value ? CheckState.Checked : CheckState.Unchecked; }
        public CheckState CheckState
        {
            get => state;
            set
            {
                if (state == value) return;
                state = value; CheckStateChanged?.Invoke(this, EventArgs.Empty); tree?.Invalidate();
            }
        }
        public Control CustomControl
        {
            get => custom;
            set { var t = tree; Attach(null); custom = value; Attach(t); t?.Refresh(); }
        }
        // Puts this node's and its children's controls on the tree (or takes them off).
        internal void Attach(TreeViewAdv t)
        {
            tree = t;
            if (custom != null) { if (t != null) t.Controls.Add(custom); else custom.Parent?.Controls.Remove(custom); }
            foreach (var n in Nodes) n.Attach(t);
        }
        // A click on the box: checked goes to unchecked, anything else to checked.
        internal void UserToggle()
        {
            var v = state == CheckState.Checked ? CheckState.Unchecked : CheckState.Checked;
            CheckState = v;
            if (!InteractiveCheckBox) return;
            foreach (var n in Nodes) if (n.Enabled) n.CheckState = v;
            for (var p = Parent; p != null && p.InteractiveCheckBox; p = p.Parent)
            {
                int on = 0, off = 0; foreach (var n in p.Nodes) { if (n.state == CheckState.Checked) on++; else if (n.state == CheckState.Unchecked) off++; }
                p.CheckState = on == p.Nodes.Count ? CheckState.Checked : off == p.Nodes.Count ? CheckState.Unchecked : CheckState.Indeterminate;
            }
        }
    }

    public class TreeViewAdv : ScrollableControl, ISupportInitialize
    {
        const int Indent = 16, Box = 9, Check = 13;
        readonly List<(TreeNodeAdv node, Rectangle row)> rows = new List<(TreeNodeAdv, Rectangle)>();
        public TreeViewAdv()
        {
            SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.UserPaint | ControlStyles.ResizeRedraw | ControlStyles.Selectable, true);
            Nodes = new TreeNodeAdvCollection(null, this);
            AutoScroll = true; BackColor = SystemColors.Window;
        }
        public TreeNodeAdvCollection Nodes { get; }
        public TreeNodeAdv SelectedNode { get; set; }
        public List<StyleNamePair> BaseStylePairs { get; } = new List<StyleNamePair>();
        public Label HelpTextControl { get; } = new Label { Visible = false };
        public Label ToolTipControl { get; } = new Label { Visible = false };
        public bool AllowMouseBasedSelection { get; set; }
        /// <summary>
        /// Office2007ScrollBars and its color scheme are only stored and the standard scroll bars
        /// stay, whereas Syncfusion's TreeViewAdv draws Office 2007 styled scroll bars when it is
        /// set.
        /// </summary>
        public bool Office2007ScrollBars { get; set; }
        public Office2007ColorScheme Office2007ScrollBarsColorScheme { get; set; }
        /// <summary>
        /// Only the BackColor of this brush fills the selected row, so a gradient style is ignored;
        /// Syncfusion paints the whole BrushInfo, gradient included.
        /// </summary>
        public BrushInfo SelectedNodeBackground { get; set; }
        public Color SelectedNodeForeColor { get; set; } = SystemColors.HighlightText;
        /// <summary>
        /// The mode is only stored: SelectedNode holds one node at most, whereas the multi-select
        /// modes of Syncfusion's TreeViewAdv let several nodes be selected at once.
        /// </summary>
        public TreeSelectionMode SelectionMode { get; set; }
        public bool ShowCheckBoxes { get; set; }
        public bool ThemesEnabled { get; set; }
        public int ItemHeight { get; set; } = 18;
        public void BeginInit() { }
        public void EndInit() { Refresh(); }

        public override void Refresh() { LayoutNodes(); base.Refresh(); }
        protected override void OnResize(EventArgs e) { base.OnResize(e); LayoutNodes(); }

        // Places every shown node on its row and the hosted controls beside the node text.
        void LayoutNodes()
        {
            rows.Clear(); int y = 0, width = ClientSize.Width;
            void Walk(TreeNodeAdvCollection nodes, int level, bool shown)
            {
                foreach (var n in nodes)
                {
                    int h = n.Height > 0 ? n.Height : ItemHeight;
                    if (shown)
                    {
                        var rc = new Rectangle(0, y, width, h); rows.Add((n, rc)); y += h;
                        if (n.CustomControl != null)
                        {
                            int x = TextLeft(n, level) + (string.IsNullOrEmpty(n.Text) ? 0 : TextRenderer.MeasureText(n.Text, n.Font).Width + 4);
                            int w = string.IsNullOrEmpty(n.Text) ? Math.Max(n.CustomControl.MinimumSize.Width, width - x - 2) : n.CustomControl.Width;
                            n.CustomControl.Bounds = new Rectangle(x + AutoScrollPosition.X, rc.Top + AutoScrollPosition.Y, w, h);
                            n.CustomControl.Enabled = n.Enabled; n.CustomControl.Visible = true;
                        }
                    }
                    else if (n.CustomControl != null) n.CustomControl.Visible = false;
                    Walk(n.Nodes, level + 1, shown && n.Expanded);
                }
            }
            Walk(Nodes, 0, true);
            AutoScrollMinSize = new Size(0, y);
            Invalidate();
        }
        static int Level(TreeNodeAdv n) { int l = 0; for (var p = n.Parent; p != null; p = p.Parent) l++; return l; }
        int BoxLeft(int level) => 2 + level * Indent;
        int CheckLeft(int level) => BoxLeft(level) + Box + 4;
        int TextLeft(TreeNodeAdv n, int level) => CheckLeft(level) + (ShowCheckBoxes ? Check + 3 : 0);

        protected override void OnPaint(PaintEventArgs e)
        {
            var g = e.Graphics; g.Clear(BackColor);
            g.TranslateTransform(AutoScrollPosition.X, AutoScrollPosition.Y);
            foreach (var (n, rc) in rows)
            {
                int level = Level(n), mid = rc.Top + rc.Height / 2;
                if (n == SelectedNode)
                    using (var b = new SolidBrush(SelectedNodeBackground?.BackColor ?? SystemColors.Highlight)) g.FillRectangle(b, rc);
                if (n.Nodes.Count > 0)
                {
                    var box = new Rectangle(BoxLeft(level), mid - Box / 2, Box, Box);
                    g.DrawRectangle(n.EnabledButtons ? SystemPens.ControlDark : SystemPens.ControlLight, box);
                    g.DrawLine(SystemPens.ControlText, box.Left + 2, mid, box.Right - 2, mid);
                    if (!n.Expanded) g.DrawLine(SystemPens.ControlText, box.Left + Box / 2, box.Top + 2, box.Left + Box / 2, box.Bottom - 2);
                }
                if (ShowCheckBoxes)
                {
                    var box = new Rectangle(CheckLeft(level), mid - Check / 2, Check, Check);
                    ControlPaint.DrawCheckBox(g, box, (n.CheckState == CheckState.Checked ? ButtonState.Checked : ButtonState.Normal) | ButtonState.Flat | (n.Enabled ? 0 : ButtonState.Inactive));
                    if (n.CheckState == CheckState.Indeterminate) g.FillRectangle(Brushes.Gray, Rectangle.Inflate(box, -3, -3));
                }
                var color = !n.Enabled ? SystemColors.GrayText : n == SelectedNode ? SelectedNodeForeColor : n.TextColor;
                TextRenderer.DrawText(g, n.Text, n.Font, new Point(TextLeft(n, level), mid - n.Font.Height / 2), color);
            }
        }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            Focus();
            var p = new Point(e.X - AutoScrollPosition.X, e.Y - AutoScrollPosition.Y);
            foreach (var (n, rc) in rows)
            {
                if (!rc.Contains(p)) continue;
                int level = Level(n);
                if (n.Nodes.Count > 0 && n.EnabledButtons && p.X >= BoxLeft(level) && p.X < BoxLeft(level) + Box + 2) n.Expanded = !n.Expanded;
                else if (ShowCheckBoxes && n.Enabled && p.X >= CheckLeft(level) && p.X < CheckLeft(level) + Check + 2) n.UserToggle();
                SelectedNode = n;
                Invalidate(); break;
            }
            base.OnMouseDown(e);
        }

        protected override void OnKeyDown(KeyEventArgs e)
        {
            base.OnKeyDown(e);
            if (e.Handled || SelectedNode == null) return;
            int i = rows.FindIndex(r => r.node == SelectedNode);
            if (e.KeyCode == Keys.Space && SelectedNode.Enabled && ShowCheckBoxes) SelectedNode.UserToggle();
            else if (e.KeyCode == Keys.Down && i + 1 < rows.Count) SelectedNode = rows[i + 1].node;
            else if (e.KeyCode == Keys.Up && i > 0) SelectedNode = rows[i - 1].node;
            else if (e.KeyCode == Keys.Right) SelectedNode.Expanded = true;
            else if (e.KeyCode == Keys.Left) SelectedNode.Expanded = false;
            else return;
            Invalidate();
        }
        protected override bool IsInputKey(Keys k) { var b = k & Keys.KeyCode; return b == Keys.Up || b == Keys.Down || b == Keys.Left || b == Keys.Right || base.IsInputKey(k); }
    }
}
