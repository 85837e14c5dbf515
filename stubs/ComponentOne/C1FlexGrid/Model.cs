// Stand-in for ComponentOne C1FlexGrid (C1.Win.C1FlexGrid): rows, columns, nodes, styles and enums, written from this project's calls.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;

namespace C1.Win.C1FlexGrid
{
    /// <summary>
    /// Models grid rows, columns, outline nodes, cell styles and filter conditions in plain lists
    /// and dictionaries, each tied back to the owning grid for data access, invalidation and
    /// row-change notice. Styles looked up by name are created on first use, and merged styles take
    /// the first value set across their layers. Outline nodes are not stored but rebuilt from each
    /// row's level on every access, so a node's children and parent come from scanning the
    /// neighbouring rows.
    /// </summary>
    public enum AggregateEnum { None, Clear, Sum, Count, Average, Max, Min }
    public enum AllowDraggingEnum { None, Columns, Rows, Both }
    public enum AllowMergingEnum { None, Free, Nodes }
    public enum AllowResizingEnum { None, Columns, Rows, Both }
    // None, SingleColumn and MultiColumn keep the order the callers' own enum relies on.
    public enum AllowSortingEnum { None, SingleColumn, MultiColumn, Free }
    public enum SortFlags { Ascending = 1, Descending = 2 }
    public enum AutoSearchEnum { None, FromTop, FromCursor }
    public enum CellStyleEnum { Normal, Alternate, Fixed, Highlight, Focus, Frozen, NewRow, Subtotal0 }
    // TS values are the plain ones plus 3 (the callers shift between them by adding 3).
    public enum CheckEnum { None, Checked, Unchecked, Grayed, TSChecked, TSUnchecked, TSGrayed }
    public enum ClipboardCopyModeEnum { None, DataOnly, AllCellsNoHeaders }
    public enum DisplayEnum { TextOnly, Overlay, Stack, ImageOnly, None }
    [Flags] public enum FileFlags { None = 0, IncludeFixedCells = 1, VisibleOnly = 2, SelectedRowsOnly = 4, OpenXml = 16 }
    public enum FocusRectEnum { None, Light, Heavy, Solid }
    public enum HighLightEnum { Never, Always, WithFocus }
    public enum ImageAlignEnum { LeftCenter, CenterCenter, RightCenter }
    public enum KeyActionEnum { None, MoveDown, MoveAcross }
    public enum NodeTypeEnum { FirstChild, LastChild }
    public enum SelectionModeEnum { Default, Cell, CellRange, Row, RowRange, ListBox }
    public enum ShowButtonsEnum { WhenEditing, WithFocus, Always }
    public enum ShowThemedHeadersEnum { None, ColumnHeaders, HeadersAndIndicators }
    public enum TextAlignEnum { LeftTop, LeftCenter, LeftBottom, CenterTop, CenterCenter, CenterBottom, RightTop, RightCenter, RightBottom }
    [Flags] public enum TreeStyleFlags { None = 0, Lines = 1, Symbols = 2, Simple = 3 }
    public enum VisualStyle { Custom, System, Office2007Blue, Office2007Black, Office2007Silver, Office2010Blue, Office2010Black, Office2010Silver }
    public enum ConditionOperator { None, Equals, NotEquals, Contains, BeginsWith, EndsWith }

    public class Border { public Color Color { get; set; } = Color.Empty; public int Width { get; set; } = 1; }

    /// <summary>Cell formatting; a property left unset falls through to the next style when styles are merged.</summary>
    public class CellStyle
    {
        internal Color? back, fore; internal Font font; internal bool? wrap; internal TextAlignEnum? align;
        internal C1FlexGridBase owner;
        public string Name { get; internal set; } = "";
        public Color BackColor { get => back ?? Color.Empty; set { back = value; Changed(); } }
        public Color ForeColor { get => fore ?? Color.Empty; set { fore = value; Changed(); } }
        public Font Font { get => font; set { font = value; Changed(); } }
        public bool WordWrap { get => wrap ?? false; set { wrap = value; Changed(); } }
        public TextAlignEnum TextAlign { get => align ?? TextAlignEnum.LeftCenter; set { align = value; Changed(); } }
        public Border Border { get; } = new Border();
        public ImageAlignEnum ImageAlign { get; set; }
        public DisplayEnum Display { get; set; }
        public Control Editor { get; set; }
        void Changed() { owner?.Invalidate(); }
        public override string ToString() => Name;

