// Stand-in for ComponentOne C1Editor (C1.Win.C1Editor): an XHTML document edited as source text in a plain text box.
using System;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Net;
using System.Text;
using System.Text.RegularExpressions;
using System.Windows.Forms;

namespace C1.Win.C1Editor
{
    public enum DialogType { Format = 7 }

    /// <summary>The selected part of the editor's text.</summary>
    public class C1TextRange
    {
        readonly TextBox box;
        internal C1TextRange(TextBox b) { box = b; }
        public int Start => box.SelectionStart;
        public int Length => box.SelectionLength;
        public string Text { get => box.SelectedText; set => box.SelectedText = value; }
    }

    public class C1Editor : UserControl, ISupportInitialize
    {
        readonly TextBox source = new TextBox { Multiline = true, Dock = DockStyle.Fill, ScrollBars = ScrollBars.Both, AcceptsReturn = true, AcceptsTab = true, BorderStyle = BorderStyle.None, WordWrap = true };
        public C1Editor() { Controls.Add(source); Xml = ""; }
        public void BeginInit() { }
        public void EndInit() { }
        public Uri BaseUri { get; set; }
        /// <summary>The whole document as XHTML text.</summary>
        public string Xml
        {
            get => source.Text;
            set => source.Text = string.IsNullOrEmpty(value) ? "<html><head><title></title></head><body></body></html>" : value;
        }
        public object GetActiveXInstance() => source;
        public C1TextRange Selection => new C1TextRange(source);
        public void LoadXml(Stream stream, Uri baseUri) { using (var r = new StreamReader(stream, Encoding.UTF8)) Xml = r.ReadToEnd(); BaseUri = baseUri; }
        public void SaveXml(Stream stream) { var b = new UTF8Encoding(false).GetBytes(Xml); stream.Write(b, 0, b.Length); }

        static readonly Regex Body = new Regex(@"(<body[^>]*>)(.*?)(</body>)", RegexOptions.IgnoreCase | RegexOptions.Singleline);
        /// <summary>The body as plain text; setting it replaces the body with the encoded text.</summary>
        public override string Text
        {
            get { var m = Body.Match(Xml); var html = m.Success ? m.Groups[2].Value : Xml; return WebUtility.HtmlDecode(Regex.Replace(Regex.Replace(html, @"<br\s*/?>|</p>", "\n", RegexOptions.IgnoreCase), "<[^>]+>", "")).Trim(); }
            set
            {
                var enc = WebUtility.HtmlEncode(value ?? "").Replace("\r\n", "\n").Replace("\n", "<br />");
                var m = Body.Match(Xml);
                Xml = m.Success ? Xml.Substring(0, m.Groups[2].Index) + enc + Xml.Substring(m.Groups[3].Index) : "<html><body>" + enc + "</body></html>";
            }
        }

        /// <summary>Format: picks a font and colour and wraps the selection in a span carrying them.</summary>
        public void ShowDialog(DialogType type)
        {
            if (type != DialogType.Format || source.SelectionLength == 0) return;
            using (var dlg = new FontDialog { ShowColor = true })
            {
                if (dlg.ShowDialog(this) != DialogResult.OK) return;
                var f = dlg.Font;
                var style = $"font-family:{f.FontFamily.Name};font-size:{f.SizeInPoints}pt;color:{ColorTranslator.ToHtml(dlg.Color)}" + (f.Bold ? ";font-weight:bold" : "") + (f.Italic ? ";font-style:italic" : "");
                source.SelectedText = $"<span style=\"{style}\">{source.SelectedText}</span>";
            }
        }
        internal void Wrap(string tag) { source.SelectedText = $"<{tag}>{source.SelectedText}</{tag}>"; source.Focus(); }
        internal TextBox Source => source;
    }
}

namespace C1.Win.C1Editor.ToolStrips
{
    public class C1EditorToolStripBase : ToolStrip
    {
        public C1Editor Editor { get; set; }
        protected void Add(string text, Action<C1Editor> act) => Items.Add(text, null, (s, e) => { if (Editor != null) act(Editor); });
    }
    public class C1EditorToolStripMain : C1EditorToolStripBase
    {
        /// <summary>
        /// The main strip offers only Cut, Copy and Paste on the source text box in this stub,
        /// while ComponentOne's main strip also carries commands such as undo, redo and find.
        /// </summary>
        public C1EditorToolStripMain() { Add("Cut", e => e.Source.Cut()); Add("Copy", e => e.Source.Copy()); Add("Paste", e => e.Source.Paste()); }
    }
    public class C1EditorToolStripStyle : C1EditorToolStripBase
    {
        public C1EditorToolStripStyle() { Add("B", e => e.Wrap("b")); Add("I", e => e.Wrap("i")); Add("U", e => e.Wrap("u")); }
    }
    /// <summary>
    /// The Objects and Table strips hold no buttons in this stub, while ComponentOne's insert
    /// objects such as images and links and edit tables.
    /// </summary>
    public class C1EditorToolStripObjects : C1EditorToolStripBase { }
    public class C1EditorToolStripTable : C1EditorToolStripBase { }
}
