// <summary>
// This file contains the ISideBarVisualiser implementation for drawing the
// sidebar in the modern style.
// </summary>

namespace DorteRix.Controls.Bars
{
    using System.Drawing;
    using System.Drawing.Drawing2D;
    using System.Windows.Forms;

    using DorteRix.Controls;

    /// <summary>Contains the modern style implementation for ISideBarVisualiser.</summary>
    internal class SideBarVisualiserModern : ISideBarVisualiser
    {
        /// <summary>Initializes a new instance of the SideBarVisualiserModern class.</summary>
        public SideBarVisualiserModern()
        {
        }

        /// <summary>Draws a dark glow along the bottom of the given bounds.</summary>
        private void DrawDarkGlow(Graphics graphics, Rectangle bounds)
        {
            // The strip is the bottom eighth of bounds, using integer division; for example, a
            // height of 40 gives a 5-pixel strip starting at Bottom minus 5. Heights under 8 give
            // a zero-height strip, so nothing shows.
            Rectangle lowerBounds = new Rectangle(
                bounds.Left, bounds.Bottom - (bounds.Height / 8), bounds.Width, bounds.Height / 8);
            Rectangle bounds2 = lowerBounds;
            // The brush rectangle is one pixel larger all round. This keeps the strip inside the
            // gradient, and it keeps the brush rectangle at least 2 pixels high even when the
            // strip itself is empty.
            bounds2.Inflate(1, 1);

            // The gradient runs top to bottom from transparent to black at alpha 150, so the strip
            // darkens toward the lower edge.
            Brush olive = new LinearGradientBrush(
                bounds2, Color.Transparent, Color.FromArgb(150, 0, 0, 0), 90f);

            graphics.FillRectangle(olive, lowerBounds);
            olive.Dispose();
        }

        /// <summary>Draws a light glow along the top of the given bounds.</summary>
        private void DrawLightGlow(Graphics graphics, Rectangle bounds)
        {
            // This mirrors DrawDarkGlow but uses the top eighth of bounds; for example, a 40-pixel
            // height gives a 5-pixel strip.
            Rectangle upperBounds = new Rectangle(bounds.Left, bounds.Top, bounds.Width, bounds.Height / 8);
            Rectangle bounds2 = upperBounds;
            bounds2.Inflate(1, 1);

            // The gradient fades from white at alpha 200 at the top edge down to transparent,
            // brightening the upper edge.
            Brush khaki = new LinearGradientBrush(
                bounds2, Color.FromArgb(200, 255, 255, 255),
                Color.Transparent, 90f);

            graphics.FillRectangle(khaki, upperBounds);
            khaki.Dispose();
        }

        /// <summary>Returns a color for the sidebar footer backcolor.</summary>
        public Color GetFooterBackColor(SideBar sideBar)
        {
            // The footer's back color is the sidebar Color, which matches the fill used by
            // PaintFooter.
            return sideBar.Color;
        }

        /// <summary>Draws the sidebar's border.</summary>
        public void PaintBorder(SideBar sideBar, Graphics graphics, Rectangle bounds)
        {
            graphics.DrawRectangle(sideBar.BorderPen, bounds);
        }

        /// <summary>Paints the background of a panel button.</summary>
        public void PaintButtonBackground(SideBar sideBar, Graphics graphics, Rectangle bounds, ControlSurfaceItemColor color)
        {
            // The current color fills all of bounds first; any glows are then laid over it.
            Brush colorBrush = new SolidBrush(color.CurrentColor);
            graphics.FillRectangle(colorBrush, bounds);

            // Checked and Pressed items stay flat with no glows; every other state gets both the
            // top highlight and the bottom shading.
            switch (color.State)
            {
                case ControlSurfaceState.Checked:
                case ControlSurfaceState.Pressed:
                    break;

                default:
                    //Draws a light glow
                    DrawLightGlow(graphics, bounds);

                    //Draws a dark glow
                    DrawDarkGlow(graphics, bounds);
                    break;
            }
            colorBrush.Dispose();
        }

