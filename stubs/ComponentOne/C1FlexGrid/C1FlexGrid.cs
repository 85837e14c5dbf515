// Stand-in for ComponentOne C1FlexGrid (C1.Win.C1FlexGrid): a self-drawn grid control with the members this project calls.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using C1.Win.C1FlexGrid.Util.BaseControls;

namespace C1.Win.C1FlexGrid
{
    public class C1FlexGrid : C1FlexGridBase { }

    public class C1FlexGridBase : Control, ISupportInitialize
    {
        readonly VScrollBar vbar = new VScrollBar { Dock = DockStyle.Right, Visible = false };
        readonly HScrollBar hbar = new HScrollBar { Dock = DockStyle.Bottom, Visible = false };
        readonly Dictionary<(Row, Column), CellStyle> cellStyles = new Dictionary<(Row, Column), CellStyle>();
        readonly Dictionary<(Row, Column), Image> images = new Dictionary<(Row, Column), Image>();
        readonly Dictionary<(Row, Column), CheckEnum> checks = new Dictionary<(Row, Column), CheckEnum>();
        int row = -1, col = -1, selRow = -1, selCol = -1, updating, sortCol = -1, resizeCol = -1, anchorRow = -1;
        bool sortDesc, allowAddNew; Row newRow; Control editor; int editRow, editCol; string search = ""; DateTime searchTime;
        GridRenderer renderer; VisualStyle visualStyle = VisualStyle.Custom; BorderStyleEnum borderStyle = BorderStyleEnum.FixedSingle;

        public C1FlexGridBase()
        {
            SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.UserPaint | ControlStyles.ResizeRedraw | ControlStyles.Selectable, true);
            Rows = new RowCollection(this); Cols = new ColumnCollection(this); Styles = new CellStyleCollection(this); Tree = new GridTree(this);
            Rows.Count = 50; Cols.Count = 10;
            Controls.Add(vbar); Controls.Add(hbar);
            vbar.ValueChanged += (s, e) => { EndEdit(true); Invalidate(); };
            hbar.ValueChanged += (s, e) => { EndEdit(true); Invalidate(); };
            BackColor = SystemColors.AppWorkspace;
        }

        public RowCollection Rows { get; }
        public ColumnCollection Cols { get; }
        public CellStyleCollection Styles { get; }
        public GridTree Tree { get; }
        public bool AllowDelete { get; set; }
        /// <summary>
        /// AllowDragging is only stored in this stub, which has no row or column dragging, while
        /// ComponentOne's grid lets the user drag columns to new positions under the default
        /// Columns setting.
        /// </summary>
        public AllowDraggingEnum AllowDragging { get; set; } = AllowDraggingEnum.Columns;
        public bool AllowEditing { get; set; } = true;
        public AllowMergingEnum AllowMerging { get; set; }
        public AllowResizingEnum AllowResizing { get; set; } = AllowResizingEnum.Columns;
        public AllowSortingEnum AllowSorting { get; set; } = AllowSortingEnum.SingleColumn;
        public bool AutoClipboard { get; set; }
        public AutoSearchEnum AutoSearch { get; set; }
        public ClipboardCopyModeEnum ClipboardCopyMode { get; set; } = ClipboardCopyModeEnum.DataOnly;
        public bool ExtendLastCol { get; set; }
        public FocusRectEnum FocusRect { get; set; } = FocusRectEnum.Light;
        public HighLightEnum HighLight { get; set; } = HighLightEnum.Always;
        public KeyActionEnum KeyActionEnter { get; set; } = KeyActionEnum.MoveDown;
        public SelectionModeEnum SelectionMode { get; set; }
        public ShowButtonsEnum ShowButtons { get; set; }
        /// <summary>
        /// ShowCursor is only stored here and no record indicator is ever drawn, while in
        /// ComponentOne's grid it shows one in the first fixed column.
        /// </summary>
        public bool ShowCursor { get; set; }
        public bool ShowErrors { get; set; }
        public ShowThemedHeadersEnum ShowThemedHeaders { get; set; }
        public bool UseCompatibleTextRendering { get; set; }
        public int MouseRow { get; private set; } = -1;
        public int MouseCol { get; private set; } = -1;
        public BorderStyleEnum BorderStyle { get => borderStyle; set { borderStyle = value; Invalidate(); } }
        /// <summary>
        /// StyleInfo has only a setter in this stub, while ComponentOne's can also be read to get
        /// the styles back as text.
        /// </summary>
        public string StyleInfo { set => Styles.Parse(value); }

        public event EventHandler<RowColEventArgs> BeforeEdit, AfterEdit, CellButtonClick;
        public event EventHandler<RangeEventArgs> BeforeSelChange, AfterSelChange;

        public void BeginInit() { }
        public void EndInit() { }
        public void BeginUpdate() => updating++;
        public void EndUpdate() { if (updating > 0) updating--; if (updating == 0) Invalidate(); }

        /// <summary>Colours of the built-in schemes; Custom keeps those of the Renderer.</summary>
        public VisualStyle VisualStyle
        {
            get => visualStyle;
            set
            {
                visualStyle = value;
                Color head = SystemColors.Control, line = Color.FromArgb(208, 215, 229), sel = SystemColors.Highlight;
                switch (value)
                {
                    case VisualStyle.Custom: return;
                    case VisualStyle.Office2007Blue: case VisualStyle.Office2010Blue: head = Color.FromArgb(221, 231, 245); line = Color.FromArgb(158, 182, 206); sel = Color.FromArgb(255, 213, 141); break;
                    case VisualStyle.Office2007Black: case VisualStyle.Office2010Black: head = Color.FromArgb(214, 214, 214); line = Color.FromArgb(145, 145, 145); sel = Color.FromArgb(255, 213, 141); break;
                    case VisualStyle.Office2007Silver: case VisualStyle.Office2010Silver: head = Color.FromArgb(235, 238, 242); line = Color.FromArgb(190, 195, 203); sel = Color.FromArgb(255, 213, 141); break;
                }
                Styles.Fixed.BackColor = head; Styles.Normal.Border.Color = line; Styles.Highlight.BackColor = sel;
                if (value != VisualStyle.System) Styles.Highlight.ForeColor = SystemColors.WindowText;
            }
        }

