// Stand-in for DevComponents DotNetBar: ButtonX, LabelX, PanelEx, TaskDialog and the Controls namespace (CheckBoxX, TextBoxX, ComboBoxEx).
using System;
using System.Drawing;
using System.Windows.Forms;

namespace DevComponents.DotNetBar
{
    /// <summary>A button; with SubItems it drops a menu of them (on click when AutoExpandOnClick, else from its arrow).</summary>
    public class ButtonX : Button
    {
        eImagePosition imagePosition;
        eButtonTextAlignment textAlignment;
        ContextMenuStrip menu;
        int mouseX;

        public ButtonX() { SubItems = new SubItemsCollection(this); ApplyLayout(); }

        /// <summary>
        /// Style, ColorTable, ImageTextSpacing and the three Symbol properties are only stored and
        /// never read here, while DotNetBar uses them to colour the button, space its image and
        /// draw its symbol.
        /// </summary>
        public virtual eDotNetBarStyle Style { get; set; }
        public eButtonColor ColorTable { get; set; }
        public eImagePosition ImagePosition { get => imagePosition; set { imagePosition = value; ApplyLayout(); } }
        public eButtonTextAlignment TextAlignment { get => textAlignment; set { textAlignment = value; ApplyLayout(); } }
        public int ImageTextSpacing { get; set; }
        public SubItemsCollection SubItems { get; }
        public int SubItemsExpandWidth { get; set; } = 14;
        public bool AutoExpandOnClick { get; set; }
        public string Symbol { get; set; } = "";
        public Color SymbolColor { get; set; } = Color.Empty;
        public float SymbolSize { get; set; }

        void ApplyLayout()
        {
            TextImageRelation = imagePosition == eImagePosition.Top ? TextImageRelation.ImageAboveText
                : imagePosition == eImagePosition.Bottom ? TextImageRelation.TextAboveImage
                : imagePosition == eImagePosition.Right ? TextImageRelation.TextBeforeImage : TextImageRelation.ImageBeforeText;
            TextAlign = textAlignment == eButtonTextAlignment.Left ? ContentAlignment.MiddleLeft
                : textAlignment == eButtonTextAlignment.Right ? ContentAlignment.MiddleRight : ContentAlignment.MiddleCenter;
            ImageAlign = imagePosition == eImagePosition.Top || imagePosition == eImagePosition.Bottom ? ContentAlignment.MiddleCenter : TextAlign;
        }

        protected override void OnMouseDown(MouseEventArgs e) { mouseX = e.X; base.OnMouseDown(e); }

        protected override void OnClick(EventArgs e)
        {
            if (SubItems.Count > 0 && (AutoExpandOnClick || mouseX >= Width - SubItemsExpandWidth))
            {
                if (menu == null) menu = new ContextMenuStrip();
                ItemView.Fill(menu.Items, SubItems, true);
                menu.Show(this, new Point(0, Height));
                return;
            }
            base.OnClick(e);
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            if (SubItems.Count == 0) return;
            int x = Width - SubItemsExpandWidth / 2 - 4, y = Height / 2 - 1;
            e.Graphics.FillPolygon(Enabled ? Brushes.Black : Brushes.Gray, new[] { new Point(x, y), new Point(x + 7, y), new Point(x + 3, y + 4) });
        }

        protected override void Dispose(bool disposing) { if (disposing) menu?.Dispose(); base.Dispose(disposing); }
    }

    /// <summary>A label; markup in its text is shown as plain text.</summary>
    public class LabelX : Label
    {
        StringAlignment lineAlignment = StringAlignment.Center;

        public ElementStyle BackgroundStyle { get; } = new ElementStyle();
        public StringAlignment TextLineAlignment { get => lineAlignment; set { lineAlignment = value; Invalidate(); } }

        protected override void OnPaintBackground(PaintEventArgs e)
        {
            base.OnPaintBackground(e);
            BackgroundStyle.PaintBackground(e.Graphics, ClientRectangle);
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            var a = (int)TextAlign;
            var flags = TextFormatFlags.WordBreak
                | ((a & 0x444) != 0 ? TextFormatFlags.Right : (a & 0x222) != 0 ? TextFormatFlags.HorizontalCenter : TextFormatFlags.Left)
                | (lineAlignment == StringAlignment.Near ? TextFormatFlags.Top : lineAlignment == StringAlignment.Far ? TextFormatFlags.Bottom : TextFormatFlags.VerticalCenter);
            TextRenderer.DrawText(e.Graphics, Markup.Strip(Text), Font, ClientRectangle, Enabled ? ForeColor : SystemColors.GrayText, flags);
        }
    }

