// <summary>
// This file contains the ISideBarVisualiser implementation for drawing the
// sidebar in the Vista style.
// </summary>

namespace DorteRix.Controls.Bars
{
    using System.Drawing;
    using System.Drawing.Drawing2D;
    using System.Windows.Forms;

    using DorteRix.Controls;

    /// <summary>Contains the Vista style implementation for ISideBarVisualiser.</summary>
    internal class SideBarVisualiserVista : ISideBarVisualiser
    {
        /// <summary>Initializes a new instance of the SideBarVisualiserVista class.</summary>
        public SideBarVisualiserVista()
        {
        }

        /// <summary>Returns a color for the sidebar footer backcolor.</summary>
        public Color GetFooterBackColor(SideBar sideBar)
        {
            // The footer's back color is the sidebar Color; PaintFooter's gradient starts from
            // this same color at the top.
            return sideBar.Color;
        }

        /// <summary>Draws the sidebar's border.</summary>
        public void PaintBorder(SideBar sideBar, Graphics graphics, Rectangle bounds)
        {
            // The outline reaches one pixel past Right and Bottom, so it lies inside a control
            // only when bounds is already one pixel smaller than that control.
            graphics.DrawRectangle(sideBar.BorderPen, bounds);
        }

        /// <summary>Paints the background of a panel button.</summary>
        public void PaintButtonBackground(SideBar sideBar, Graphics graphics, Rectangle bounds, ControlSurfaceItemColor color)
        {
            // The background gradient runs from top to bottom, from the current item color toward
            // white.
            LinearGradientBrush outerBrush = new LinearGradientBrush(bounds, color.CurrentColor, Color.White, 90f);
            // Blend factors are the share of the end color: 0 makes the top edge pure item color,
            // and 0.66 means the bottom edge goes only 66 percent of the way to white, never
            // reaching full white.
            Blend outerBlend = new Blend();
            float[] positions = new float[] { 0f, 1f };
            float[] factors = new float[] { 0, 0.66f };
            outerBlend.Positions = positions;
            outerBlend.Factors = factors;
            outerBrush.Blend = outerBlend;

            // The highlight covers the upper half of the button, inset by one pixel at the left,
            // top and right; for example, bounds of 100x30 give a 98x15 area at (Left + 1, Top +
            // 1).
            Rectangle innerBounds = new Rectangle(bounds.Left + 1, bounds.Top + 1, bounds.Width - 2, bounds.Height / 2);
            Rectangle innerBoundsGradient = innerBounds;
            // The gradient rectangle is one pixel larger on every side, so the highlight area lies
            // inside the gradient and the tiling brush does not repeat a row at its edges.
            innerBoundsGradient.Inflate(1, 1);

            // The highlight fades from white at alpha 200 down to white at alpha 50.
            LinearGradientBrush topBrush = new LinearGradientBrush(
                innerBoundsGradient, Color.FromArgb(200, 255, 255, 255), Color.FromArgb(50, 255, 255, 255), 90f);
            // The top corners are square and both bottom corners get radius 15. RoundRectPath
            // clamps that radius to half the smaller side, which gives 7 in the 98x15 example.
            RoundRectPath roundRectPath = new RoundRectPath(
                innerBounds.Left, innerBounds.Top, innerBounds.Width, innerBounds.Height, 0, 0, 15, 15);

            // The outer fill is drawn without smoothing so its straight edges stay sharp. The
            // rounded highlight is then filled with anti-aliasing for its curved corners, and
            // smoothing is set back to None before the border lines.
            graphics.SmoothingMode = SmoothingMode.None;
            graphics.FillRectangle(outerBrush, bounds);

            graphics.SmoothingMode = SmoothingMode.AntiAlias;
            graphics.FillPath(topBrush, roundRectPath.Path);

            graphics.SmoothingMode = SmoothingMode.None;
            // The hover border depends on the live cursor position converted to sidebar client
            // coordinates, so bounds must be given in the sidebar's client space for this test to
            // match.
            if (bounds.Contains(sideBar.PointToClient(Cursor.Position)))
            {
                // The inner frame's alpha maps CurrentOpacity onto the range 0 to 100 using
                // integer math; for example, opacity 255 gives 100 and opacity 128 gives 50. The
                // outer frame's alpha works out to CurrentOpacity itself.
                Pen semiBorder = new Pen(Color.FromArgb(100 * color.CurrentOpacity / byte.MaxValue, Color.White));
                Pen fullBorder = new Pen(Color.FromArgb(color.CurrentOpacity * byte.MaxValue / byte.MaxValue, Color.White));
                // Outlines reach one pixel past Right and Bottom, so the outer frame is shrunk by
                // one pixel and the inner by three. The outer frame then covers the edge pixels of
                // bounds and the inner frame sits one pixel inside it.
                graphics.DrawRectangle(fullBorder, bounds.Left, bounds.Top, bounds.Width - 1, bounds.Height - 1);
                graphics.DrawRectangle(semiBorder, bounds.Left + 1, bounds.Top + 1, bounds.Width - 3, bounds.Height - 3);
                semiBorder.Dispose();
                fullBorder.Dispose();
            }

            outerBrush.Dispose();
            topBrush.Dispose();
            // The RoundRectPath owns its GraphicsPath, which is released here once the fill has
            // finished using it.
            roundRectPath.Dispose();
        }

