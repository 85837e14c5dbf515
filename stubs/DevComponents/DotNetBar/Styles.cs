// Stand-in for DevComponents DotNetBar: style holders, markup text, StyleManager and Validator.Highlighter.
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Text.RegularExpressions;
using System.Windows.Forms;

namespace DevComponents.DotNetBar
{
    /// <summary>Text with markup (&lt;br/&gt;, &lt;font&gt;, &lt;b&gt;) shown as plain text.</summary>
    static class Markup
    {
        public static string Strip(string s) =>
            s == null ? "" : System.Net.WebUtility.HtmlDecode(Regex.Replace(Regex.Replace(s, @"<br\s*/?>", "\n", RegexOptions.IgnoreCase), "<[^>]*>", ""));
    }

    /// <summary>Background, border and title look of a control or part.</summary>
    public class ElementStyle
    {
        public string Class { get; set; } = "";
        public eCornerType CornerType { get; set; }
        public Color BackColor { get; set; } = Color.Empty;
        public Color BackColor2 { get; set; } = Color.Empty;
        public int BackColorGradientAngle { get; set; }
        public eColorSchemePart BackColorSchemePart { get; set; }
        public eColorSchemePart BackColor2SchemePart { get; set; }
        public eStyleBorderType BorderTop { get; set; }
        public eColorSchemePart BorderTopColorSchemePart { get; set; }
        public int BorderTopWidth { get; set; }

        internal void PaintBackground(Graphics g, Rectangle r)
        {
            if (BackColor.IsEmpty || r.Width <= 0 || r.Height <= 0) return;
            using (var b = new System.Drawing.Drawing2D.LinearGradientBrush(r, BackColor, BackColor2.IsEmpty ? BackColor : BackColor2, BackColorGradientAngle))
                g.FillRectangle(b, r);
        }
    }

    /// <summary>A colour given directly or by its part of the colour scheme.</summary>
    public class ColorEx
    {
        public Color Color { get; set; } = Color.Empty;
        public eColorSchemePart ColorSchemePart { get; set; }
    }

    /// <summary>The look of a PanelEx.</summary>
    public class ItemStyle
    {
        public StringAlignment Alignment { get; set; }
        public ColorEx BackColor1 { get; } = new ColorEx();
        public ColorEx BackColor2 { get; } = new ColorEx();
        public ColorEx BorderColor { get; } = new ColorEx();
        public ColorEx ForeColor { get; } = new ColorEx();
        public Image BackgroundImage { get; set; }
        public eBackgroundImagePosition BackgroundImagePosition { get; set; }
        public eBorderType Border { get; set; }
        public int GradientAngle { get; set; }
    }

    /// <summary>Holds the application style; the stand-in draws plain Windows Forms controls.</summary>
    public class StyleManager : Component
    {
        public StyleManager() { }
        public StyleManager(IContainer container) { container?.Add(this); }
        /// <summary>
        /// ManagerStyle and MetroColorParameters are only stored here and change no control's look,
        /// whereas setting them on the DotNetBar StyleManager restyles the application's DotNetBar
        /// controls.
        /// </summary>
        public eStyle ManagerStyle { get; set; }
        public Metro.ColorTables.MetroColorGeneratorParameters MetroColorParameters { get; set; }
    }
}

namespace DevComponents.DotNetBar.Metro.ColorTables
{
    public struct MetroColorGeneratorParameters
    {
        public MetroColorGeneratorParameters(Color canvasColor, Color baseColor) { CanvasColor = canvasColor; BaseColor = baseColor; }
        public Color CanvasColor { get; set; }
        public Color BaseColor { get; set; }
    }
}

namespace DevComponents.DotNetBar.Validator
{
    /// <summary>Draws a coloured frame around the controls given a highlight colour.</summary>
    public class Highlighter : Component
    {
        readonly Dictionary<Control, eHighlightColor> colors = new Dictionary<Control, eHighlightColor>();
        readonly HashSet<Control> hooked = new HashSet<Control>();

        public Control ContainerControl { get; set; }
        /// <summary>
        /// FocusHighlightColor is only stored in this stub and no frame follows the focus, whereas
        /// in DotNetBar it outlines the control that has the focus.
        /// </summary>
        public eHighlightColor FocusHighlightColor { get; set; }

        public void SetHighlightColor(Control control, eHighlightColor color)
        {
            if (control == null) return;
            if (color == eHighlightColor.None) colors.Remove(control); else colors[control] = color;
            control.Parent?.Invalidate();
        }

        public void UpdateHighlights()
        {
            foreach (var c in colors.Keys)
                if (c.Parent != null && hooked.Add(c.Parent)) c.Parent.Paint += PaintParent;
            foreach (var p in hooked) p.Invalidate();
        }

        void PaintParent(object sender, PaintEventArgs e)
        {
            foreach (var kv in colors)
            {
                if (kv.Key.Parent != sender || !kv.Key.Visible) continue;
                var r = kv.Key.Bounds;
                r.Inflate(1, 1);
                var color = kv.Value == eHighlightColor.Red ? Color.Red : kv.Value == eHighlightColor.Blue ? Color.Blue
                          : kv.Value == eHighlightColor.Green ? Color.Green : Color.Orange;
                using (var pen = new Pen(color, 2)) e.Graphics.DrawRectangle(pen, r);
            }
        }
    }
}