        public GridRenderer Renderer
        {
            get => renderer;
            set
            {
                renderer = value;
                if (value is GridRendererOffice2007 r)
                {
                    Styles.Fixed.BackColor = r.At(0, Styles.Fixed.BackColor); Styles.Normal.Border.Color = r.At(2, Styles.Normal.Border.Color);
                    Styles.Highlight.BackColor = r.At(11, Styles.Highlight.BackColor);
                }
                Invalidate();
            }
        }

        /// <summary>"count,fixed,,,,width,Columns:index{Key:Value;...}" with one tab-separated entry per column.</summary>
        public string ColumnInfo
        {
            // Set-only in this stub, reading just the column count, fixed count, default width and
            // the keys in the switch below, with other keys skipped; ComponentOne's ColumnInfo can
            // also be read back as text.
            set
            {
                if (string.IsNullOrEmpty(value)) return;
                int ci = value.IndexOf("Columns:", StringComparison.Ordinal);
                var head = (ci < 0 ? value : value.Substring(0, ci)).Split(',');
                if (head.Length > 0 && int.TryParse(head[0], out int n)) Cols.Count = n;
                if (head.Length > 1 && int.TryParse(head[1], out int f)) Cols.Fixed = f;
                if (head.Length > 5 && int.TryParse(head[5], out int w)) Cols.DefaultSize = w;
                if (ci < 0) return;
                foreach (var entry in value.Substring(ci + 8).Split('\t'))
                {
                    int b = entry.IndexOf('{'); if (b < 0 || !int.TryParse(entry.Substring(0, b), out int idx) || idx >= Cols.Count) continue;
                    var c = Cols[idx];
                    foreach (var kv in SplitPairs(entry.Substring(b + 1).TrimEnd('}')))
                    {
                        string v = kv.Value;
                        switch (kv.Key)
                        {
                            case "Name": c.Name = v; break;
                            case "Caption": c.Caption = v; break;
                            case "Width": c.Width = int.Parse(v); break;
                            case "Visible": c.Visible = bool.Parse(v); break;
                            case "AllowEditing": c.AllowEditing = bool.Parse(v); break;
                            case "Format": c.Format = v; break;
                            case "ComboList": c.ComboList = v; break;
                            case "DataType": c.DataType = Type.GetType(v.Contains(".") ? v : "System." + v); break;
                            case "Style":
                                foreach (var s in SplitPairs(v)) if (s.Key == "TextAlign") c.TextAlign = (TextAlignEnum)Enum.Parse(typeof(TextAlignEnum), s.Value);
                                break;
                        }
                    }
                }
            }
        }

        static IEnumerable<KeyValuePair<string, string>> SplitPairs(string text)
        {
            var sb = new StringBuilder(); bool quoted = false; var parts = new List<string>();
            foreach (char ch in text)
            {
                if (ch == '"') { quoted = !quoted; continue; }
                if (ch == ';' && !quoted) { parts.Add(sb.ToString()); sb.Clear(); } else sb.Append(ch);
            }
            parts.Add(sb.ToString());
            foreach (var p in parts) { int i = p.IndexOf(':'); if (i > 0) yield return new KeyValuePair<string, string>(p.Substring(0, i).Trim(), p.Substring(i + 1)); }
        }

        // ---------------- data ----------------
        Row R(int r) => Rows.list[r];
        Column C(int c) => Cols.list[c];
        public object this[int r, int c] { get => GetData(r, c); set => SetData(r, c, value); }
        public object this[int r, string c] { get => GetData(r, c); set => SetData(r, c, value); }
        public object GetData(int r, int c) => R(r).data.TryGetValue(C(c), out var v) ? v : null;
        public object GetData(int r, string c) => GetData(r, Cols.IndexOf(c));
        public bool SetData(int r, string c, object value) => SetData(r, Cols.IndexOf(c), value);
        /// <summary>Stores the value, converted to the column's DataType where it converts.</summary>
        public bool SetData(int r, int c, object value)
        {
            var t = C(c).DataType;
            if (t != null && value != null && !(value is DBNull) && !t.IsInstanceOfType(value) && r >= Rows.Fixed)
            {
                try { value = Convert.ChangeType(value, Nullable.GetUnderlyingType(t) ?? t, CultureInfo.CurrentCulture); }
                catch (Exception) { }
            }
            // Returns true even when the conversion above threw and the raw value was stored as it
            // came, while ComponentOne's SetData returns false when the value cannot be assigned.
            R(r).data[C(c)] = value; Invalidate(); return true;
        }
        public string GetDataDisplay(int r, int c)
        {
            var v = GetData(r, c);
            if (v == null || v is DBNull) return "";
            var fmt = r >= Rows.Fixed ? C(c).Format : "";
            if (!string.IsNullOrEmpty(fmt) && v is IFormattable f) return f.ToString(fmt, CultureInfo.CurrentCulture);
            return Convert.ToString(v, CultureInfo.CurrentCulture);
        }
        public void SetCellImage(int r, int c, Image img) { images[(R(r), C(c))] = img; Invalidate(); }
        public Image GetCellImage(int r, int c) => images.TryGetValue((R(r), C(c)), out var i) ? i : null;
        public CheckEnum GetCellCheck(int r, int c) => checks.TryGetValue((R(r), C(c)), out var k) ? k : CheckEnum.None;
        public void SetCellCheck(int r, int c, CheckEnum value) { checks[(R(r), C(c))] = value; Invalidate(); }

        // ---------------- styles ----------------
        public CellStyle GetCellStyle(int r, int c) => cellStyles.TryGetValue((R(r), C(c)), out var s) ? s : null;
        public void SetCellStyle(int r, int c, CellStyle s) { cellStyles[(R(r), C(c))] = s; Invalidate(); }
        public void SetCellStyle(int r, int c, string name) => SetCellStyle(r, c, Styles[name]);
        internal CellStyle CellStyleNew(int r, int c) { var s = GetCellStyle(r, c); if (s == null) SetCellStyle(r, c, s = new CellStyle { owner = this }); return s; }
        public CellStyle GetCellStyleDisplay(int r, int c)
        {
            bool fixedCell = r < Rows.Fixed || c < Cols.Fixed;
            var area = fixedCell ? Styles.Fixed : (c < Cols.Fixed + Cols.Frozen || r < Rows.Fixed + Rows.Frozen ? Styles.Frozen : null);
            var m = CellStyle.Merge(IsHighlighted(r, c) ? Styles.Highlight : null, GetCellStyle(r, c), R(r).style, C(c).style, area, Styles.Normal);
            m.font = m.font ?? Font; return m;
        }
        public CellRange GetCellRange(int r, int c) => GetCellRange(r, c, r, c);
        public CellRange GetCellRange(int r1, int c1, int r2, int c2) => new CellRange { grid = this, r1 = r1, c1 = c1, r2 = r2, c2 = c2 };

