/*
 * Paints the side bar style built on GetOutlook2007Brush, whose hard colour step at 36% gives
 * buttons and the footer a two-tone look. Borders, the footer rule and separators use the side
 * bar's BorderPen. The chevron and menu arrow take their colour from
 * ColorManagement.ModifyIntensity applied to the bar colour, rather than black. The header builds
 * its own gradient with a white inner highlight.
 */
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

namespace DorteRix.Controls.Bars
{
    internal class SideBarVisualiserOffice2007 : ISideBarVisualiser
    {
        public SideBarVisualiserOffice2007()
            : base()
        {
        }

        public System.Drawing.Color GetFooterBackColor(SideBar sideBar)
        {
            return sideBar.Color;
        }

        public void PaintBorder(SideBar sideBar, 
                                System.Drawing.Graphics graphics,
                                System.Drawing.Rectangle bounds)
        {
            // BorderPen belongs to the side bar and is not disposed here; as with any
            // DrawRectangle, the outline runs one pixel past the right and bottom of bounds.
            graphics.DrawRectangle(sideBar.BorderPen, bounds);
        }

        public void PaintButtonBackground(SideBar sideBar, 
                                          System.Drawing.Graphics graphics,
                                          System.Drawing.Rectangle bounds,
                                          ControlSurfaceItemColor color)
        {
            // Every button state gets the same white-to-CurrentColor brush, so only CurrentColor
            // tells states apart; the 2003 style inverts the gradient instead.
            System.Drawing.Brush brush =
                PredefinedBrushes.GetOutlook2007Brush(System.Drawing.Color.White, 
                                                      color.CurrentColor,
                                                      bounds);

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

            if (color.CurrentOpacity > 0)
            {
                graphics.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.None;

                System.Drawing.Color back = color.CurrentColor;
                // The gradient's white top takes CurrentOpacity as its alpha, which must be
                // between 0 and 255 for Color.FromArgb; zero opacity skips the fill entirely.
                System.Drawing.Brush brush =
                    PredefinedBrushes.GetOutlook2007Brush(System.Drawing.Color.FromArgb(color.CurrentOpacity,
                                                                                        System.Drawing.Color.White), 
                                                          back,
                                                          bounds);

                graphics.FillRectangle(brush, bounds);
                brush.Dispose();
            }

            // The chevron is drawn whatever the opacity, in the colour ModifyIntensity returns for
            // the bar colour and 0.5.
            System.Drawing.Color foreChev = ColorManagement.ModifyIntensity(sideBar.Color, 0.5f);
            DrawingUtilities.DrawChevron(graphics, chev, foreChev, orientation);
        }

        public void PaintFooter(SideBar sideBar, System.Drawing.Graphics graphics)
        {
            // White fades into the bar colour with the 2007 blend, then a BorderPen rule marks the
            // footer's top edge.
            System.Drawing.Brush brush =
                PredefinedBrushes.GetOutlook2007Brush(System.Drawing.Color.White, 
                                                      sideBar.Color,
                                                      sideBar.FooterBounds);

            graphics.FillRectangle(brush, sideBar.FooterBounds);

            graphics.DrawLine(sideBar.BorderPen,
                              new System.Drawing.Point(sideBar.FooterBounds.Left,
                                                       sideBar.FooterBounds.Top),
                              new System.Drawing.Point(sideBar.FooterBounds.Right,
                                                       sideBar.FooterBounds.Top));

            brush.Dispose();
        }

        public void PaintHeader(SideBar sideBar, System.Drawing.Graphics graphics)
        {
            System.Drawing.Rectangle border = new System.Drawing.Rectangle(sideBar.TitleBounds.Left,
                                                                            sideBar.TitleBounds.Top,
                                                                            sideBar.TitleBounds.Width - 1,
                                                                            sideBar.TitleBounds.Height - 1);

            // The header runs from white at the top to the bar colour at the bottom. Factor 0.25
            // at the top starts it a quarter of the way along, so a bar colour of (0,0,200) gives
            // a top row of about (191,191,241) and a bottom row of pure bar colour.
            System.Drawing.Drawing2D.LinearGradientBrush brush =
                                new System.Drawing.Drawing2D.LinearGradientBrush(sideBar.TitleBounds,
                                                                                 System.Drawing.Color.White,
                                                                                 sideBar.Color, 90f);

            System.Drawing.Drawing2D.Blend blend = new System.Drawing.Drawing2D.Blend();
            blend.Positions = new float[] { 0, 1 };
            blend.Factors = new float[] { 0.25f, 1 };
            brush.Blend = blend;

            graphics.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.None;
            graphics.FillRectangle(brush, sideBar.TitleBounds);
            //borders
            graphics.DrawRectangle(sideBar.BorderPen, border);
            // Two white lines one pixel inside the outline, down the left side and along the top,
            // give the header an inner highlight.
            graphics.DrawLine(System.Drawing.Pens.White,
                              new System.Drawing.Point(border.Left + 1, border.Bottom - 1),
                              new System.Drawing.Point(border.Left + 1, border.Top + 1));
            graphics.DrawLine(System.Drawing.Pens.White,
                              new System.Drawing.Point(border.Left + 1, border.Top + 1),
                              new System.Drawing.Point(border.Right - 1, border.Top + 1));

            // Title text is drawn only when the bar is expanded and an item is selected, kept to
            // one line with an ellipsis.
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
        }

        public void PaintMenuButtonGlyph(SideBar sideBar,
                                       System.Drawing.Graphics graphics,
                                       System.Drawing.Rectangle bounds)
        {
            // Only an arrowhead is drawn, over the full bounds and without a chevron, in the same
            // derived colour as the expand/collapse chevron.
            System.Drawing.Color color = ColorManagement.ModifyIntensity(sideBar.Color, 0.5f);

            graphics.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.AntiAlias;
            DrawingUtilities.DrawArrowHead(graphics, bounds, color, Position.Bottom, System.Drawing.Size.Empty);
        }

        public void PaintSeparator(SideBar sideBar, 
                                   System.Drawing.Graphics graphics,
                                   System.Drawing.Point start, 
                                   System.Drawing.Point end)
        {
            // Separators share BorderPen with the border and the footer rule.
            graphics.DrawLine(sideBar.BorderPen, start, end);
        }
    }
}