        internal static CellStyle Merge(params CellStyle[] layers)
        {
            var m = new CellStyle();
            foreach (var s in layers)
            {
                if (s == null) continue;
                m.back = m.back ?? s.back; m.fore = m.fore ?? s.fore; m.font = m.font ?? s.font;
                m.wrap = m.wrap ?? s.wrap; m.align = m.align ?? s.align;
                if (m.Border.Color.IsEmpty) m.Border.Color = s.Border.Color;
                if (m.Editor == null) m.Editor = s.Editor;
                if (s.Display != DisplayEnum.TextOnly && m.Display == DisplayEnum.TextOnly) m.Display = s.Display;
            }
            return m;
        }

        // Reads the "Key:Value;" pairs of a StyleInfo entry.
        internal void Parse(string text)
        {
            foreach (var pair in text.Split(';'))
            {
                int i = pair.IndexOf(':'); if (i < 0) continue;
                string k = pair.Substring(0, i).Trim(), v = pair.Substring(i + 1).Trim();
                try
                {
                    switch (k)
                    {
                        case "BackColor": BackColor = ParseColor(v); break;
                        case "ForeColor": ForeColor = ParseColor(v); break;
                        case "Font": Font = (Font)new FontConverter().ConvertFromInvariantString(v); break;
                        case "WordWrap": WordWrap = bool.Parse(v); break;
                        case "TextAlign": TextAlign = (TextAlignEnum)Enum.Parse(typeof(TextAlignEnum), v); break;
                    }
                }
                catch (Exception) { }
            }
        }
        static Color ParseColor(string v)
        {
            var p = v.Split(',');
            if (p.Length >= 3) return p.Length == 4 ? Color.FromArgb(int.Parse(p[0]), int.Parse(p[1]), int.Parse(p[2]), int.Parse(p[3])) : Color.FromArgb(int.Parse(p[0]), int.Parse(p[1]), int.Parse(p[2]));
            return ColorTranslator.FromHtml(v);
        }
    }

    public class CellStyleCollection
    {
        readonly Dictionary<string, CellStyle> map = new Dictionary<string, CellStyle>(StringComparer.OrdinalIgnoreCase);
        readonly C1FlexGridBase grid;
        internal CellStyleCollection(C1FlexGridBase g)
        {
            grid = g;
            this[CellStyleEnum.Normal].BackColor = SystemColors.Window; this[CellStyleEnum.Normal].ForeColor = SystemColors.WindowText;
            this[CellStyleEnum.Normal].Border.Color = Color.FromArgb(208, 215, 229);
            this[CellStyleEnum.Fixed].BackColor = SystemColors.Control; this[CellStyleEnum.Fixed].ForeColor = SystemColors.ControlText;
            this[CellStyleEnum.Fixed].Border.Color = SystemColors.ControlDark;
            Highlight.BackColor = SystemColors.Highlight; Highlight.ForeColor = SystemColors.HighlightText;
            Frozen.BackColor = Color.Beige;
        }
        public CellStyle this[CellStyleEnum e] => this[e.ToString()];
        public CellStyle this[string name] { get { if (!map.TryGetValue(name, out var s)) map[name] = s = new CellStyle { Name = name, owner = grid }; return s; } }
        public CellStyle Add(string name) => this[name];
        public CellStyle Normal => this[CellStyleEnum.Normal];
        public CellStyle Fixed => this[CellStyleEnum.Fixed];
        public CellStyle Highlight => this[CellStyleEnum.Highlight];
        public CellStyle Frozen => this[CellStyleEnum.Frozen];