        /// <summary>With AllowMerging Nodes, a filled cell of a node row spans the empty cells to its right.</summary>
        public CellRange GetMergedRange(int r, int c)
        {
            var rg = GetCellRange(r, c);
            // Only the Nodes mode merges in this stub, while ComponentOne's grid also merges
            // adjacent cells with equal content under modes such as Free, RestrictRows and
            // RestrictCols, which give no merging here.
            if (AllowMerging != AllowMergingEnum.Nodes || !R(r).IsNode) return rg;
            int start = c;
            while (start > 0 && GetDataDisplay(r, start) == "" && GetCellImage(r, start) == null) start--;
            if (GetDataDisplay(r, start) == "") return rg;
            int end = start;
            while (end + 1 < Cols.Count && GetDataDisplay(r, end + 1) == "" && GetCellImage(r, end + 1) == null && GetCellCheck(r, end + 1) == CheckEnum.None) end++;
            return end > start && c >= start && c <= end ? GetCellRange(r, start, r, end) : rg;
        }

        // ---------------- selection ----------------
        public int Row { get => row; set => Select(value, col < 0 ? Cols.Fixed : col); }
        public int Col { get => col; set => Select(row, value); }
        public CellRange Selection => GetCellRange(row, col, selRow, selCol);
        bool RowMode => SelectionMode == SelectionModeEnum.Row || SelectionMode == SelectionModeEnum.RowRange || SelectionMode == SelectionModeEnum.ListBox;
        public void Select(int r, int c) => Select(r, c, r, c);
        public void Select(int r1, int c1, int r2, int c2) => ChangeSelection(r1, c1, r2, c2, SelectionMode == SelectionModeEnum.ListBox ? 0 : -1);
        // listBox: -1 not list mode, 0 replace the ticked rows, 1 toggle the row, 2 add the range
        void ChangeSelection(int r1, int c1, int r2, int c2, int listBox)
        {
            var e = new RangeEventArgs(Selection, GetCellRange(r1, c1, r2, c2));
            BeforeSelChange?.Invoke(this, e);
            if (e.Cancel) return;
            EndEdit(true);
            row = r1; col = c1; selRow = r2; selCol = c2;
            if (listBox >= 0 && r1 >= 0)
            {
                if (listBox == 0) foreach (var x in Rows.list) x.selected = false;
                if (listBox == 1) R(r1).selected = !R(r1).selected;
                else for (int i = Math.Min(r1, r2); i <= Math.Max(r1, r2) && i < Rows.Count; i++) if (i >= Rows.Fixed) R(i).selected = true;
            }
            ScrollIntoView(r1);
            Invalidate();
            AfterSelChange?.Invoke(this, e);
        }
        internal List<Row> SelectedRows()
        {
            if (SelectionMode == SelectionModeEnum.ListBox) return Rows.list.Where((x, i) => x.selected && i >= Rows.Fixed).ToList();
            var res = new List<Row>();
            if (row >= Rows.Fixed) for (int i = Math.Min(row, selRow); i <= Math.Max(row, selRow) && i < Rows.Count; i++) res.Add(R(i));
            return res;
        }
        bool IsHighlighted(int r, int c)
        {
            if (HighLight == HighLightEnum.Never || (HighLight == HighLightEnum.WithFocus && !ContainsFocus) || r < Rows.Fixed || c < Cols.Fixed) return false;
            if (SelectionMode == SelectionModeEnum.ListBox) return R(r).selected;
            var s = Selection; if (row < 0) return false;
            bool inRows = r >= s.TopRow && r <= s.BottomRow;
            if (RowMode) return inRows;
            return !s.IsSingleCell && inRows && c >= s.LeftCol && c <= s.RightCol;
        }
        internal void RowsChanged()
        {
            if (row >= Rows.Count) { row = selRow = Rows.Count - 1; }
            foreach (var k in cellStyles.Keys.Where(k => k.Item1.Index < 0).ToList()) cellStyles.Remove(k);
            Invalidate();
        }

        // ---------------- layout ----------------
        const int Hidden = int.MinValue;
        bool vOn, hOn; // scroll bars needed (Visible reads false while the grid is not shown)
        void SetV(int v) => vbar.Value = Math.Max(0, Math.Min(Math.Max(0, vbar.Maximum - vbar.LargeChange + 1), v));
        int RH(Row r) => r.height < 0 ? Rows.DefaultSize : r.height;
        int CW(Column c) => c.width < 0 ? Cols.DefaultSize : c.width;
        Rectangle Area => new Rectangle(0, 0, ClientSize.Width - (vOn ? vbar.Width : 0), ClientSize.Height - (hOn ? hbar.Height : 0));

