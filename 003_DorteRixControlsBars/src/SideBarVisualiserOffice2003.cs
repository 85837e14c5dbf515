/*
 * Paints the side bar style built on GetOutlook2003Brush: vertical gradients from white to the bar
 * or button colour, black borders and separators, and black chevron and arrow glyphs drawn through
 * DrawingUtilities. Buttons flip the gradient for states other than Normal and Hot. The
 * expand/collapse button takes its top colour's alpha from CurrentOpacity. Every gradient brush
 * made here is disposed after its fill.
 */
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

namespace DorteRix.Controls.Bars
{
    internal class SideBarVisualiserOffice2003 : ISideBarVisualiser
    {
        public SideBarVisualiserOffice2003()
            : base()
        {
        }

        public System.Drawing.Color GetFooterBackColor(SideBar sideBar)
        {
            // The footer is the bar colour, the same colour its gradient ends in.
            return sideBar.Color;
        }

        public void PaintBorder(SideBar sideBar, 
                                System.Drawing.Graphics graphics,
                                System.Drawing.Rectangle bounds)
        {
            // DrawRectangle covers Width + 1 by Height + 1 pixels, so this outline runs one pixel
            // past the right and bottom of bounds.
            graphics.DrawRectangle(System.Drawing.Pens.Black, bounds);
        }

        public void PaintButtonBackground(SideBar sideBar,
                                          System.Drawing.Graphics graphics,
                                          System.Drawing.Rectangle bounds,
                                          ControlSurfaceItemColor color)
        {
            System.Drawing.Brush brush = null;
            // Normal and Hot run from white at the top to CurrentColor at the bottom. Every other
            // state, such as Pressed or Checked, uses the inverse brush, which puts CurrentColor
            // at the top and white at the bottom.
            if (color.State == ControlSurfaceState.Normal || color.State == ControlSurfaceState.Hot)
            {
                brush = PredefinedBrushes.GetOutlook2003Brush(System.Drawing.Color.White, 
                                                              color.CurrentColor,
                                                              bounds, false);
            }
            else
            {
                brush = PredefinedBrushes.GetOutlook2003Brush(System.Drawing.Color.White,
                                                              color.CurrentColor,
                                                              bounds, true);
            }

            graphics.FillRectangle(brush, bounds);
            brush.Dispose();
        }

        public void PaintExpandCollapseButton(SideBar sideBar,
                                              System.Drawing.Graphics graphics, 
                                              System.Drawing.Rectangle bounds,
                                              ControlSurfaceItemColor color, 
                                              Orientation orientation)
        {
            System.Drawing.Rectangle chev = bounds;
            chev = new System.Drawing.Rectangle(bounds.Left + 5,
                                                bounds.Top + 6,
                                                bounds.Width - 12,
                                                bounds.Height - 12);

            // Nothing is filled while the opacity is zero; the chevron is still drawn.
            if (color.CurrentOpacity > 0)
            {
                graphics.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.None;

                System.Drawing.Color back = color.CurrentColor;
                // The white start colour takes CurrentOpacity as its alpha, so the top goes from
                // clear to solid white as opacity rises; Color.FromArgb throws unless that value
                // is between 0 and 255.
                System.Drawing.Brush brush =
                    PredefinedBrushes.GetOutlook2003Brush(System.Drawing.Color.FromArgb(color.CurrentOpacity,
                                                                                        System.Drawing.Color.White),
                                                          back, 
                                                          bounds, 
                                                          false);

                graphics.FillRectangle(brush, bounds);
                brush.Dispose();
            }

            DrawingUtilities.DrawChevron(graphics, chev, System.Drawing.Color.Black, orientation);
        }

        public void PaintFooter(SideBar sideBar, System.Drawing.Graphics graphics)
        {
            // The footer shades from white to the bar colour, with a black rule along its top
            // edge.
            System.Drawing.Brush brush =
                PredefinedBrushes.GetOutlook2003Brush(System.Drawing.Color.White, 
                                                      sideBar.Color,
                                                      sideBar.FooterBounds, 
                                                      false);

            graphics.FillRectangle(brush, sideBar.FooterBounds);

            graphics.DrawLine(System.Drawing.Pens.Black,
                              new System.Drawing.Point(sideBar.FooterBounds.Left,
                                                       sideBar.FooterBounds.Top),
                              new System.Drawing.Point(sideBar.FooterBounds.Right,
                                                       sideBar.FooterBounds.Top));
            brush.Dispose();
        }

        public void PaintHeader(SideBar sideBar, System.Drawing.Graphics graphics)
        {
            // Width - 1 and Height - 1 keep the outline inside TitleBounds, since DrawRectangle
            // adds a pixel each way; e.g. a 200x30 title gets an outline over columns 0 to 199 and
            // rows 0 to 29.
            System.Drawing.Rectangle border = new System.Drawing.Rectangle(sideBar.TitleBounds.Left,
                                                                           sideBar.TitleBounds.Top,
                                                                           sideBar.TitleBounds.Width - 1,
                                                                           sideBar.TitleBounds.Height - 1);

            System.Drawing.Brush brush = 
                PredefinedBrushes.GetOutlook2003Brush(System.Drawing.Color.White,
                                                      sideBar.Color, sideBar.TitleBounds, 
                                                      false);

            // The gradient fill covers all of TitleBounds, and the outline is drawn over it
            // afterwards.
            graphics.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.None;
            graphics.FillRectangle(brush, sideBar.TitleBounds);
            graphics.DrawRectangle(System.Drawing.Pens.Black, border);

            // Text is shown only when the bar is expanded and an item is selected, on one line
            // with an ellipsis, aligned by TitleTextAlign.
            if (!sideBar.Collapsed && sideBar.SelectedItem != null)
            {
                System.Drawing.Brush foreBrush = new System.Drawing.SolidBrush(sideBar.TitleForeColor);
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

            // As in the flat style, the 6x6 right-pointing chevron sits 7 pixels in and 10 down.
            // The arrowhead takes the lower half of the bounds, rounded down for odd heights.
            System.Drawing.Rectangle chev =
                new System.Drawing.Rectangle(bounds.Left + 7, bounds.Top + 10, 6, 6);

            System.Drawing.Rectangle arrowBounds =
                new System.Drawing.Rectangle(bounds.Left, (bounds.Height/2) + bounds.Top, 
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
            // Separators are plain black lines whatever the bar colour.
            graphics.DrawLine(System.Drawing.Pens.Black, start, end);
        }
    }
}
