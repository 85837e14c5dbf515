/*
 * Draws a side bar button in its full form, with the item image and text placed according to the
 * bar's text-image relation and alignments. LayoutButton computes the text and image rectangles,
 * the constructor stores them, and Draw paints the background, image, text and focus inside them.
 * The static helpers also paint a dragged button at opacity 180.
 */
using System.Drawing;
using System.Windows.Forms;
using System.Drawing.Drawing2D;

namespace DorteRix.Controls.Bars
{
    internal class SideBarButtonExpanded : SideBarButton
    {
        // Fields
        private Rectangle pTextBounds;
        private Rectangle pImageBounds;

        // Methods
        #region Constructor
        public SideBarButtonExpanded(SideBar sideBar, SideBarItem item, Rectangle bounds, Rectangle textBounds, Rectangle imageBounds, ControlSurfaceItemColor foreColor, ControlSurfaceItemColor backColor) : base(sideBar, item, bounds, foreColor, backColor)
        {
            pTextBounds = textBounds;
            pImageBounds = imageBounds;
        }
        #endregion Constructor

        #region Public Methods
        public override void Draw(Point mouseLocation, Rectangle clipRectangle, Graphics graphics)
        {
            SideBar sideBar = this.Bar as SideBar;

            // All painting is skipped when the graphics clip does not reach the button; after
            // that, the image and the text are each drawn only where the clip rectangle touches
            // their own rectangle.
            if (graphics.ClipBounds.IntersectsWith(this.Bounds))
            {
                graphics.SmoothingMode = SmoothingMode.None;
                sideBar.SideBarVisualiser.PaintButtonBackground(sideBar, graphics, this.Bounds, this.BackColor);

                if (clipRectangle.IntersectsWith(pImageBounds))
                {
                    DrawImage(graphics, clipRectangle, pImageBounds, (SideBarItem)this.Item, 255);
                }

                // Text is drawn only when it is non-empty and DrawingUtilities.Visible accepts its
                // rectangle.
                if ((this.CommandItem.Text != "") && clipRectangle.IntersectsWith(pTextBounds) && DrawingUtilities.Visible(pTextBounds))
                {
                    Brush brush = null;

                    // Disabled items use the shared system gray-text brush, which must not be
                    // disposed; only the brush created here for enabled items is disposed after
                    // drawing.
                    if (!this.Item.Enabled)
                    {
                        brush = SystemBrushes.GrayText;
                    }
                    else
                    {
                        brush = new SolidBrush(this.ForeColor.CurrentColor);
                    }
                    DrawText(graphics, brush, pTextBounds, sideBar, (SideBarItem)this.Item);
                    if (this.Item.Enabled)
                        brush.Dispose();
                }

                // The focus rectangle outlines the text area, not the whole button.
                if ((sideBar.ShowFocus && this.Focused) || (sideBar.IsDesignMode && Item.DesignTimeSelected))
                {
                    ControlPaint.DrawFocusRectangle(graphics, pTextBounds);
                }
            }
        }

        public static void DrawDragButton(Graphics graphics, Rectangle clipRectangle, SideBarItem item, Rectangle textBounds, Rectangle imageBounds)
        {
            SideBar sideBar;
            Brush brush;

            sideBar = (SideBar)item.Parent;
            brush = new SolidBrush(Color.FromArgb(180, item.ButtonForeColor));
            DrawText(graphics, brush, textBounds, sideBar, item);

            DrawImage(graphics, clipRectangle, imageBounds, item, 180);
        }

        public static void DrawImage(Graphics graphics, Rectangle clipRectangle, Rectangle imageBounds, SideBarItem item, int opacity)
        {
            if (item.ItemImage != null)
            {
                if (item.Enabled)
                {
                    DrawingUtilities.DrawTransparentImage(opacity, imageBounds, graphics, imageBounds, item.ItemImage);
                }
                else
                {
                    DrawingUtilities.DrawDisabledImage(opacity, clipRectangle, graphics, imageBounds, item.ItemImage);
                }
            }
        }

        public static void DrawText(Graphics graphics, Brush brush, Rectangle textBounds, SideBar sideBar, SideBarItem item)
        {
            StringFormat drawFormat;

            // Starts from the typographic format, trims with an ellipsis and forbids wrapping, so
            // long text stays on one line and ends in an ellipsis inside textBounds.
            drawFormat = new StringFormat(StringFormat.GenericTypographic);
            drawFormat.Trimming = StringTrimming.EllipsisCharacter;
            drawFormat.FormatFlags = StringFormatFlags.NoWrap;

            graphics.DrawString(item.Text, item.Font, brush, textBounds, drawFormat);
        }

        public override Cursor GetCursor(Point mouseLocation)
        {
            if (this.Bar.IsDesignMode)
                return (Cursors.Default);
            else
                return (Cursors.Hand);
        }

        public static void LayoutButton(Rectangle bounds, SideBar sideBar, SideBarItem item, out Rectangle textRectangle, out Rectangle imageRectangle)
        {
            int margin = 5;
            Size imageSize;
            Size textSize;
            Rectangle field;
            Rectangle layoutBounds;
            Rectangle imageBounds;

            textRectangle = Rectangle.Empty;
            imageRectangle = Rectangle.Empty;

            imageBounds = Rectangle.Empty;

            // Removes a 5-pixel margin from each side: bounds (0, 0, 200, 40) give the field (5,
            // 5, 190, 30), which is then split between the image and the text.
            field = new Rectangle(bounds.Left + margin, bounds.Top + margin, bounds.Width - margin * 2, bounds.Height - margin * 2);

            if (item.ItemImage != null)
                imageSize = item.ItemImage.Size;
            else
                imageSize = Size.Empty;

            textSize = LayoutUtility.GetTextSize(item.Font, item.Text, sideBar);
            
            LayoutUtility.CalculateImageAndTextBounds(field, sideBar.TextImageRelation, sideBar.ImageAlign, imageSize, sideBar.TextAlign, textSize, margin, out layoutBounds, out imageBounds);

            // Empty text or a missing image leaves the matching rectangle as Rectangle.Empty.
            if (item.Text != "")
            {
                textRectangle = LayoutUtility.LayoutItem(sideBar.TextAlign, textSize, layoutBounds);
            }
            if (item.ItemImage != null)
            {
                imageRectangle = LayoutUtility.LayoutItem(sideBar.ImageAlign, item.ItemImage.Size, imageBounds);
            }
        }
        #endregion Methods
    }
}