        // StyleInfo text: entries "Name{Key:Value;...}" one after another.
        internal void Parse(string info)
        {
            if (string.IsNullOrEmpty(info)) return;
            int pos = 0;
            while (true)
            {
                int open = info.IndexOf('{', pos); if (open < 0) break;
                int close = info.IndexOf('}', open); if (close < 0) break;
                string name = info.Substring(pos, open - pos).Trim(' ', '\t', '\r', '\n');
                if (name.Length > 0) this[name].Parse(info.Substring(open + 1, close - open - 1));
                pos = close + 1;
            }
        }
    }

    public abstract class RowCol
    {
        internal C1FlexGridBase grid; internal bool visible = true; internal CellStyle style;
        public C1FlexGrid Grid => grid as C1FlexGrid;
        public object UserData { get; set; }
        public bool AllowEditing { get; set; } = true;
        public Control Editor { get; set; }
        public abstract int Index { get; }
        public bool Visible { get => visible; set { visible = value; grid?.Invalidate(); } }
        public CellStyle Style { get => style; set { style = value; grid?.Invalidate(); } }
        public CellStyle StyleNew { get { if (style == null) style = new CellStyle { owner = grid }; return style; } }
        public CellStyle StyleDisplay => CellStyle.Merge(style, grid.Styles.Normal);
        public CellStyle StyleFixedDisplay => CellStyle.Merge(style, grid.Styles.Fixed, grid.Styles.Normal);
    }

    public class Row : RowCol
    {
        internal int height = -1; internal bool selected; internal int level = -1; internal bool collapsed, subtotal;
        internal readonly Dictionary<Column, object> data = new Dictionary<Column, object>();
        internal Row(C1FlexGridBase g) { grid = g; }
        public override int Index => grid.Rows.IndexOf(this);
        public int Height { get => height; set { height = value; grid.Invalidate(); } }
        public bool Selected { get => selected; set { selected = value; grid.Invalidate(); } }
        public bool IsNode => level >= 0;
        public Node Node => level >= 0 ? new Node(this) : null;
        public int Bottom => grid.RowBottom(this);
        public object this[int col] { get => grid.GetData(Index, col); set => grid.SetData(Index, col, value); }
        public object this[string col] { get => grid.GetData(Index, col); set => grid.SetData(Index, col, value); }
        public void Move(int index) { var rows = grid.Rows; rows.list.Remove(this); rows.list.Insert(Math.Min(index, rows.list.Count), this); grid.Invalidate(); }
    }

    public class Column : RowCol
    {
        internal int width = -1; string caption = "";
        internal Column(C1FlexGridBase g) { grid = g; }
        public override int Index => grid.Cols.IndexOf(this);
        public string Name { get; set; } = "";
        public Type DataType { get; set; }
        public string Format { get; set; } = "";
        public string ComboList { get; set; } = "";
        public TextAlignEnum TextAlign { get; set; } = TextAlignEnum.LeftCenter;
        public int Width { get => width; set { width = value; grid.Invalidate(); } }
        // The caption is the text of the first fixed row.
        public string Caption
        {
            get => grid.Rows.Fixed > 0 && grid.Rows.Count > 0 ? Convert.ToString(grid.GetData(0, Index)) : caption;
            set { caption = value; if (grid.Rows.Fixed > 0 && grid.Rows.Count > 0) grid.SetData(0, Index, value); }
        }
    }

    public class RowCollection
    {
        internal readonly List<Row> list = new List<Row>(); readonly C1FlexGridBase grid; int fixedCount = 1;
        internal RowCollection(C1FlexGridBase g) { grid = g; }
        public Row this[int i] => list[i];
        public int IndexOf(Row r) => list.IndexOf(r);
        public int DefaultSize { get; set; } = 19;
        public int MaxSize { get; set; }
        public int Fixed { get => fixedCount; set { fixedCount = value; while (Count < value) Add(); grid.Invalidate(); } }
        public int Frozen { get; set; }
        public int Count
        {
            get => list.Count;
            set { while (list.Count < value) list.Add(new Row(grid)); if (list.Count > value) list.RemoveRange(value, list.Count - value); grid.RowsChanged(); }
        }
        public Row Add() { var r = new Row(grid); list.Add(r); grid.RowsChanged(); return r; }
        public Row Insert(int index) { var r = new Row(grid); list.Insert(index, r); grid.RowsChanged(); return r; }
        public void Remove(int index) { list.RemoveAt(index); grid.RowsChanged(); }
        public Node AddNode(int level) { var r = Add(); r.level = level; return r.Node; }
        public List<Row> Selected => grid.SelectedRows();
    }

