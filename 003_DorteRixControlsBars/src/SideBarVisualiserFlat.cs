/*
 * Paints the flat side bar style with solid fills from the bar's colours and single-pixel white
 * and black lines for borders and bevels. Chevron and arrow glyphs are drawn in black through
 * DrawingUtilities. Each method draws on the Graphics and bounds the caller passes, and takes its
 * colours and layout rectangles from the SideBar.
 */
using System.Drawing.Drawing2D;
using System.Windows.Forms;

namespace DorteRix.Controls.Bars
{
    internal class SideBarVisualiserFlat : ISideBarVisualiser
    {
        public SideBarVisualiserFlat()
            : base()
        {
        }

        /// <summary>
        /// Unlike the gradient styles, this style uses ButtonBackColor for the footer rather than
        /// the bar colour.
        /// </summary>
        public System.Drawing.Color GetFooterBackColor(SideBar sideBar)
        {
            return sideBar.ButtonBackColor;
        }

        public void PaintBorder(SideBar sideBar, 
                                System.Drawing.Graphics graphics,
                                System.Drawing.Rectangle bounds)
        {
            // White on the bottom and right with black on the left and top gives a sunken edge.
            // Right and Bottom lie one pixel past the rectangle's last column and row, so those
            // two lines fall just outside it.
            graphics.DrawLine(System.Drawing.Pens.White, 
                              bounds.Left, bounds.Bottom, 
                              bounds.Right, bounds.Bottom);
            graphics.DrawLine(System.Drawing.Pens.White, 
                              bounds.Right, bounds.Bottom,
                              bounds.Right, bounds.Top);

            graphics.DrawLine(System.Drawing.Pens.Black, 
                              bounds.Left, bounds.Bottom,
                              bounds.Left, bounds.Top);
            graphics.DrawLine(System.Drawing.Pens.Black, 
                              bounds.Left, bounds.Top, 
                              bounds.Right, bounds.Top);
        }

        public void PaintButtonBackground(SideBar sideBar, 
                                          System.Drawing.Graphics graphics,
                                          System.Drawing.Rectangle bounds,
                                          ControlSurfaceItemColor color)
        {
            System.Drawing.Brush brush = null;
            // Every state gets a solid fill in CurrentColor; only the bevel below depends on
            // state.
            brush = new System.Drawing.SolidBrush(color.CurrentColor);
            graphics.FillRectangle(brush, bounds);

            // The pens are semi-transparent (alpha 175 white and 125 black), so the bevel tints
            // the fill instead of covering it.
            System.Drawing.Pen lighterPen = 
                    new System.Drawing.Pen(System.Drawing.Color.FromArgb(175, System.Drawing.Color.White));
            System.Drawing.Pen darkerPen = 
                    new System.Drawing.Pen(System.Drawing.Color.FromArgb(125, System.Drawing.Color.Black));

            // Pressed and Checked get an inset bevel inside the button, light along the bottom and
            // right and dark along the left and top; other states keep the plain fill.
            if (color.State == ControlSurfaceState.Pressed || color.State == ControlSurfaceState.Checked)
            {
                graphics.DrawLine(lighterPen, 
                                  bounds.Left + 1, bounds.Bottom - 1, 
                                  bounds.Right - 1, bounds.Bottom - 1);
                graphics.DrawLine(lighterPen, 
                                  bounds.Right - 1, bounds.Bottom - 2, 
                                  bounds.Right - 1, bounds.Top + 1);

                graphics.DrawLine(darkerPen, 
                                  bounds.Left, bounds.Bottom - 1, 
                                  bounds.Left, bounds.Top);
                graphics.DrawLine(darkerPen, 
                                  bounds.Left + 1, bounds.Top, 
                                  bounds.Right - 1, bounds.Top);
            }

            brush.Dispose();
            lighterPen.Dispose();
            darkerPen.Dispose();
        }

        public void PaintExpandCollapseButton(SideBar sideBar,
                                              System.Drawing.Graphics graphics,
                                              System.Drawing.Rectangle bounds,
                                              ControlSurfaceItemColor color, 
                                              Orientation orientation)
        {
            System.Drawing.Rectangle chev = bounds;
            // The chevron sits 5 pixels from the left and 6 from the top and is 12 pixels smaller
            // each way; e.g. 24x24 bounds give a 12x12 chevron at (5,6), leaving 7 pixels on the
            // right.
            chev = new System.Drawing.Rectangle(bounds.Left + 5,
                                                bounds.Top + 6,
                                                bounds.Width - 12,
                                                bounds.Height - 12);

            // A zero opacity leaves the background unpainted; the chevron is drawn in every case.
            if (color.CurrentOpacity > 0)
            {
                System.Drawing.Brush brush = new System.Drawing.SolidBrush(color.CurrentColor);
                graphics.FillRectangle(brush, bounds);
                brush.Dispose();
            }

            DrawingUtilities.DrawChevron(graphics, chev, System.Drawing.Color.Black, orientation);
        }

