// <summary>
// This file contains the ISideBarVisualiser implementation for drawing the
// sidebar in the Mac style.
// </summary>

namespace DorteRix.Controls.Bars
{
    using System.Drawing;
    using System.Drawing.Drawing2D;
    using System.Windows.Forms;
    using Controls;

    /// <summary>Contains the Mac style implementation for ISideBarVisualiser.</summary>
    internal class SideBarVisualiserMac : ISideBarVisualiser
    {
        public SideBarVisualiserMac()
        {
        }

        /// <summary>Returns a color for the sidebar footer backcolor.</summary>
        public Color GetFooterBackColor(SideBar sideBar)
        {
            // The footer's back color is the sidebar's own Color, the same color PaintFooter fills
            // the footer with.
            return sideBar.Color;
        }

        /// <summary>Draws the sidebar's border.</summary>
        public void PaintBorder(SideBar sideBar, Graphics graphics, Rectangle bounds)
        {
            // A GDI+ outline reaches one pixel past Right and Bottom, so the border falls inside a
            // control only if bounds is already one pixel smaller than that control.
            graphics.DrawRectangle(sideBar.BorderPen, bounds);
        }

        /// <summary>Paints the background of a panel button.</summary>
        public void PaintButtonBackground(SideBar sideBar, Graphics graphics, Rectangle bounds, ControlSurfaceItemColor color)
        {
            // The button is painted in layers: the solid current color over all of bounds, then a
            // white sheen over the upper half only, and finally stripes over everything.
            Brush colorBrush = new SolidBrush(color.CurrentColor);
            // The upper half uses integer division, so a 25-pixel-high button gets a 12-pixel
            // sheen.
            Rectangle upper = new Rectangle(bounds.Left, bounds.Top, bounds.Width, bounds.Height / 2);
            Rectangle paintUpper = upper;
            // The gradient rectangle is one pixel larger on every side, so the filled area lies
            // inside the gradient and the tiling brush does not repeat a row at its edges.
            paintUpper.Inflate(1, 1);
            // At 90 degrees the gradient runs from top to bottom, from opaque white to fully
            // transparent white.
            LinearGradientBrush paintBrush = new LinearGradientBrush(
                paintUpper, Color.FromArgb(255, 255, 255, 255), Color.FromArgb(0, 255, 255, 255),
                90f);
            // Blend factors give the share of the end color. A factor of 1 at the top and bottom
            // edges means fully transparent, while 0.5 one third of the way down gives white at
            // about alpha 128, so the sheen is strongest a third of the way into the upper half.
            Blend colorBlend = new Blend();
            float[] blendPositions = new float[3];
            blendPositions[0] = 0f;
            blendPositions[1] = 0.33f;
            blendPositions[2] = 1f;
            colorBlend.Positions = blendPositions;
            colorBlend.Factors = new float[3] { 1, 0.5f, 1 };
            paintBrush.Blend = colorBlend;

            // Smoothing is turned off so the rectangle edges stay pixel-aligned; the setting stays
            // on the Graphics for any later drawing.
            graphics.SmoothingMode = SmoothingMode.None;

            graphics.FillRectangle(colorBrush, bounds);
            graphics.FillRectangle(paintBrush, upper);

            //Draw horizontal stripes
            DrawingUtilities.DrawStripes(graphics, 15, 20, bounds);

            colorBrush.Dispose();
            paintBrush.Dispose();
        }

        /// <summary>Draws expand\collapse chevron.</summary>
        public void PaintExpandCollapseButton(SideBar sideBar, Graphics graphics, Rectangle bounds, ControlSurfaceItemColor color, Orientation orientation)
        {
            Rectangle bounds2 = bounds;
            // The chevron box is inset 5 pixels from the left and 6 from the top, and is 12 pixels
            // smaller in each dimension; for example, a 24x24 button at the origin gives a 12x12
            // box at (5, 6).
            bounds2 = new Rectangle(bounds.Left + 5, bounds.Top + 6, bounds.Width - 12, bounds.Height - 12);

            Color baseColor;
            // The glow is painted only while the item color has some opacity; the chevron below is
            // drawn in every case.
            if (color.CurrentOpacity > 0)
            {
                graphics.SmoothingMode = SmoothingMode.None;
                // Both gradient ends carry the current opacity, so the whole glow fades in and out
                // with it.
                Color colorGlow = Color.FromArgb(color.CurrentOpacity, color.CurrentColor);
                Brush brush = PredefinedBrushes.GetOutlook2007Brush(
                    Color.FromArgb(color.CurrentOpacity, Color.White), colorGlow, bounds);

                graphics.FillRectangle(brush, bounds);
                brush.Dispose();
            }

            // The chevron color comes from the sidebar color, not the item color, so it does not
            // change while the glow does.
            baseColor = ColorManagement.ModifyIntensity(sideBar.Color, 0.5f);

            DrawingUtilities.DrawChevron(graphics, bounds2, baseColor, orientation);
        }