        /// <summary>Draws expand\collapse chevron.</summary>
        public void PaintExpandCollapseButton(SideBar sideBar, Graphics graphics, Rectangle bounds, ControlSurfaceItemColor color, Orientation orientation)
        {
            Rectangle bounds2 = bounds;
            // The chevron box is inset 5 pixels from the left and 6 from the top, and is 12 pixels
            // smaller in each dimension.
            bounds2 = new Rectangle(bounds.Left + 5, bounds.Top + 6, bounds.Width - 12, bounds.Height - 12);

            Color baseColor;
            // The glow is painted only while the item color has some opacity; the chevron below is
            // drawn in every case.
            if (color.CurrentOpacity > 0)
            {
                graphics.SmoothingMode = SmoothingMode.None;
                // The glow color is used at its own alpha; only the white end of the gradient
                // takes CurrentOpacity, so only that end fades with it.
                Color colorGlow = color.CurrentColor;
                Brush brush = PredefinedBrushes.GetOutlook2007Brush(
                    Color.FromArgb(color.CurrentOpacity, Color.White), colorGlow, bounds);

                graphics.FillRectangle(brush, bounds);
                brush.Dispose();
            }

            // The chevron color comes from the sidebar color, so it stays the same while the glow
            // changes.
            baseColor = ColorManagement.ModifyIntensity(sideBar.Color, 0.5f);

            DrawingUtilities.DrawChevron(graphics, bounds2, baseColor, orientation);
        }

