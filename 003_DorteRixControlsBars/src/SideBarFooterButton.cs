/*
 * Draws a small side bar footer button: a 16 by 16 image centred in the button, a background only
 * when the button is highlighted or in a transition, and a focus rectangle. LayoutButton computes
 * the image rectangle. DrawDragButton paints the small image at opacity 180 while the button is
 * dragged.
 */
using System.Drawing;
using System.Windows.Forms;
using System.Drawing.Drawing2D;

namespace DorteRix.Controls.Bars
{
    internal class SideBarFooterButton : SideBarButton
    {
        // Fields
        private Rectangle pImageBounds;
        private Rectangle pBrushBounds;

        // Methods
        #region Constructor
        public SideBarFooterButton(SideBar sideBar, SideBarItem item, Rectangle bounds, Rectangle imageBounds, ControlSurfaceItemColor foreColor, ControlSurfaceItemColor backColor) : base(sideBar, item, bounds, foreColor, backColor)
        {
            pImageBounds = imageBounds;
            pBrushBounds = this.Bounds;
            pBrushBounds.Inflate(+1, +1);
        }
        #endregion

        #region Public Methods
        public override void Draw(Point mouseLocation, Rectangle clipRectangle, Graphics graphics)
        {
            SideBarItem item = (SideBarItem)this.Item;
            SideBar sideBar = (SideBar)this.Bar;

            if (clipRectangle.IntersectsWith(this.Bounds))
            {
                graphics.SmoothingMode = SmoothingMode.None;
                // In the normal, settled state no background is painted, so the button shows
                // whatever is behind it; any other state, or a running transition, is painted
                // through the visualiser.
                if ((this.BackColor.State != ControlSurfaceItemColorState.Normal) || (this.BackColor.BusyWithTransition))
                {
                    sideBar.SideBarVisualiser.PaintButtonBackground(sideBar, graphics, this.Bounds, this.BackColor);
                }

                // Without a small image, an outline in the bar's border pen is drawn in its place;
                // a disabled item's image gets the disabled rendering, and an enabled one is drawn
                // directly.
                if (item.ItemSmallImage == null)
                {
                    graphics.DrawRectangle(sideBar.BorderPen, DrawingUtilities.FillToBorderRectangle(pImageBounds));
                }
                else
                {
                    if (!item.Enabled)
                    {
                        DrawingUtilities.DrawDisabledImage(255, clipRectangle, graphics, pImageBounds, item.ItemSmallImage);
                    }
                    else
                    {
                        graphics.DrawImage(item.ItemSmallImage, pImageBounds);
                    }
                }

                if ((sideBar.ShowFocus && this.Focused) || (sideBar.IsDesignMode && Item.DesignTimeSelected))
                {
                    Rectangle focusBounds;

                    focusBounds = pImageBounds;
                    focusBounds.Inflate(2, 2);
                    ControlPaint.DrawFocusRectangle(graphics, focusBounds);
                }
            }
        }

        public static void DrawDragButton(Graphics graphics, Rectangle clipRectangle, SideBarItem item, Rectangle imageBounds)
        {
            // When there is no small image, nothing is drawn for the dragged button.
            if (item.ItemSmallImage != null)
            {
                DrawingUtilities.DrawTransparentImage(180, clipRectangle, graphics, imageBounds, item.ItemSmallImage);
            }
        }

        public override Cursor GetCursor(Point mouseLocation)
        {
            if (this.Bar.IsDesignMode)
                return (Cursors.Default);
            else
                return (Cursors.Hand);
        }

        public static void LayoutButton(Rectangle bounds, out Rectangle imageRectangle)
        {
            // Centres a fixed 16 by 16 rectangle: bounds (0, 0, 30, 24) give (7, 4, 16, 16).
            // Integer division puts an odd leftover pixel on the right or bottom, so a width of 31
            // still starts the image at 7.
            imageRectangle = new Rectangle(bounds.Left + (bounds.Width - 16) / 2, bounds.Top + (bounds.Height - 16) / 2, 16, 16);
        }
        #endregion Methods
    }
}