    public class ColumnCollection
    {
        internal readonly List<Column> list = new List<Column>(); readonly C1FlexGridBase grid; int fixedCount = 1;
        internal ColumnCollection(C1FlexGridBase g) { grid = g; }
        public Column this[int i] => list[i];
        public Column this[string name] => list[IndexOf(name)];
        public int IndexOf(string name) => list.FindIndex(c => string.Equals(c.Name, name, StringComparison.OrdinalIgnoreCase));
        public int IndexOf(Column c) => list.IndexOf(c);
        public int DefaultSize { get; set; } = 75;
        public int Fixed { get => fixedCount; set { fixedCount = value; while (Count < value) Add(); grid.Invalidate(); } }
        public int Frozen { get; set; }
        public int Count
        {
            get => list.Count;
            set { while (list.Count < value) list.Add(new Column(grid)); if (list.Count > value) list.RemoveRange(value, list.Count - value); grid.Invalidate(); }
        }
        public Column Add() { var c = new Column(grid); list.Add(c); grid.Invalidate(); return c; }
        public Column Insert(int index) { var c = new Column(grid); list.Insert(index, c); grid.Invalidate(); return c; }
        public void Remove(int index) { var c = list[index]; list.RemoveAt(index); foreach (var r in grid.Rows.list) r.data.Remove(c); grid.Invalidate(); }
    }

    /// <summary>An outline node: a row with a level. Its children are the node rows one level deeper up to the next row of its own level or higher.</summary>
    public class Node
    {
        public Row Row { get; }
        internal Node(Row r) { Row = r; }
        C1FlexGridBase G => Row.grid;
        public int Level => Row.level;
        int TreeCol => Math.Max(0, G.Tree.Column);
        public CheckEnum Checked { get => G.GetCellCheck(Row.Index, TreeCol); set => G.SetCellCheck(Row.Index, TreeCol, value); }
        public bool Collapsed { get => Row.collapsed; set { Row.collapsed = value; G.Invalidate(); } }
        public bool Expanded { get => !Collapsed; set => Collapsed = !value; }
        // Index of the last row inside this node's outline (the node itself when it has none).
        internal int LastRow()
        {
            var rows = G.Rows.list; int i = Row.Index + 1;
            while (i < rows.Count && !(rows[i].level >= 0 && rows[i].level <= Level)) i++;
            return i - 1;
        }
        public Node[] Nodes
        {
            get
            {
                var res = new List<Node>(); var rows = G.Rows.list;
                for (int i = Row.Index + 1, last = LastRow(); i <= last; i++) if (rows[i].level == Level + 1) res.Add(rows[i].Node);
                return res.ToArray();
            }
        }
        public Node Parent
        {
            get { var rows = G.Rows.list; for (int i = Row.Index - 1; i >= 0; i--) if (rows[i].level >= 0 && rows[i].level < Level) return rows[i].Node; return null; }
        }
        public int Index { get { var p = Parent; return p == null ? Array.FindIndex(TopNodes(), n => n.Row == Row) : Array.FindIndex(p.Nodes, n => n.Row == Row); } }
        Node[] TopNodes() => G.Rows.list.FindAll(r => r.level == Level).ConvertAll(r => r.Node).ToArray();
        public Node AddNode(NodeTypeEnum type, object data)
        {
            int at = type == NodeTypeEnum.FirstChild ? Row.Index + 1 : LastRow() + 1;
            var r = G.Rows.Insert(at); r.level = Level + 1;
            if (data != null) G.SetData(at, TreeCol, data);
            return r.Node;
        }
        public void RemoveNode() { G.Rows.list.RemoveRange(Row.Index, LastRow() - Row.Index + 1); G.RowsChanged(); }
        public override bool Equals(object obj) => obj is Node n && n.Row == Row;
        public override int GetHashCode() => Row.GetHashCode();
    }