        /// <summary>Paints the sidebar footer.</summary>
        public void PaintFooter(SideBar sideBar, Graphics graphics)
        {
            Rectangle outerBounds = new Rectangle(
                sideBar.FooterBounds.Left, sideBar.FooterBounds.Top,
                sideBar.FooterBounds.Width - 1, sideBar.FooterBounds.Height - 1);
            // The footer gradient runs from the sidebar color at the top to white at the bottom
            // and spans exactly FooterBounds.
            LinearGradientBrush brush = new LinearGradientBrush(sideBar.FooterBounds, sideBar.Color, Color.White, 90f);

            graphics.SmoothingMode = SmoothingMode.None;
            graphics.FillRectangle(brush, sideBar.FooterBounds);

            // The top border line is drawn after the gradient fill, so the fill does not cover it.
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

            // The header uses the same top-to-bottom gradient as the footer, from the sidebar
            // color to white, across TitleBounds.
            LinearGradientBrush brush = new LinearGradientBrush(
                sideBar.TitleBounds, sideBar.Color, Color.White, 90f);

            graphics.SmoothingMode = SmoothingMode.None;
            graphics.FillRectangle(brush, sideBar.TitleBounds);

            // The outline uses outerBounds, one pixel smaller than TitleBounds, so it stays within
            // the title area. The white lines then highlight the left and top edges one pixel
            // inside it.
            graphics.DrawRectangle(sideBar.BorderPen, outerBounds);
            graphics.DrawLine(
                Pens.White, new Point(outerBounds.Left + 1, outerBounds.Bottom - 1),
                new Point(outerBounds.Left + 1, outerBounds.Top + 1));
            graphics.DrawLine(
                Pens.White, new Point(outerBounds.Left + 1, outerBounds.Top + 1),
                new Point(outerBounds.Right - 1, outerBounds.Top + 1));

            // Caption text is drawn only when the bar is expanded and an item is selected. NoWrap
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
            // The arrowhead color is derived from the sidebar color, and anti-aliasing stays
            // switched on in the Graphics after this call.
            Color baseColor = ColorManagement.ModifyIntensity(sideBar.Color, 0.5f);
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

    /// <summary>Represents a path with rounded corners; can be used for GraphicsPath.FillPath.
    /// </summary> 
    internal class RoundRectPath : System.IDisposable
    {
        #region Private Member Variables

        /// <summary>
        /// The path is built once in the constructor and is this object's only state; Dispose
        /// releases it.
        /// </summary>
        private GraphicsPath pPath;

        #endregion

        #region Properties

        /// <summary>Gets the contained GraphicsPath object.</summary> 
        public GraphicsPath Path {
            get {
                // This returns the owned path itself, so it must not be used after this object has
                // been disposed.
                return this.pPath;
            }
        }

        #endregion

        #region Constructors

        /// <summary> 
        /// Constructor. 
        /// </summary> 
        /// <param name="nX">Left.</param> 
        /// <param name="nY">Top.</param> 
        /// <param name="nWidth">Width.</param> 
        /// <param name="nHeight">Height.</param> 
        /// <param name="nTLR">Top-left corner radius.</param> 
        /// <param name="nTRR">Top-right corner radius.</param> 
        /// <param name="nBLR">Bottom-left corner radius.</param> 
        /// <param name="nBRR">Bottom-right corner radius.</param> 
        public RoundRectPath(int nX, int nY, int nWidth, int nHeight, int nTLR, int nTRR, int nBLR, int nBRR)
        {
            // The coordinates are shifted half a pixel up and to the left, and the size grows by
            // half a pixel; for example, (0, 0, 98, 15) becomes (-0.5, -0.5, 98.5, 15.5).
            float X = nX - 0.5F;
            float Y = nY - 0.5F;
            float Width = nWidth + 0.5F;
            float Height = nHeight + 0.5F;
            int TLR = nTLR;
            int TRR = nTRR;
            int BLR = nBLR;
            int BRR = nBRR;
            int AW = 0;

            pPath = new GraphicsPath();

            // If either dimension is below one pixel, no segments are added and the path stays
            // empty, so filling it draws nothing.
            if (Width >= 1F && Height >= 1F)
            {
                // The largest usable radius is half the smaller side, truncated to an integer, and
                // each corner radius above it is clamped to it; for example, min(49.25, 7.75)
                // gives 7 for the 98.5x15.5 case.
                int R = (int)System.Math.Min(Width / 2F, Height / 2F);

                if (TLR > R) TLR = R;
                if (TRR > R) TRR = R;
                if (BLR > R) BLR = R;
                if (BRR > R) BRR = R;

                // The segments run clockwise on screen: up the left side, then the top edge, down
                // the right side and along the bottom, each followed by its corner arc. A zero
                // radius skips that corner's arc, leaving it square. The figure is never closed
                // explicitly; filling closes it back to the start point.
                pPath.AddLine(X, Y + Height - BLR, X, Y + TLR);
                // Each arc sits in a box twice its radius wide and sweeps 90 degrees, starting at
                // 180, 270, 0 and 90 degrees for the top-left, top-right, bottom-right and
                // bottom-left corners respectively.
                if (TLR > 0) pPath.AddArc(X - AW, Y - AW, 2 * TLR, 2 * TLR, 180, 90);
                pPath.AddLine(X + TLR, Y, X + Width - TRR, Y);
                if (TRR > 0) pPath.AddArc(X + Width - 2 * TRR, Y - AW, 2 * TRR, 2 * TRR, 270, 90);
                pPath.AddLine(X + Width, Y + TRR, X + Width, Y + Height - BRR);
                if (BRR > 0) pPath.AddArc(X + Width - 2 * BRR, Y + Height - 2 * BRR, 2 * BRR, 2 * BRR, 0, 90);
                pPath.AddLine(X + Width - BRR, Y + Height, X + BLR, Y + Height);
                if (BLR > 0) pPath.AddArc(X - AW, Y + Height - 2 * BLR, 2 * BLR, 2 * BLR, 90, 90);
            }
        }
        #endregion

        #region IDisposable Members

        public void Dispose()
        {
            try {
                // Any exception thrown while releasing the path goes to ExceptionHandler.Process
                // instead of escaping from Dispose.
                pPath.Dispose();
            }
            catch (System.Exception except) {
                ExceptionHandler.Process(except);
            }
        }

        #endregion
    }
}