        /// <summary>Draws expand\collapse chevron.</summary>
        public void PaintExpandCollapseButton(SideBar sideBar, Graphics graphics, Rectangle bounds, ControlSurfaceItemColor color, Orientation orientation)
        {
            Rectangle bounds2 = bounds;
            // The chevron box is inset 5 pixels from the left and 6 from the top, and is 12 pixels
            // smaller in each dimension.
            bounds2 = new Rectangle(bounds.Left + 5, bounds.Top + 6, bounds.Width - 12, bounds.Height - 12);

            // The hover fill uses CurrentColor exactly as it is; CurrentOpacity only decides
            // whether the fill is drawn, not how transparent it is.
            if (color.CurrentOpacity > 0)
            {
                Brush evenMoreBrush = new SolidBrush(color.CurrentColor);
                graphics.FillRectangle(evenMoreBrush, bounds);
                evenMoreBrush.Dispose();
            }

            // The chevron is always black, whatever the sidebar color.
            DrawingUtilities.DrawChevron(graphics, bounds2, Color.Black, orientation);
        }

        /// <summary>Paints the sidebar footer.</summary>
        public void PaintFooter(SideBar sideBar, Graphics graphics)
        {
            Brush brush = new SolidBrush(sideBar.Color);
            graphics.FillRectangle(brush, sideBar.FooterBounds);

            // The border line runs along the footer's top row.
            graphics.DrawLine(
                sideBar.BorderPen, sideBar.FooterBounds.Left, sideBar.FooterBounds.Top,
                sideBar.FooterBounds.Right, sideBar.FooterBounds.Top);
            // The light glow is drawn after the top border line, so its nearly opaque white upper
            // rows partly paint over that line.
            DrawLightGlow(graphics, sideBar.FooterBounds);

            brush.Dispose();
        }

        /// <summary>Paints the sidebar header.</summary>
        public void PaintHeader(SideBar sideBar, Graphics graphics)
        {
            // The fill area is TitleBounds inset by one pixel on every side, and the dark glow is
            // applied to that same inset area.
            Rectangle paintBounds = new Rectangle(
                sideBar.TitleBounds.Left + 1, sideBar.TitleBounds.Top + 1,
                sideBar.TitleBounds.Width - 2, sideBar.TitleBounds.Height - 2);
            Brush brush = new SolidBrush(sideBar.Color);

            graphics.SmoothingMode = SmoothingMode.None;
            graphics.FillRectangle(brush, paintBounds);
            DrawDarkGlow(graphics, paintBounds);

            // The bottom border is the last pixel row of TitleBounds. It is drawn after the glow
            // so it stays on top.
            graphics.DrawLine(
                sideBar.BorderPen, sideBar.TitleBounds.Left, sideBar.TitleBounds.Bottom - 1,
                sideBar.TitleBounds.Right, sideBar.TitleBounds.Bottom - 1);

            // Caption text is drawn only when the bar is expanded and has a selected item. NoWrap
            // and ellipsis trimming keep it on one line within TitleTextBounds.
            if (!sideBar.Collapsed && sideBar.SelectedItem != null)
            {
                Brush textBrush = new SolidBrush(sideBar.TitleForeColor);
                StringFormat format = new StringFormat(StringFormat.GenericTypographic);
                format.Alignment = ConversionUtilities.StringAlignmentFromHorizontalAlignment(sideBar.TitleTextAlign);
                format.Trimming = StringTrimming.EllipsisCharacter;
                format.FormatFlags = StringFormatFlags.NoWrap;
                graphics.DrawString(sideBar.SelectedItem.Text, sideBar.TitleFont, textBrush, sideBar.TitleTextBounds, format);
                textBrush.Dispose();
            }

            brush.Dispose();
        }

        /// <summary>Draws small arrowhead on the sidebar menu button.</summary>
        public void PaintMenuButtonGlyph(SideBar sideBar, Graphics graphics, Rectangle bounds)
        {
            // The arrowhead color is derived from the sidebar color and is drawn with
            // anti-aliasing, which stays set on the Graphics afterward.
            Color baseColor = ColorManagement.ModifyIntensity(sideBar.Color, 0.5f);
            graphics.SmoothingMode = SmoothingMode.AntiAlias;
            DrawingUtilities.DrawArrowHead(graphics, bounds, baseColor, Position.Bottom, new Size());
        }

        /// <summary>Draws a line representing a menuitemcontrol separation.</summary>
        public void PaintSeparator(SideBar sideBar, Graphics graphics, Point start, Point end)
        {
            // No smoothing mode is set here, so the line uses whatever mode earlier painting left
            // on the Graphics.
            graphics.DrawLine(sideBar.BorderPen, start, end);
        }
    }
}
