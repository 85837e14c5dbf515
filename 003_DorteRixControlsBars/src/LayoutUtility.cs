using System;
using System.Drawing;
using System.Windows.Forms;

namespace DorteRix.Controls.Bars
{
    /// <summary>
    /// Measures text and places text and images inside rectangles. Text is measured the way the
    /// bars draw it, with Graphics.DrawString and the typographic string format.
    /// </summary>
    internal class LayoutUtility
    {
        /// <summary>
        /// Used for measuring while a control has no window handle yet.
        /// </summary>
        private static Bitmap pMeasuringBitmap = new Bitmap(1, 1);

        private static Graphics CreateMeasuringGraphics(Control control)
        {
            if (control != null && control.IsHandleCreated)
                return control.CreateGraphics();
            return Graphics.FromImage(pMeasuringBitmap);
        }

        /// <summary>
        /// The height of the text of a button of the given width. The text gets the width left
        /// after the margins and, when image and text sit side by side, after the image. Without
        /// wrapText the text stays on one line.
        /// </summary>
        public static int CalculateTextHeight(Control control, TextImageRelation textImageRelation, bool wrapText, int width, int margin, Font font, Size imageSize, string text)
        {
            if (string.IsNullOrEmpty(text))
                return 0;

            if (!wrapText)
                return GetTextSize(font, text, control).Height;

            int textWidth = width - 2 * margin;
            if ((textImageRelation == TextImageRelation.ImageBeforeText) || (textImageRelation == TextImageRelation.TextBeforeImage))
            {
                if (imageSize.Width > 0)
                    textWidth -= imageSize.Width + margin;
            }
            return GetTextHeight(font, textWidth, text, control);
        }

        /// <summary>
        /// The height of the text when wrapped to the given width.
        /// </summary>
        public static int GetTextHeight(Font font, int width, string text, Control control)
        {
            if (string.IsNullOrEmpty(text))
                return 0;

            using (Graphics graphics = CreateMeasuringGraphics(control))
            {
                SizeF size = graphics.MeasureString(text, font, Math.Max(width, 1), StringFormat.GenericTypographic);
                return (int)Math.Ceiling(size.Height);
            }
        }

        /// <summary>
        /// The size of the text on one line; Size.Empty for no text.
        /// </summary>
        public static Size GetTextSize(Font font, string text, Control control)
        {
            if (string.IsNullOrEmpty(text))
                return Size.Empty;

            using (Graphics graphics = CreateMeasuringGraphics(control))
            using (StringFormat format = new StringFormat(StringFormat.GenericTypographic))
            {
                format.FormatFlags |= StringFormatFlags.NoWrap | StringFormatFlags.MeasureTrailingSpaces;
                return Size.Ceiling(graphics.MeasureString(text, font, new PointF(0, 0), format));
            }
        }

        /// <summary>
        /// Splits field into the area of the image and the area of the text, as textImageRelation
        /// says, with margin between them. Overlay gives both the whole field; a missing image or
        /// text leaves the whole field to the other.
        /// </summary>
        public static void CalculateImageAndTextBounds(Rectangle field, TextImageRelation textImageRelation, ContentAlignment imageAlign, Size imageSize, ContentAlignment textAlign, Size textSize, int margin, out Rectangle textArea, out Rectangle imageArea)
        {
            textArea = field;
            imageArea = field;

            if (imageSize.IsEmpty || textSize.IsEmpty)
                return;

            switch (textImageRelation)
            {
                case TextImageRelation.ImageBeforeText:
                    imageArea = new Rectangle(field.Left, field.Top, imageSize.Width, field.Height);
                    textArea = new Rectangle(imageArea.Right + margin, field.Top, Math.Max(field.Right - imageArea.Right - margin, 0), field.Height);
                    break;

                case TextImageRelation.TextBeforeImage:
                    imageArea = new Rectangle(field.Right - imageSize.Width, field.Top, imageSize.Width, field.Height);
                    textArea = new Rectangle(field.Left, field.Top, Math.Max(imageArea.Left - margin - field.Left, 0), field.Height);
                    break;

                case TextImageRelation.ImageAboveText:
                    imageArea = new Rectangle(field.Left, field.Top, field.Width, imageSize.Height);
                    textArea = new Rectangle(field.Left, imageArea.Bottom + margin, field.Width, Math.Max(field.Bottom - imageArea.Bottom - margin, 0));
                    break;

                case TextImageRelation.TextAboveImage:
                    imageArea = new Rectangle(field.Left, field.Bottom - imageSize.Height, field.Width, imageSize.Height);
                    textArea = new Rectangle(field.Left, field.Top, field.Width, Math.Max(imageArea.Top - margin - field.Top, 0));
                    break;
            }
        }

        /// <summary>
        /// Places a rectangle of the given size inside bounds as alignment says, cut to bounds
        /// when it is larger.
        /// </summary>
        public static Rectangle LayoutItem(ContentAlignment alignment, Size size, Rectangle bounds)
        {
            int width = Math.Min(size.Width, bounds.Width);
            int height = Math.Min(size.Height, bounds.Height);
            int x = bounds.Left;
            int y = bounds.Top;

            switch (alignment)
            {
                case ContentAlignment.TopCenter:
                case ContentAlignment.MiddleCenter:
                case ContentAlignment.BottomCenter:
                    x = bounds.Left + (bounds.Width - width) / 2;
                    break;
                case ContentAlignment.TopRight:
                case ContentAlignment.MiddleRight:
                case ContentAlignment.BottomRight:
                    x = bounds.Right - width;
                    break;
            }

            switch (alignment)
            {
                case ContentAlignment.MiddleLeft:
                case ContentAlignment.MiddleCenter:
                case ContentAlignment.MiddleRight:
                    y = bounds.Top + (bounds.Height - height) / 2;
                    break;
                case ContentAlignment.BottomLeft:
                case ContentAlignment.BottomCenter:
                case ContentAlignment.BottomRight:
                    y = bounds.Bottom - height;
                    break;
            }

            return new Rectangle(x, y, width, height);
        }

        public static double Distance(Point start, Point end)
        {
            int dx = end.X - start.X;
            int dy = end.Y - start.Y;
            return Math.Sqrt(dx * dx + dy * dy);
        }
    }
}
