/*
 * Paints a one-pixel divider between side bar buttons through the side bar's visualiser. The
 * divider can neither be focused nor selected.
 */
using System.Drawing;

namespace DorteRix.Controls.Bars
{
    internal class SideBarButtonSeparator : GraphicsItemBase
    {
        Color pLineColor;

        public override bool Focusable
        {
            get { return false; }
        }

        public override bool Selectable
        {
            get { return false; }
        }

        public SideBarButtonSeparator(SideBar sideBar, BarItem item,
            Rectangle bounds, Color lineColor)
            : base(sideBar, item, bounds)
        {
            pLineColor = lineColor;
        }

        public override void Draw(System.Drawing.Point MouseLocation, Rectangle clipRectangle, System.Drawing.Graphics graphics)
        {
            SideBar sideBar = (SideBar)Bar;
            // Only the clip rectangle argument is tested here, not the graphics clip bounds.
            if (clipRectangle.IntersectsWith(Bounds))
            {
                // Only the top edge of the bounds is drawn, from Left to Right, so the height of
                // the bounds does not affect the line.
                sideBar.SideBarVisualiser.PaintSeparator(sideBar, graphics,
                    new Point(Bounds.Left, Bounds.Top), new Point(Bounds.Right, Bounds.Top));
            }
        }


    }
}