        /// <summary>Top of every displayed row (fixed rows pinned, the rest scrolled); Hidden when hidden or collapsed.</summary>
        int[] RowTops()
        {
            var tops = new int[Rows.Count]; int y = 0, collapseLevel = -1, scrollStart = Rows.Fixed + Rows.Frozen;
            for (int i = 0; i < Rows.Count; i++)
            {
                var r = R(i);
                if (collapseLevel >= 0) { if (r.level >= 0 && r.level <= collapseLevel) collapseLevel = -1; else { tops[i] = Hidden; continue; } }
                if (r.IsNode && r.collapsed) collapseLevel = r.level;
                if (!r.visible) { tops[i] = Hidden; continue; }
                tops[i] = i >= scrollStart ? y - vbar.Value : y; y += RH(r);
            }
            return tops;
        }
        int[] ColLefts(out int[] widths)
        {
            var lefts = new int[Cols.Count]; widths = new int[Cols.Count]; int x = 0, last = -1, scrollStart = Cols.Fixed + Cols.Frozen;
            for (int i = 0; i < Cols.Count; i++)
            {
                if (!C(i).visible) { lefts[i] = Hidden; continue; }
                widths[i] = CW(C(i)); lefts[i] = i >= scrollStart ? x - hbar.Value : x; x += widths[i]; last = i;
            }
            if (ExtendLastCol && last >= 0 && lefts[last] + widths[last] < Area.Width) widths[last] = Area.Width - lefts[last];
            return lefts;
        }
        public Rectangle GetCellRect(int r, int c)
        {
            var tops = RowTops(); var lefts = ColLefts(out var w);
            if (r < 0 || c < 0 || r >= Rows.Count || c >= Cols.Count || tops[r] == Hidden || lefts[c] == Hidden) return Rectangle.Empty;
            return new Rectangle(lefts[c], tops[r], w[c], RH(R(r)));
        }
        internal int RowBottom(Row r) { int i = r.Index; var tops = RowTops(); return tops[i] + RH(r); }
        void HitTest(Point p, out int r, out int c)
        {
            r = c = -1; var tops = RowTops(); var lefts = ColLefts(out var w);
            if (!Area.Contains(p)) return;
            for (int i = 0; i < Rows.Count; i++) if (tops[i] != Hidden && p.Y >= tops[i] && p.Y < tops[i] + RH(R(i)) && (i < Rows.Fixed || p.Y >= FixedHeight(tops))) { r = i; break; }
            for (int i = 0; i < Cols.Count; i++) if (C(i).visible && p.X >= lefts[i] && p.X < lefts[i] + w[i]) { c = i; break; }
        }
        int FixedHeight(int[] tops) { int h = 0; for (int i = 0; i < Rows.Fixed + Rows.Frozen && i < Rows.Count; i++) if (tops[i] != Hidden) h += RH(R(i)); return h; }
        void UpdateScrollBars()
        {
            int h = 0, w = 0, fh = 0, fw = 0;
            var tops = RowTops();
            for (int i = 0; i < Rows.Count; i++) if (tops[i] != Hidden) { h += RH(R(i)); if (i < Rows.Fixed + Rows.Frozen) fh += RH(R(i)); }
            for (int i = 0; i < Cols.Count; i++) if (C(i).visible) { w += CW(C(i)); if (i < Cols.Fixed + Cols.Frozen) fw += CW(C(i)); }
            vOn = h > ClientSize.Height; hOn = w > ClientSize.Width - (vOn ? vbar.Width : 0); vbar.Visible = vOn; hbar.Visible = hOn;
            vbar.Maximum = Math.Max(0, h - fh); vbar.LargeChange = Math.Max(1, Area.Height - fh); vbar.SmallChange = Rows.DefaultSize;
            hbar.Maximum = Math.Max(0, w - fw); hbar.LargeChange = Math.Max(1, Area.Width - fw); hbar.SmallChange = 20;
            if (!vOn && vbar.Value != 0) vbar.Value = 0;
            if (!hOn && hbar.Value != 0) hbar.Value = 0;
        }
        void ScrollIntoView(int r)
        {
            UpdateScrollBars(); if (r < Rows.Fixed || r >= Rows.Count || !vOn) return;
            var tops = RowTops(); if (tops[r] == Hidden) return;
            int fh = FixedHeight(tops);
            if (tops[r] < fh) SetV(vbar.Value - (fh - tops[r]));
            else if (tops[r] + RH(R(r)) > Area.Height) SetV(vbar.Value + tops[r] + RH(R(r)) - Area.Height);
        }

        // ---------------- painting ----------------
        protected override void OnPaint(PaintEventArgs pe)
        {
            if (updating > 0) return;
            UpdateScrollBars();
            var g = pe.Graphics; var tops = RowTops(); var lefts = ColLefts(out var w);
            g.Clear(BackColor);
            int fh = FixedHeight(tops), fw = 0;
            for (int i = 0; i < Cols.Fixed + Cols.Frozen && i < Cols.Count; i++) if (lefts[i] != Hidden) fw += w[i];
            // scrolled cells first, then the pinned ones over them
            for (int pass = 0; pass < 2; pass++)
                for (int r = 0; r < Rows.Count; r++)
                {
                    if (tops[r] == Hidden) continue;
                    bool pinRow = r < Rows.Fixed + Rows.Frozen;
                    if (!pinRow && (tops[r] + RH(R(r)) <= fh || tops[r] > Area.Height)) continue;
                    for (int c = 0; c < Cols.Count; c++)
                    {
                        if (!C(c).visible) continue;
                        bool pinCol = c < Cols.Fixed + Cols.Frozen, pinned = pinRow || pinCol;
                        if ((pass == 1) != pinned || (!pinCol && lefts[c] + w[c] <= fw) || lefts[c] > Area.Width) continue;
                        var m = GetMergedRange(r, c);
                        if (m.LeftCol < c) continue;
                        int width = 0; for (int k = m.LeftCol; k <= m.RightCol; k++) if (C(k).visible) width += w[k];
                        DrawCell(g, r, c, new Rectangle(lefts[c], tops[r], width, RH(R(r))));
                    }
                }
            if (borderStyle != BorderStyleEnum.None) ControlPaint.DrawBorder(g, ClientRectangle, SystemColors.ControlDark, borderStyle == BorderStyleEnum.Fixed3D ? ButtonBorderStyle.Inset : ButtonBorderStyle.Solid);
        }