    /// <summary>A panel painted with its Style: gradient back colours, a background image, a border and its text.</summary>
    public class PanelEx : Panel
    {
        public PanelEx() { SetStyle(ControlStyles.ResizeRedraw | ControlStyles.OptimizedDoubleBuffer, true); }

        public ItemStyle Style { get; } = new ItemStyle();
        public Color CanvasColor { get; set; } = Color.Empty;
        /// <summary>
        /// CanvasColor and ColorSchemeStyle are never read here, so they change nothing in how the
        /// panel is painted, unlike DotNetBar, where they take part in the panel's colouring.
        /// </summary>
        public eDotNetBarStyle ColorSchemeStyle { get; set; }

        protected override void OnPaint(PaintEventArgs e)
        {
            var s = Style;
            var r = ClientRectangle;
            if (r.Width <= 0 || r.Height <= 0) return;
            if (!s.BackColor1.Color.IsEmpty)
                using (var b = new System.Drawing.Drawing2D.LinearGradientBrush(r, s.BackColor1.Color, s.BackColor2.Color.IsEmpty ? s.BackColor1.Color : s.BackColor2.Color, s.GradientAngle))
                    e.Graphics.FillRectangle(b, r);
            if (s.BackgroundImage != null) e.Graphics.DrawImage(s.BackgroundImage, 0, r.Height - s.BackgroundImage.Height, s.BackgroundImage.Width, s.BackgroundImage.Height);
            if (Text.Length > 0)
                TextRenderer.DrawText(e.Graphics, Markup.Strip(Text), Font, r, s.ForeColor.Color.IsEmpty ? ForeColor : s.ForeColor.Color,
                    TextFormatFlags.VerticalCenter | (s.Alignment == StringAlignment.Center ? TextFormatFlags.HorizontalCenter : s.Alignment == StringAlignment.Far ? TextFormatFlags.Right : TextFormatFlags.Left));
            // Each non-zero border type other than DoubleLine becomes one solid line here, whereas
            // DotNetBar draws its other border kinds each in its own style.
            if (s.Border != 0)
            {
                var color = s.BorderColor.Color.IsEmpty ? SystemColors.ControlDark : s.BorderColor.Color;
                ControlPaint.DrawBorder(e.Graphics, r, color, ButtonBorderStyle.Solid);
                if (s.Border == eBorderType.DoubleLine) { r.Inflate(-2, -2); ControlPaint.DrawBorder(e.Graphics, r, color, ButtonBorderStyle.Solid); }
            }
            base.OnPaint(e);
        }
    }

    public class TaskDialogInfo
    {
        public TaskDialogInfo() { }
        public TaskDialogInfo(string title, eTaskDialogIcon icon, string header, string text, eTaskDialogButton buttons)
        {
            Title = title; DialogIcon = icon; Header = header; Text = text; DialogButtons = buttons;
        }
        public string Title { get; set; } = "";
        public eTaskDialogIcon DialogIcon { get; set; }
        public string Header { get; set; } = "";
        public string Text { get; set; } = "";
        public eTaskDialogButton DialogButtons { get; set; }
        /// <summary>Command buttons shown under the text; using one raises its Executed event.</summary>
        public Command[] Buttons { get; set; }
        public bool TopMost { get; set; }
    }

    /// <summary>Shows a TaskDialogInfo in a dialog box and returns the standard button chosen.</summary>
    public static class TaskDialog
    {
        public static eTaskDialogResult Show(TaskDialogInfo info) => Show(null, info);

