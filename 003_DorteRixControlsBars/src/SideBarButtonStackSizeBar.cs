/*
 * Draws the horizontal grip bar that sets how many stack buttons the side bar shows, and supplies
 * a vertical resize cursor. The bar has a gradient fill, a border line on the top and bottom
 * edges, a white highlight line and a centred row of five embossed pips. GetOperation hands out
 * the drag behavior given to the constructor, which does the resizing, and it offers no click
 * operation.
 */
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

namespace DorteRix.Controls.Bars
{
    internal class SideBarButtonStackSizeBar : GraphicsItemBase
    {
        Color pColor;
        Color pBorderColor;

        /// <summary>
        /// Returned from GetOperation for IDragBehavior requests; it is whatever object the
        /// constructor was given.
        /// </summary>
        IDragBehavior pDragBehavior;

        public override bool Focusable
        {
            get { return false; }
        }
        /// <summary>
        /// Always null, and GetOperation never returns a click operation either, so this bar only
        /// supports dragging.
        /// </summary>
        public IClickOperation Operation
        {
            get { return null; }
        }
        public override bool Selectable
        {
            get { return false; }
        }

        public SideBarButtonStackSizeBar(SideBar sideBar, BarItem item, Rectangle bounds,
            Color color, Color borderColor, IDragBehavior dragBehavior)
            : base(sideBar, item, bounds)
        {
            pColor = color;
            pBorderColor = borderColor;

            pDragBehavior = dragBehavior;
        }

        public override void Draw(System.Drawing.Point MouseLocation, Rectangle clipRectangle, System.Drawing.Graphics graphics)
        {
            if (clipRectangle.IntersectsWith(Bounds))
            {
                graphics.SmoothingMode = SmoothingMode.None;

                // Create brush:
                Rectangle brushBounds = Bounds;
                // The gradient rectangle is one pixel larger on every side than the filled area,
                // so every filled row lies strictly inside the gradient's range and the edge rows
                // do not pick up the wrapped start colour.
                brushBounds.Inflate(1, 1);
                // An angle of 90 degrees runs the gradient from top to bottom, white at the top
                // and pColor at the bottom.
                LinearGradientBrush brush = new LinearGradientBrush(brushBounds, Color.White, pColor, 90f);

                Blend blend = new Blend();
                // The blend starts 20% of the way from white to pColor at the top and reaches full
                // pColor at the bottom.
                blend.Factors = new float[] { (float)0.2, (float)1.0 };
                blend.Positions = new float[] { (float)0.0, (float)1.0 };

                brush.Blend = blend;

                Pen borderPen = new Pen(pBorderColor);

                graphics.FillRectangle(brush, Bounds);

                // Draw top border and white line:
                graphics.DrawLine(borderPen, Bounds.Left, Bounds.Top,
                    Bounds.Right - 1, Bounds.Top);
                // The white line sits just below the top border and acts as a highlight.
                graphics.DrawLine(Pens.White, Bounds.Left, Bounds.Top + 1,
                    Bounds.Right - 1, Bounds.Top + 1);

                // Draw bottom border:
                graphics.DrawLine(borderPen, Bounds.Left, Bounds.Bottom - 1,
                    Bounds.Right - 1, Bounds.Bottom - 1);

                // Left most pip position:
                int lp = Bounds.Left + (Bounds.Width - 18) / 2;

                Brush colorBrush = new SolidBrush(pBorderColor);
                Brush whiteBrush = new SolidBrush(Color.FromArgb(150, Color.White));

                // Five pips are spaced 4 pixels apart, each reaching 3 pixels wide, and start 3
                // pixels below the top. lp centres an 18-pixel span: for a width of 200, lp is
                // Left + 91.
                for (int i = 0; i < 5; i++)
                {
                    DrawGripButton(graphics, colorBrush, whiteBrush, new Point(lp + 4 * i, Bounds.Top + 3));
                }

                // All four GDI objects are created on every draw and released here.
                brush.Dispose();
                borderPen.Dispose();
                colorBrush.Dispose();
                whiteBrush.Dispose();
            }
        }

        /// <summary>
        /// A 2x2 square in the border colour is drawn first, then a translucent white 2x2 square
        /// offset by one pixel down and right, which overlaps its lower-right pixel and gives a
        /// raised dot.
        /// </summary>
        void DrawGripButton(Graphics graphics, Brush colorBrush, Brush whiteBrush, Point topLeftPosition)
        {
            Rectangle whiteCircle = new Rectangle(topLeftPosition.X + 1, topLeftPosition.Y + 1, 2, 2);
            Rectangle colorCircle = new Rectangle(topLeftPosition.X, topLeftPosition.Y, 2, 2);
            graphics.FillRectangle(colorBrush, colorCircle);
            graphics.FillRectangle(whiteBrush, whiteCircle);
        }

        public override Cursor GetCursor(System.Drawing.Point mouseLocation)
        {
            // The size bar is dragged vertically, so the north-south sizing cursor is shown.
            return Cursors.SizeNS;
        }

        public override object GetOperation(System.Type requiredOperationType)
        {
            if (requiredOperationType == typeof(IDragBehavior))
            {
                return pDragBehavior;
            }
            return null;
        }
    }
}