        void DrawCell(Graphics g, int r, int c, Rectangle rc)
        {
            var st = GetCellStyleDisplay(r, c);
            using (var b = new SolidBrush(st.BackColor)) g.FillRectangle(b, rc);
            using (var p = new Pen(st.Border.Color.IsEmpty ? SystemColors.ControlDark : st.Border.Color)) { g.DrawLine(p, rc.Left, rc.Bottom - 1, rc.Right - 1, rc.Bottom - 1); g.DrawLine(p, rc.Right - 1, rc.Top, rc.Right - 1, rc.Bottom - 1); }
            var inner = Rectangle.Inflate(rc, -2, 0);
            var rw = R(r);
            if (c == Tree.Column && rw.IsNode)
            {
                int x = inner.Left + Math.Max(0, rw.level) * Tree.Indent;
                // Only the expand box is drawn here, while ComponentOne's default tree style also
                // draws the lines that join child nodes to their parents.
                if (HasChildRows(r))
                {
                    var box = new Rectangle(x, rc.Top + (rc.Height - 9) / 2, 9, 9);
                    g.DrawRectangle(SystemPens.ControlDark, box);
                    g.DrawLine(SystemPens.ControlText, box.Left + 2, box.Top + 4, box.Right - 2, box.Top + 4);
                    if (rw.collapsed) g.DrawLine(SystemPens.ControlText, box.Left + 4, box.Top + 2, box.Left + 4, box.Bottom - 2);
                }
                inner = Rectangle.FromLTRB(x + 12, inner.Top, inner.Right, inner.Bottom);
            }
            // A check box appears only where SetCellCheck put one, while ComponentOne's grid also
            // draws check boxes for a column whose DataType is bool, which this stub shows as True
            // or False text.
            var chk = GetCellCheck(r, c);
            if (chk != CheckEnum.None)
            {
                var box = new Rectangle(inner.Left, rc.Top + (rc.Height - 13) / 2, 13, 13);
                ControlPaint.DrawCheckBox(g, box, (chk == CheckEnum.Checked || chk == CheckEnum.TSChecked ? ButtonState.Checked : ButtonState.Normal) | ButtonState.Flat);
                if (chk == CheckEnum.Grayed || chk == CheckEnum.TSGrayed) g.FillRectangle(Brushes.Gray, Rectangle.Inflate(box, -3, -3));
                inner = Rectangle.FromLTRB(inner.Left + 16, inner.Top, inner.Right, inner.Bottom);
            }
            var img = GetCellImage(r, c);
            if (img != null)
            {
                int iw = Math.Min(img.Width, inner.Width), ih = Math.Min(img.Height, rc.Height);
                int ix = st.ImageAlign == ImageAlignEnum.RightCenter ? inner.Right - iw : st.ImageAlign == ImageAlignEnum.CenterCenter ? inner.Left + (inner.Width - iw) / 2 : inner.Left;
                g.DrawImage(img, new Rectangle(ix, rc.Top + (rc.Height - ih) / 2, iw, ih), new Rectangle(0, 0, iw, ih), GraphicsUnit.Pixel);
                if (st.Display == DisplayEnum.ImageOnly) return;
                if (st.ImageAlign == ImageAlignEnum.LeftCenter) inner = Rectangle.FromLTRB(inner.Left + iw + 2, inner.Top, inner.Right, inner.Bottom);
            }
            if (HasButton(r, c))
            {
                var btn = ButtonRect(rc);
                ControlPaint.DrawButton(g, btn, ButtonState.Normal);
                TextRenderer.DrawText(g, "...", Font, btn, SystemColors.ControlText, TextFormatFlags.HorizontalCenter | TextFormatFlags.VerticalCenter);
                inner.Width -= btn.Width;
            }
            var align = r < Rows.Fixed ? TextAlignEnum.CenterCenter : (st.align ?? C(c).TextAlign);
            using (var sf = new StringFormat { Trimming = StringTrimming.EllipsisCharacter })
            using (var fb = new SolidBrush(st.ForeColor))
            {
                int a = (int)align;
                sf.Alignment = a / 3 == 0 ? StringAlignment.Near : a / 3 == 1 ? StringAlignment.Center : StringAlignment.Far;
                sf.LineAlignment = a % 3 == 0 ? StringAlignment.Near : a % 3 == 1 ? StringAlignment.Center : StringAlignment.Far;
                if (!st.WordWrap) sf.FormatFlags |= StringFormatFlags.NoWrap;
                g.DrawString(GetDataDisplay(r, c), st.Font ?? Font, fb, inner, sf);
            }
            if (r == row && c == col && FocusRect != FocusRectEnum.None && ContainsFocus && !RowMode)
                ControlPaint.DrawFocusRectangle(g, Rectangle.Inflate(rc, -1, -1));
        }
        bool HasChildRows(int r) => r + 1 < Rows.Count && !(R(r + 1).IsNode && R(r + 1).level <= R(r).level);
        /// <summary>
        /// Only the ComboList value "..." gets special handling here, a button; ComponentOne's grid
        /// turns a list such as "a|b|c" into a drop-down editor, which this stub edits with a plain
        /// text box.
        /// </summary>
        bool HasButton(int r, int c) => r >= Rows.Fixed && C(c).ComboList == "..." && (ShowButtons == ShowButtonsEnum.Always || r == row && c == col);
        static Rectangle ButtonRect(Rectangle rc) => new Rectangle(rc.Right - 19, rc.Top + 1, 18, rc.Height - 3);