        public static eTaskDialogResult Show(IWin32Window owner, TaskDialogInfo info)
        {
            var result = eTaskDialogResult.None;
            using (var form = new Form
            {
                Text = Markup.Strip(info.Title), FormBorderStyle = FormBorderStyle.FixedDialog, MinimizeBox = false, MaximizeBox = false,
                ShowInTaskbar = false, TopMost = info.TopMost, AutoSize = true, AutoSizeMode = AutoSizeMode.GrowAndShrink,
                StartPosition = owner == null ? FormStartPosition.CenterScreen : FormStartPosition.CenterParent,
            })
            {
                var body = new FlowLayoutPanel { FlowDirection = FlowDirection.TopDown, WrapContents = false, AutoSize = true, Padding = new Padding(12), Dock = DockStyle.Fill };
                var max = new Size(460, 0);
                var header = new Label { Text = Markup.Strip(info.Header), AutoSize = true, MaximumSize = max, Font = new Font(form.Font.FontFamily, 11f, FontStyle.Bold), ForeColor = Color.Navy };
                if (info.DialogIcon == eTaskDialogIcon.None) body.Controls.Add(header);
                else
                {
                    var top = new FlowLayoutPanel { AutoSize = true, WrapContents = false, Margin = Padding.Empty };
                    // Any DialogIcon other than None shows the system error icon here, whereas
                    // DotNetBar's TaskDialog shows the icon that DialogIcon names.
                    top.Controls.Add(new PictureBox { Image = SystemIcons.Error.ToBitmap(), Size = new Size(32, 32) });
                    header.Anchor = AnchorStyles.Left;
                    top.Controls.Add(header);
                    body.Controls.Add(top);
                }
                body.Controls.Add(new Label { Text = Markup.Strip(info.Text), AutoSize = true, MaximumSize = max, Margin = new Padding(3, 8, 3, 8) });
                foreach (var command in info.Buttons ?? new Command[0])
                {
                    var b = new Button { Text = Markup.Strip(command.Text), Image = command.Image, TextImageRelation = TextImageRelation.ImageBeforeText, TextAlign = ContentAlignment.MiddleLeft,
                                         ImageAlign = ContentAlignment.MiddleLeft, AutoSize = true, MaximumSize = max, MinimumSize = new Size(460, 0), FlatStyle = FlatStyle.Flat };
                    b.FlatAppearance.BorderSize = 0;
                    b.Click += (s, e) => command.Execute();
                    body.Controls.Add(b);
                }
                var row = new FlowLayoutPanel { FlowDirection = FlowDirection.RightToLeft, AutoSize = true, MinimumSize = new Size(460, 0) };
                foreach (eTaskDialogButton flag in new[] { eTaskDialogButton.Close, eTaskDialogButton.Cancel, eTaskDialogButton.Retry, eTaskDialogButton.No, eTaskDialogButton.Yes, eTaskDialogButton.Ok })
                {
                    if ((info.DialogButtons & flag) == 0) continue;
                    var b = new Button { Text = flag.ToString(), Width = 80 };
                    b.Click += (s, e) => { result = (eTaskDialogResult)flag; form.Close(); };
                    row.Controls.Add(b);
                    if (form.AcceptButton == null) form.AcceptButton = b;
                }
                body.Controls.Add(row);
                form.Controls.Add(body);
                form.ShowDialog(owner);
            }
            return result;
        }
    }
}

namespace DevComponents.DotNetBar.Controls
{
    /// <summary>A check box; CheckBoxStyle RadioButton makes it a radio button among the radio CheckBoxX of its container; markup in its text is shown as plain text.</summary>
    public class CheckBoxX : CheckBox
    {
        eCheckBoxStyle style;

        public ElementStyle BackgroundStyle { get; } = new ElementStyle();
        /// <summary>
        /// Style is only stored, and OnPaint never paints BackgroundStyle, unlike LabelX above; in
        /// DotNetBar both shape how the check box looks.
        /// </summary>
        public eDotNetBarStyle Style { get; set; }
        public object CheckValueChecked { get; set; } = "Y";
        public object CheckValueUnchecked { get; set; } = "N";

        public eCheckBoxStyle CheckBoxStyle
        {
            get => style;
            set { style = value; AutoCheck = value != eCheckBoxStyle.RadioButton; Invalidate(); }
        }

        /// <summary>CheckValueChecked while checked, else CheckValueUnchecked; setting it checks the box when it equals CheckValueChecked.</summary>
        public object CheckValue
        {
            get => Checked ? CheckValueChecked : CheckValueUnchecked;
            set => Checked = Equals(value, CheckValueChecked) || (value != null && CheckValueChecked != null && value.ToString() == CheckValueChecked.ToString());
        }

        bool IsRadio => style == eCheckBoxStyle.RadioButton;

        protected override void OnClick(EventArgs e)
        {
            if (IsRadio) Checked = true;
            base.OnClick(e);
        }

        protected override void OnCheckedChanged(EventArgs e)
        {
            if (IsRadio && Checked && Parent != null)
                foreach (Control c in Parent.Controls)
                    if (c != this && c is CheckBoxX other && other.IsRadio) other.Checked = false;
            base.OnCheckedChanged(e);
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaintBackground(e);
            var box = new Rectangle(0, (Height - 13) / 2, 13, 13);
            var state = (Checked ? ButtonState.Checked : ButtonState.Normal) | (Enabled ? 0 : ButtonState.Inactive);
            if (IsRadio) ControlPaint.DrawRadioButton(e.Graphics, box, state); else ControlPaint.DrawCheckBox(e.Graphics, box, state);
            TextRenderer.DrawText(e.Graphics, Markup.Strip(Text), Font, new Rectangle(17, 0, Width - 17, Height), Enabled ? ForeColor : SystemColors.GrayText,
                TextFormatFlags.VerticalCenter | TextFormatFlags.Left | TextFormatFlags.WordBreak);
            if (Focused && ShowFocusCues) ControlPaint.DrawFocusRectangle(e.Graphics, new Rectangle(16, 1, Width - 17, Height - 2));
        }
    }