    public class GridTree
    {
        readonly C1FlexGridBase grid; int column = -1;
        internal GridTree(C1FlexGridBase g) { grid = g; }
        public int Column { get => column; set { column = value; grid.Invalidate(); } }
        public TreeStyleFlags Style { get; set; } = TreeStyleFlags.Simple;
        public int Indent { get; set; } = 14;
    }

    public struct CellRange
    {
        internal C1FlexGridBase grid;
        public int r1, c1, r2, c2;
        public int TopRow => Math.Min(r1, r2);
        public int BottomRow => Math.Max(r1, r2);
        public int LeftCol => Math.Min(c1, c2);
        public int RightCol => Math.Max(c1, c2);
        public bool IsSingleCell => r1 == r2 && c1 == c2;
        /// <summary>A new style given to every cell of the range.</summary>
        public CellStyle StyleNew
        {
            get
            {
                if (IsSingleCell) return grid.CellStyleNew(r1, c1);
                var s = new CellStyle { owner = grid };
                for (int r = TopRow; r <= BottomRow; r++) for (int c = LeftCol; c <= RightCol; c++) grid.SetCellStyle(r, c, s);
                return s;
            }
        }
    }

    public class RowColEventArgs : EventArgs
    {
        public RowColEventArgs(int row, int col) { Row = row; Col = col; }
        public int Row { get; }
        public int Col { get; }
        public bool Cancel { get; set; }
    }

    public class RangeEventArgs : EventArgs
    {
        public RangeEventArgs(CellRange oldRange, CellRange newRange) { OldRange = oldRange; NewRange = newRange; }
        public CellRange OldRange { get; }
        public CellRange NewRange { get; }
        public bool Cancel { get; set; }
    }

    public class Condition
    {
        public ConditionOperator Operator { get; set; }
        public object Parameter { get; set; }
        public bool Apply(object value)
        {
            string v = Convert.ToString(value, CultureInfo.CurrentCulture) ?? "", p = Convert.ToString(Parameter) ?? "";
            var ci = CultureInfo.CurrentCulture.CompareInfo; const CompareOptions ic = CompareOptions.IgnoreCase;
            switch (Operator)
            {
                case ConditionOperator.Equals: return ci.Compare(v, p, ic) == 0;
                case ConditionOperator.NotEquals: return ci.Compare(v, p, ic) != 0;
                case ConditionOperator.Contains: return ci.IndexOf(v, p, ic) >= 0;
                case ConditionOperator.BeginsWith: return ci.IsPrefix(v, p, ic);
                case ConditionOperator.EndsWith: return ci.IsSuffix(v, p, ic);
                default: return true;
            }
        }
    }

    /// <summary>Tells whether a value passes Condition1.</summary>
    public class ConditionFilter
    {
        public Condition Condition1 { get; } = new Condition();
        public bool Apply(object value) => Condition1.Apply(value);
    }

    public class GridRenderer { }

    /// <summary>A colour scheme: the first colour paints the headers, the third the grid lines, the twelfth the selection.</summary>
    public class GridRendererOffice2007 : GridRenderer
    {
        internal readonly Color[] colors;
        public GridRendererOffice2007(params Color[] colors) { this.colors = colors; }
        internal Color At(int i, Color fallback) => colors != null && colors.Length > i ? colors[i] : fallback;
    }
}

namespace C1.Win.C1FlexGrid.Util.BaseControls
{
    // Numbered like System.Windows.Forms.BorderStyle for None, FixedSingle and Fixed3D.
    public enum BorderStyleEnum { None, FixedSingle, Fixed3D, Light3D }
}