        // ---------------- mouse & keys ----------------
        protected override void OnMouseMove(MouseEventArgs e)
        {
            HitTest(e.Location, out int r, out int c); MouseRow = r; MouseCol = c;
            if (resizeCol >= 0 && e.Button == MouseButtons.Left) { var rc = GetCellRect(0, resizeCol); if (e.X - rc.Left > 4) C(resizeCol).Width = e.X - rc.Left; }
            else Cursor = OnColumnEdge(e.Location) >= 0 ? Cursors.VSplit : Cursors.Default;
            base.OnMouseMove(e);
        }
        int OnColumnEdge(Point p)
        {
            // Only column widths can be dragged here, and the Rows setting turns resizing off,
            // while ComponentOne's grid also lets the user drag row heights under Rows or Both.
            if (AllowResizing == AllowResizingEnum.None || AllowResizing == AllowResizingEnum.Rows || Rows.Fixed == 0) return -1;
            HitTest(p, out int r, out int c); if (r < 0 || r >= Rows.Fixed || c < 0) return -1;
            var rc = GetCellRect(r, c); return rc.Right - p.X <= 4 ? c : -1;
        }
        protected override void OnMouseUp(MouseEventArgs e) { resizeCol = -1; base.OnMouseUp(e); }
        protected override void OnMouseWheel(MouseEventArgs e)
        {
            if (vOn) SetV(vbar.Value - Math.Sign(e.Delta) * 3 * Rows.DefaultSize);
            base.OnMouseWheel(e);
        }
        protected override void OnGotFocus(EventArgs e) { EndEdit(true); base.OnGotFocus(e); }
        protected override void OnMouseDown(MouseEventArgs e)
        {
            EndEdit(true); Focus();
            HitTest(e.Location, out int r, out int c); MouseRow = r; MouseCol = c;
            if (e.Button == MouseButtons.Left && r >= 0 && c >= 0)
            {
                if ((resizeCol = OnColumnEdge(e.Location)) >= 0) { base.OnMouseDown(e); return; }
                if (r < Rows.Fixed) { if (c >= Cols.Fixed && AllowSorting != AllowSortingEnum.None) Sort(c); base.OnMouseDown(e); return; }
                var rc = GetCellRect(r, c); int x = rc.Left + 2;
                if (c == Tree.Column && R(r).IsNode)
                {
                    x += R(r).level * Tree.Indent;
                    if (e.X >= x && e.X < x + 11 && HasChildRows(r)) { R(r).collapsed = !R(r).collapsed; Invalidate(); base.OnMouseDown(e); return; }
                    x += 12;
                }
                if (GetCellCheck(r, c) != CheckEnum.None && e.X >= x && e.X < x + 14) ToggleCheck(r, c);
                else if (HasButton(r, c) && ButtonRect(rc).Contains(e.Location)) { Select(r, c); CellButtonClick?.Invoke(this, new RowColEventArgs(r, c)); base.OnMouseDown(e); return; }
                bool ctrl = (ModifierKeys & Keys.Control) != 0, shift = (ModifierKeys & Keys.Shift) != 0;
                if (SelectionMode == SelectionModeEnum.ListBox) { if (shift && anchorRow >= 0) ChangeSelection(r, c, anchorRow, c, ctrl ? 2 : 0); else { ChangeSelection(r, c, r, c, ctrl ? 1 : 0); anchorRow = r; } }
                else if (shift && SelectionMode != SelectionModeEnum.Cell && SelectionMode != SelectionModeEnum.Row) ChangeSelection(row, col, r, c, -1);
                else Select(r, c);
            }
            base.OnMouseDown(e);
        }
        void ToggleCheck(int r, int c)
        {
            var e = new RowColEventArgs(r, c); BeforeEdit?.Invoke(this, e); if (e.Cancel) return;
            var k = GetCellCheck(r, c); bool ts = k >= CheckEnum.TSChecked;
            bool on = k == CheckEnum.Checked || k == CheckEnum.TSChecked;
            SetCellCheck(r, c, (on ? CheckEnum.Unchecked : CheckEnum.Checked) + (ts ? 3 : 0));
            AfterEdit?.Invoke(this, e);
        }
        protected override void OnDoubleClick(EventArgs e) { base.OnDoubleClick(e); if (row >= Rows.Fixed && MouseRow == row) StartEditing(row, col); }
        protected override bool IsInputKey(Keys k) { var b = k & Keys.KeyCode; return b == Keys.Up || b == Keys.Down || b == Keys.Left || b == Keys.Right || b == Keys.Enter || b == Keys.Home || b == Keys.End || base.IsInputKey(k); }
        protected override void OnKeyDown(KeyEventArgs e)
        {
            base.OnKeyDown(e);
            if (e.Handled || e.SuppressKeyPress) return;
            int r = row, c = col, page = Math.Max(1, Area.Height / Math.Max(1, Rows.DefaultSize) - 1);
            switch (e.KeyCode)
            {
                case Keys.Up: r = NextRow(row, -1); break;
                case Keys.Down: r = NextRow(row, 1); break;
                case Keys.PageUp: for (int i = 0; i < page; i++) r = NextRow(r, -1); break;
                case Keys.PageDown: for (int i = 0; i < page; i++) r = NextRow(r, 1); break;
                case Keys.Home: r = NextRow(Rows.Fixed - 1, 1); break;
                case Keys.End: r = NextRow(Rows.Count, -1); break;
                case Keys.Left: c = Math.Max(Cols.Fixed, col - 1); break;
                case Keys.Right: c = Math.Min(Cols.Count - 1, col + 1); break;
                case Keys.Enter: if (KeyActionEnter == KeyActionEnum.MoveDown) r = NextRow(row, 1); else if (KeyActionEnter == KeyActionEnum.MoveAcross) c = Math.Min(Cols.Count - 1, col + 1); break;
                case Keys.F2: StartEditing(row, col); return;
                case Keys.Delete:
                    if (AllowDelete) { foreach (var x in SelectedRows().Where(x => x != newRow)) Rows.list.Remove(x); RowsChanged(); e.Handled = true; }
                    return;
                // Only Ctrl+C is handled for AutoClipboard in this stub, while ComponentOne's
                // AutoClipboard also handles cut, paste, Ctrl+Insert and Shift+Insert.
                case Keys.C: if (e.Control && AutoClipboard) CopyToClipboard(); return;
                default: return;
            }
            e.Handled = true;
            if (r >= 0 && (r != row || c != col)) Select(r, c);
        }
        int NextRow(int from, int step)
        {
            var tops = RowTops();
            for (int i = from + step; i >= Rows.Fixed && i < Rows.Count; i += step) if (tops[i] != Hidden) return i;
            return from >= Rows.Fixed && from < Rows.Count ? from : -1;
        }
        protected override void OnKeyPress(KeyPressEventArgs e)
        {
            base.OnKeyPress(e);
            if (e.Handled || char.IsControl(e.KeyChar)) return;
            if (AutoSearch != AutoSearchEnum.None && col >= 0)
            {
                if ((DateTime.Now - searchTime).TotalSeconds > 1) search = ""; search += e.KeyChar; searchTime = DateTime.Now;
                int start = AutoSearch == AutoSearchEnum.FromCursor && row >= Rows.Fixed ? row : Rows.Fixed;
                for (int n = 0; n < Rows.Count - Rows.Fixed; n++)
                {
                    int i = Rows.Fixed + (start - Rows.Fixed + n) % (Rows.Count - Rows.Fixed);
                    if (R(i).visible && GetDataDisplay(i, col).StartsWith(search, StringComparison.CurrentCultureIgnoreCase)) { Select(i, col); break; }
                }
                e.Handled = true;
            }
            else if (StartEditing(row, col) && editor is TextBox t) { t.Text = e.KeyChar.ToString(); t.SelectionStart = 1; e.Handled = true; }
        }
        void CopyToClipboard()
        {
            IEnumerable<int> rows = ClipboardCopyMode == ClipboardCopyModeEnum.AllCellsNoHeaders ? Enumerable.Range(Rows.Fixed, Rows.Count - Rows.Fixed) : SelectedRows().Select(x => x.Index);
            int c1 = RowMode || ClipboardCopyMode == ClipboardCopyModeEnum.AllCellsNoHeaders ? Cols.Fixed : Selection.LeftCol, c2 = RowMode || ClipboardCopyMode == ClipboardCopyModeEnum.AllCellsNoHeaders ? Cols.Count - 1 : Selection.RightCol;
            var text = string.Join("\r\n", rows.Select(r => string.Join("\t", Enumerable.Range(c1, Math.Max(0, c2 - c1 + 1)).Select(c => GetDataDisplay(r, c)))));
            try { Clipboard.SetText(text); } catch (Exception) { }
        }