    /// <summary>A text box that shows WatermarkText (markup as plain text) in grey while it is empty.</summary>
    public class TextBoxX : TextBox
    {
        string watermark = "";

        /// <summary>
        /// Border is only stored and no border is drawn from it, while DotNetBar's TextBoxX paints
        /// its border from this style.
        /// </summary>
        public ElementStyle Border { get; } = new ElementStyle();
        public eWatermarkBehavior WatermarkBehavior { get; set; }
        public string WatermarkText { get => watermark; set { watermark = value ?? ""; Invalidate(); } }

        protected override void WndProc(ref Message m)
        {
            base.WndProc(ref m);
            if (m.Msg == 0x000F && watermark.Length > 0 && TextLength == 0 && (WatermarkBehavior == eWatermarkBehavior.HideNonEmpty || !Focused))
                using (var g = CreateGraphics())
                    TextRenderer.DrawText(g, Markup.Strip(watermark), Font, ClientRectangle, SystemColors.GrayText, BackColor, (Multiline ? TextFormatFlags.WordBreak : 0) |
                        (TextAlign == HorizontalAlignment.Right ? TextFormatFlags.Right : TextAlign == HorizontalAlignment.Center ? TextFormatFlags.HorizontalCenter : TextFormatFlags.Left));
        }

        protected override void OnTextChanged(EventArgs e) { base.OnTextChanged(e); Invalidate(); }
        protected override void OnGotFocus(EventArgs e) { base.OnGotFocus(e); Invalidate(); }
        protected override void OnLostFocus(EventArgs e) { base.OnLostFocus(e); Invalidate(); }
    }

    /// <summary>A combo box that, owner-drawn, shows ComboItems with their image, colours and font, and WatermarkText when nothing is chosen.</summary>
    public class ComboBoxEx : ComboBox
    {
        string watermark = "";

        public ImageList Images { get; set; }
        /// <summary>
        /// Style is only stored and never read here, while DotNetBar uses it to style the combo
        /// box.
        /// </summary>
        public eDotNetBarStyle Style { get; set; }
        public string WatermarkText { get => watermark; set { watermark = value ?? ""; Invalidate(); } }

        protected override void OnDrawItem(DrawItemEventArgs e)
        {
            e.DrawBackground();
            var r = e.Bounds;
            if (e.Index < 0 || e.Index >= Items.Count)
            {
                TextRenderer.DrawText(e.Graphics, watermark, Font, r, SystemColors.GrayText, TextFormatFlags.VerticalCenter | TextFormatFlags.Left);
                return;
            }
            var item = Items[e.Index];
            var ci = item as Editors.ComboItem;
            var image = ci?.Image;
            if (image == null && ci != null && Images != null && ci.ImageIndex >= 0 && ci.ImageIndex < Images.Images.Count) image = Images.Images[ci.ImageIndex];
            if (image != null)
            {
                int h = Math.Min(image.Height, r.Height), w = image.Width * h / Math.Max(1, image.Height);
                e.Graphics.DrawImage(image, r.X + 1, r.Y + (r.Height - h) / 2, w, h);
                r = new Rectangle(r.X + w + 4, r.Y, r.Width - w - 4, r.Height);
            }
            var selected = (e.State & DrawItemState.Selected) != 0;
            var fore = !selected && ci != null && !ci.ForeColor.IsEmpty ? ci.ForeColor : e.ForeColor;
            if (!selected && ci != null && !ci.BackColor.IsEmpty) using (var b = new SolidBrush(ci.BackColor)) e.Graphics.FillRectangle(b, r);
            var font = ci != null && !string.IsNullOrEmpty(ci.FontName) ? new Font(ci.FontName, ci.FontSize > 0 ? ci.FontSize : Font.Size, ci.FontStyle) : null;
            TextRenderer.DrawText(e.Graphics, GetItemText(item), font ?? Font, r, fore, TextFormatFlags.VerticalCenter | TextFormatFlags.NoPrefix
                | (ci?.TextAlignment == StringAlignment.Far ? TextFormatFlags.Right : ci?.TextAlignment == StringAlignment.Center ? TextFormatFlags.HorizontalCenter : TextFormatFlags.Left));
            font?.Dispose();
            e.DrawFocusRectangle();
        }
    }
}
