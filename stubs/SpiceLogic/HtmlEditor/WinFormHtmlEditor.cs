// Stand-in for SpiceLogic HtmlEditorControl (SpiceLogic.WinHTMLEditor): an HTML document whose body is edited as source text in a plain text box.
using System;
using System.Drawing;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using SpiceLogic.HtmlEditorControl.Domain.BOs;

namespace SpiceLogic.HtmlEditorControl.Domain.BOs
{
    public enum EditorModes { EditMode, PreviewMode }
    public enum EnteryKeyResponses { NewParagraph, NewLine }
    public enum HtmlContentTypes { XHTML, HTML5 }
    public enum ScrollBarVisibility { Auto, None, Both }

    public class FtpSettings { public string Host { get; set; } public string UserName { get; set; } public string Password { get; set; } public string RemoteFolderPath { get; set; } public string UrlOfTheRemoteFolderPath { get; set; } }

    public class EditorOptions
    {
        public bool ConvertFileUrlsToLocalPaths { get; set; }
        public HtmlContentTypes DefaultHtmlType { get; set; }
        public EnteryKeyResponses EnterKeyResponse { get; set; }
        public Font FooterTagNavigatorFont { get; set; }
        public Color FooterTagNavigatorTextColor { get; set; }
        public FtpSettings FTPSettingsForRemoteResources { get; } = new FtpSettings();
        public string YouTubeVideoIFrameDefaultCSS { get; set; }
    }

    public class SpellCheckOptions { public string WaitAlertMessage { get; set; } }
}

namespace SpiceLogic.WinHTMLEditor.WinForm
{
    public class WinFormHtmlEditor : UserControl
    {
        static readonly Regex Body = new Regex(@"(<body[^>]*>)(.*?)(</body>)", RegexOptions.IgnoreCase | RegexOptions.Singleline);
        readonly TextBox body = new TextBox { Multiline = true, Dock = DockStyle.Fill, ScrollBars = ScrollBars.Both, AcceptsReturn = true, AcceptsTab = true };
        string document = ""; EditorModes mode; bool loading;

        public WinFormHtmlEditor()
        {
            Toolbar1 = new ToolStrip { Dock = DockStyle.Top }; Toolbar2 = new ToolStrip { Dock = DockStyle.Top }; ToolbarFooter = new ToolStrip { Dock = DockStyle.Bottom };
            foreach (var t in new[] { "b", "i", "u" }) Toolbar1.Items.Add(t.ToUpper(), null, (s, e) => { body.SelectedText = $"<{t}>{body.SelectedText}</{t}>"; body.Focus(); });
            Toolbar2.Items.Add("Line break", null, (s, e) => body.SelectedText = "<br />");
            Controls.Add(body); Controls.Add(Toolbar2); Controls.Add(Toolbar1); Controls.Add(ToolbarFooter);
            body.TextChanged += (s, e) => { if (!loading) SetBody(body.Text); };
        }

        public ToolStrip Toolbar1 { get; }
        public ToolStrip Toolbar2 { get; }
        public ToolStrip ToolbarFooter { get; }
        public ContextMenuStrip EditorContextMenuStrip { get => body.ContextMenuStrip; set => body.ContextMenuStrip = value; }
        public ContextMenuStrip ToolbarContextMenuStrip { get; set; }
        public EditorOptions Options { get; } = new EditorOptions();
        public SpellCheckOptions SpellCheckOptions { get; } = new SpellCheckOptions();
        /// <summary>The editing surface (Paste, Cut, Copy, selection).</summary>
        public TextBox Editor => body;
        public string BackgroundImagePath { get; set; } = "";
        public string BaseUrl { get; set; } = "";
        public Color BodyColor { get; set; } = Color.White;
        public string BodyStyle { get; set; } = "";
        public string Charset { get; set; } = "utf-8";
        public string DefaultFontFamily { get; set; } = "Arial";
        public string DefaultFontSizeInPt { get; set; } = "10pt";
        public Color DefaultForeColor { get; set; } = Color.Black;
        public string DocumentCSSFilePath { get; set; } = "";
        public string DocumentTitle { get; set; } = "";
        public ScrollBarVisibility ScrollBarSetting { get; set; }
        public bool z__ignore { get; set; }
        /// <summary>PreviewMode makes the document read-only.</summary>
        public EditorModes EditorMode { get => mode; set { mode = value; body.ReadOnly = value == EditorModes.PreviewMode; } }

        /// <summary>The whole document; a missing body is added around the text.</summary>
        public string DocumentHtml
        {
            get => document;
            set { document = value ?? ""; ShowBody(); }
        }

        public string BodyHtml
        {
            get { var m = Body.Match(document); return m.Success ? m.Groups[2].Value : document; }
            set { SetBody(value ?? ""); ShowBody(); }
        }

        void SetBody(string html)
        {
            var m = Body.Match(document);
            document = m.Success ? document.Substring(0, m.Groups[2].Index) + html + document.Substring(m.Groups[3].Index)
                : $"<html><head><title>{DocumentTitle}</title></head><body style=\"{BodyStyle}\">{html}</body></html>";
        }
        void ShowBody() { loading = true; try { body.Text = BodyHtml; } finally { loading = false; } }
    }
}