        void Sort(int c) => Sort(sortCol == c && !sortDesc ? SortFlags.Descending : SortFlags.Ascending, c);

        /// <summary>Sorts the data rows on column c, equal rows keeping their order; a grid with node rows is left as it is.</summary>
        public void Sort(SortFlags order, int c)
        {
            if (Rows.list.Any(x => x.IsNode)) return;
            sortDesc = order == SortFlags.Descending; sortCol = c;
            var body = Rows.list.Skip(Rows.Fixed).Where(x => x != newRow).ToList();
            var key = C(c);
            Comparison<Row> cmp = (a, b) =>
            {
                a.data.TryGetValue(key, out var x); b.data.TryGetValue(key, out var y);
                if (x == null || x is DBNull) return y == null || y is DBNull ? 0 : -1;
                if (y == null || y is DBNull) return 1;
                return x.GetType() == y.GetType() && x is IComparable cx ? cx.CompareTo(y) : string.Compare(x.ToString(), y.ToString(), StringComparison.CurrentCultureIgnoreCase);
            };
            var sorted = body.Select((x, i) => (x, i)).OrderBy(t => t.x, Comparer<Row>.Create(cmp)).ThenBy(t => t.i).Select(t => t.x).ToList();
            if (sortDesc) sorted.Reverse();
            Rows.list.RemoveRange(Rows.Fixed, body.Count); Rows.list.InsertRange(Rows.Fixed, sorted);
            Invalidate();
        }

        // ---------------- editing ----------------
        /// <summary>A new row is kept at the bottom for the user to fill while AllowAddNew is set.</summary>
        public bool AllowAddNew
        {
            get => allowAddNew;
            set
            {
                allowAddNew = value;
                if (value && (newRow == null || newRow.Index < 0)) newRow = Rows.Add();
                else if (!value && newRow != null) { if (newRow.Index >= 0) Rows.list.Remove(newRow); newRow = null; RowsChanged(); }
            }
        }