        /// <summary>Paints the sidebar footer.</summary>
        public void PaintFooter(SideBar sideBar, Graphics graphics)
        {
            Rectangle outerBounds = new Rectangle(
                sideBar.FooterBounds.Left, sideBar.FooterBounds.Top,
                sideBar.FooterBounds.Width - 1, sideBar.FooterBounds.Height - 1);

            // The footer is a flat fill of the sidebar color with stripes over it. The border line
            // along the top edge is drawn last, so neither the fill nor the stripes cover it.
            Brush brush = new SolidBrush(sideBar.Color);

            graphics.SmoothingMode = SmoothingMode.None;
            graphics.FillRectangle(brush, sideBar.FooterBounds);

            DrawingUtilities.DrawStripes(graphics, 5, 10, sideBar.FooterBounds);
            graphics.DrawLine(sideBar.BorderPen, sideBar.FooterBounds.Left, sideBar.FooterBounds.Top,
                              sideBar.FooterBounds.Right, sideBar.FooterBounds.Top);

            brush.Dispose();
        }

        /// <summary>Paints the sidebar header.</summary>
        public void PaintHeader(SideBar sideBar, Graphics graphics)
        {
            Rectangle outerBounds = new Rectangle(
                sideBar.TitleBounds.Left, sideBar.TitleBounds.Top,
                sideBar.TitleBounds.Width - 1, sideBar.TitleBounds.Height - 1);

            // The header background comes from the predefined brush, running from white to the
            // sidebar color across TitleBounds.
            Brush brush = PredefinedBrushes.GetMacBrush(Color.White, sideBar.Color, sideBar.TitleBounds);

            graphics.SmoothingMode = SmoothingMode.None;
            graphics.FillRectangle(brush, sideBar.TitleBounds);

            // The outline uses outerBounds, one pixel smaller than TitleBounds, so it stays within
            // the title area. The two white lines then sit one pixel inside its left and top edges
            // as a highlight.
            graphics.DrawRectangle(sideBar.BorderPen, outerBounds);
            graphics.DrawLine(
                Pens.White, new Point(outerBounds.Left + 1, outerBounds.Bottom - 1),
                new Point(outerBounds.Left + 1, outerBounds.Top + 1));
            graphics.DrawLine(
                Pens.White, new Point(outerBounds.Left + 1, outerBounds.Top + 1),
                new Point(outerBounds.Right - 1, outerBounds.Top + 1));

            // Caption text is drawn only when the bar is expanded and an item is selected; the
            // caption is that item's Text.
            if (!sideBar.Collapsed && sideBar.SelectedItem != null)
            {
                Brush textBrush = new SolidBrush(sideBar.TitleForeColor);
                StringFormat format = new StringFormat(StringFormat.GenericTypographic);
                format.Alignment = ConversionUtilities.StringAlignmentFromHorizontalAlignment(sideBar.TitleTextAlign);
                // Ellipsis trimming together with NoWrap keeps the caption on a single line inside
                // TitleTextBounds, cut off with an ellipsis when it is too long.
                format.Trimming = StringTrimming.EllipsisCharacter;
                format.FormatFlags = StringFormatFlags.NoWrap;
                graphics.DrawString(sideBar.SelectedItem.Text, sideBar.TitleFont, textBrush, sideBar.TitleTextBounds, format);
                textBrush.Dispose();
            }

            brush.Dispose();
        }

        public void PaintMenuButtonGlyph(SideBar sideBar, Graphics graphics, Rectangle bounds)
        {
            // The glyph color is derived from the sidebar color in the same way as the chevron
            // color.
            Color baseColor = ColorManagement.ModifyIntensity(sideBar.Color, 0.5f);
            // Anti-aliasing smooths the arrowhead's slanted edges and is left switched on in the
            // Graphics afterward.
            graphics.SmoothingMode = SmoothingMode.AntiAlias;
            DrawingUtilities.DrawArrowHead(graphics, bounds, baseColor, Position.Bottom, new Size());
        }

        /// <summary>Draws a line representing a menuitemcontrol separation.</summary>
        public void PaintSeparator(SideBar sideBar, Graphics graphics, Point start, Point end)
        {
            // Smoothing is turned off so the one-pixel separator line stays crisp.
            graphics.SmoothingMode = SmoothingMode.None;
            graphics.DrawLine(sideBar.BorderPen, start, end);
        }
    }
}