        public void PaintFooter(SideBar sideBar, System.Drawing.Graphics graphics)
        {
            System.Drawing.Brush brush = new System.Drawing.SolidBrush(sideBar.ButtonBackColor);
            graphics.FillRectangle(brush, sideBar.FooterBounds);
            brush.Dispose();
        }

        public void PaintHeader(SideBar sideBar, System.Drawing.Graphics graphics)
        {
            // When expanded, the fill stops two rows short: TitleBounds with top 0 and height 30
            // fills rows 1 to 28, and the white line below takes row 29. When collapsed, it fills
            // through row 29 with no line.
            int selectedOffset = sideBar.Collapsed ? 1 : 2;
            System.Drawing.Rectangle headerBounds = 
                new System.Drawing.Rectangle(
                                sideBar.TitleBounds.Left + 1, 
                                sideBar.TitleBounds.Top + 1,
                                sideBar.TitleBounds.Width - 2, 
                                sideBar.TitleBounds.Height - selectedOffset);

            System.Drawing.Brush brush = new System.Drawing.SolidBrush(sideBar.Color);

            graphics.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.None;
            graphics.FillRectangle(brush, headerBounds);

            if (!sideBar.Collapsed)
            {
                graphics.DrawLine(System.Drawing.Pens.White, 
                                  sideBar.TitleBounds.Left + 1,
                                  sideBar.TitleBounds.Bottom - 1,
                                  sideBar.TitleBounds.Right - 1, 
                                  sideBar.TitleBounds.Bottom - 1);
            }

            // The title text is drawn only when the bar is expanded and an item is selected, kept
            // to one line and trimmed with an ellipsis inside TitleTextBounds.
            if (!sideBar.Collapsed && sideBar.SelectedItem != null)
            {
                System.Drawing.Brush foreBrush = new System.Drawing.SolidBrush(sideBar.TitleForeColor);
                // Copying GenericTypographic keeps the alignment, trimming and flag changes local
                // to this format.
                System.Drawing.StringFormat format =
                    new System.Drawing.StringFormat(System.Drawing.StringFormat.GenericTypographic);

                format.Alignment = 
                        ConversionUtilities.StringAlignmentFromHorizontalAlignment(sideBar.TitleTextAlign);
                format.Trimming = System.Drawing.StringTrimming.EllipsisCharacter;
                format.FormatFlags = System.Drawing.StringFormatFlags.NoWrap;
                graphics.DrawString(sideBar.SelectedItem.Text, 
                                    sideBar.TitleFont, 
                                    foreBrush, 
                                    sideBar.TitleTextBounds,
                                    format);

                foreBrush.Dispose();
            }

            brush.Dispose();
        }

        public void PaintMenuButtonGlyph(SideBar sideBar,
                                         System.Drawing.Graphics graphics, 
                                         System.Drawing.Rectangle bounds)
        {
            graphics.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.AntiAlias;

            // The chevron is a fixed 6x6 square, 7 pixels in and 10 down, pointing right; the
            // arrowhead fills the lower half of the bounds.
            System.Drawing.Rectangle chev =
                new System.Drawing.Rectangle(
                                bounds.Left + 7, 
                                bounds.Top + 10, 
                                6, 6);

            // Integer halving drops a row for odd heights: bounds with top 0 and height 21 give an
            // arrow area that starts at 10 and is 10 tall.
            System.Drawing.Rectangle arrowBounds =
                new System.Drawing.Rectangle(
                                bounds.Left, 
                                (bounds.Height/2) + bounds.Top, 
                                bounds.Width, bounds.Height/2);
                
            DrawingUtilities.DrawChevron(graphics, chev, System.Drawing.Color.Black, Orientation.Right);
            DrawingUtilities.DrawArrowHead(graphics, arrowBounds, System.Drawing.Color.Black,
                                           Position.Bottom, System.Drawing.Size.Empty);
        }

        public void PaintSeparator(SideBar sideBar, 
                                   System.Drawing.Graphics graphics,
                                   System.Drawing.Point start, 
                                   System.Drawing.Point end)
        {
            // The separator uses ButtonBackColor, matching the footer in this style.
            graphics.DrawLine(new System.Drawing.Pen(sideBar.ButtonBackColor), start, end);
        }
    }
}