        /// <summary>Shows the editor of the cell (its style's, its row's or its column's), or a text box; node rows have no text box.</summary>
        public bool StartEditing(int r, int c)
        {
            if (r < Rows.Fixed || c < Cols.Fixed || r >= Rows.Count || c >= Cols.Count) return false;
            var custom = GetCellStyle(r, c)?.Editor ?? R(r).Editor ?? C(c).Editor;
            if (custom == null && (!AllowEditing || !R(r).AllowEditing || !C(c).AllowEditing || R(r).IsNode)) return false;
            var e = new RowColEventArgs(r, c); BeforeEdit?.Invoke(this, e); if (e.Cancel) return false;
            EndEdit(true);
            if (row != r || col != c) Select(r, c);
            ScrollIntoView(r);
            var rc = GetCellRect(r, c); if (rc.IsEmpty) return false;
            editRow = r; editCol = c;
            editor = custom ?? new TextBox { BorderStyle = System.Windows.Forms.BorderStyle.None, Text = GetDataDisplay(r, c), Font = GetCellStyleDisplay(r, c).Font };
            editor.Bounds = new Rectangle(rc.Left, rc.Top, rc.Width, Math.Max(rc.Height, custom != null ? editor.Height : rc.Height));
            if (!Controls.Contains(editor)) Controls.Add(editor);
            editor.BringToFront(); editor.Visible = true; editor.Focus();
            editor.Leave += Editor_Leave;
            if (editor is TextBox t) { t.KeyDown += TextEditor_KeyDown; t.SelectAll(); }
            return true;
        }
        void Editor_Leave(object s, EventArgs e) { if (!((Control)s).ContainsFocus) EndEdit(true); }
        void TextEditor_KeyDown(object s, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Enter || e.KeyCode == Keys.Escape) { e.Handled = e.SuppressKeyPress = true; EndEdit(e.KeyCode == Keys.Enter); Focus(); }
        }
        void EndEdit(bool commit)
        {
            var ed = editor; if (ed == null) return;
            editor = null;
            ed.Leave -= Editor_Leave;
            if (ed is TextBox t && t.Tag == null) { t.KeyDown -= TextEditor_KeyDown; if (commit) SetData(editRow, editCol, t.Text); }
            ed.Visible = false; Controls.Remove(ed);
            if (editRow < Rows.Count && R(editRow) == newRow && R(editRow).data.Values.Any(v => v != null && v.ToString() != "")) newRow = Rows.Add();
            AfterEdit?.Invoke(this, new RowColEventArgs(editRow, editCol));
            Invalidate();
        }

        // ---------------- sizing ----------------
        int TextWidth(int r, int c) { using (var g = CreateGraphics()) return (int)Math.Ceiling(g.MeasureString(GetDataDisplay(r, c), GetCellStyleDisplay(r, c).Font ?? Font).Width) + 8 + (c == Tree.Column && R(r).IsNode ? R(r).level * Tree.Indent + 12 : 0) + (GetCellCheck(r, c) != CheckEnum.None ? 16 : 0); }
        public void AutoSizeCol(int c) { int w = 20; for (int r = 0; r < Rows.Count; r++) if (R(r).visible) w = Math.Max(w, TextWidth(r, c)); C(c).Width = w; }
        public void AutoSizeCols() { for (int c = 0; c < Cols.Count; c++) if (C(c).visible) AutoSizeCol(c); }
        public void AutoSizeRows()
        {
            using (var g = CreateGraphics())
                for (int r = 0; r < Rows.Count; r++)
                {
                    float h = 0;
                    for (int c = 0; c < Cols.Count; c++)
                    {
                        var st = GetCellStyleDisplay(r, c);
                        h = Math.Max(h, st.WordWrap ? g.MeasureString(GetDataDisplay(r, c), st.Font ?? Font, Math.Max(1, CW(C(c)) - 4)).Height : g.MeasureString("Ag", st.Font ?? Font).Height);
                    }
                    int height = (int)Math.Ceiling(h) + 4;
                    R(r).height = Rows.MaxSize > 0 ? Math.Min(height, Rows.MaxSize) : height;
                }
            Invalidate();
        }

        // ---------------- outline ----------------
        public void Subtotal(AggregateEnum agg, int level, string groupOn, string totalOn) => Subtotal(agg, level, Cols.IndexOf(groupOn), Cols.IndexOf(totalOn));
        /// <summary>Clear removes every subtotal row. Otherwise a node row heads each run of equal values in groupOn, holding the aggregate of totalOn over the run.</summary>
        public void Subtotal(AggregateEnum agg, int level, int groupOn, int totalOn)
        {
            if (agg == AggregateEnum.Clear) { Rows.list.RemoveAll(x => x.subtotal); RowsChanged(); return; }
            var groups = new List<(Row head, string key, List<Row> rows)>(); Row pending = null; List<Row> cur = null; string key = null;
            for (int i = Rows.Fixed; i < Rows.Count; i++)
            {
                var r = R(i);
                if (r == newRow) continue;
                if (r.subtotal) { if (r.level <= level) { cur = null; pending = r.level == level ? r : null; } continue; }
                string k = GetDataDisplay(i, groupOn);
                if (cur == null || k != key)
                {
                    cur = new List<Row>(); key = k;
                    groups.Add((pending != null && GetDataDisplay(pending.Index, groupOn) == k ? pending : null, k, cur)); pending = null;
                }
                cur.Add(r);
            }
            for (int g = groups.Count - 1; g >= 0; g--)
            {
                var (head, k, rows) = groups[g];
                if (head == null)
                {
                    head = Rows.Insert(rows[0].Index); head.level = level; head.subtotal = true;
                    head.style = Styles[CellStyleEnum.Subtotal0]; SetData(head.Index, groupOn, k);
                    if (Tree.Column >= 0 && Tree.Column != groupOn) SetData(head.Index, Tree.Column, k);
                }
                if (totalOn < 0) continue;
                var vals = rows.Select(x => x.data.TryGetValue(C(totalOn), out var v) ? v : null).Where(v => v != null && !(v is DBNull) && v.ToString() != "").ToList();
                var nums = vals.Select(v => double.TryParse(Convert.ToString(v, CultureInfo.CurrentCulture), NumberStyles.Any, CultureInfo.CurrentCulture, out double d) ? (double?)d : null).Where(d => d.HasValue).Select(d => d.Value).ToList();
                object total = null;
                switch (agg)
                {
                    case AggregateEnum.Sum: total = nums.Sum(); break;
                    case AggregateEnum.Count: total = vals.Count; break;
                    case AggregateEnum.Average: total = nums.Count > 0 ? nums.Average() : 0; break;
                    case AggregateEnum.Max: total = nums.Count > 0 ? nums.Max() : (object)null; break;
                    case AggregateEnum.Min: total = nums.Count > 0 ? nums.Min() : (object)null; break;
                }
                head.data[C(totalOn)] = total;
            }
            Styles[CellStyleEnum.Subtotal0].font = Styles[CellStyleEnum.Subtotal0].font ?? new Font(Font, FontStyle.Bold);
            RowsChanged();
        }

        // ---------------- Excel ----------------
        /// <summary>Writes the grid to a workbook through NPOI: .xlsx with OpenXml, .xls otherwise.</summary>
        public void SaveExcel(string fileName, string sheetName, FileFlags flags)
        {
            // Only values, column widths and one fixed date format reach the workbook in this
            // stub, while ComponentOne's SaveExcel also carries cell formatting such as colours
            // and fonts, which is dropped here.
            NPOI.SS.UserModel.IWorkbook wb = (flags & FileFlags.OpenXml) != 0 ? (NPOI.SS.UserModel.IWorkbook)new NPOI.XSSF.UserModel.XSSFWorkbook() : new NPOI.HSSF.UserModel.HSSFWorkbook();
            var sh = wb.CreateSheet(string.IsNullOrEmpty(sheetName) ? "Sheet1" : sheetName);
            var dateStyle = wb.CreateCellStyle(); dateStyle.DataFormat = wb.CreateDataFormat().GetFormat("yyyy-mm-dd");
            bool fixedToo = (flags & FileFlags.IncludeFixedCells) != 0, visibleOnly = (flags & FileFlags.VisibleOnly) != 0, selectedOnly = (flags & FileFlags.SelectedRowsOnly) != 0;
            var tops = RowTops(); var sel = SelectedRows();
            var cols = Enumerable.Range(0, Cols.Count).Where(c => (fixedToo || c >= Cols.Fixed) && (!visibleOnly || C(c).visible)).ToList();
            int ri = 0;
            for (int r = 0; r < Rows.Count; r++)
            {
                if (r < Rows.Fixed ? !fixedToo : (visibleOnly && tops[r] == Hidden) || (selectedOnly && !sel.Contains(R(r))) || R(r) == newRow) continue;
                var xr = sh.CreateRow(ri++);
                for (int ci = 0; ci < cols.Count; ci++)
                {
                    var v = GetData(r, cols[ci]); if (v == null || v is DBNull) continue;
                    var cell = xr.CreateCell(ci);
                    if (v is DateTime d) { cell.SetCellValue(d); cell.CellStyle = dateStyle; }
                    else if (v is bool bv) cell.SetCellValue(bv);
                    else if (v is IConvertible && !(v is string) && !(v is char) && !(v is Enum)) cell.SetCellValue(Convert.ToDouble(v, CultureInfo.InvariantCulture));
                    else cell.SetCellValue(GetDataDisplay(r, cols[ci]));
                }
            }
            for (int ci = 0; ci < cols.Count; ci++) sh.SetColumnWidth(ci, Math.Min(255 * 256, CW(C(cols[ci])) * 256 / 7));
            using (var fs = new FileStream(fileName, FileMode.Create, FileAccess.Write)) wb.Write(fs);
        }
    }

    public static class Extensions
    {
        public static void SaveExcel(this C1FlexGridBase grid, string fileName, string sheetName, FileFlags flags) => grid.SaveExcel(fileName, sheetName, flags);
    }
}
