/*
 * Draws a side bar button in its image-only form: the background through the bar's visualiser, the
 * item image in a centred rectangle, and a focus rectangle. LayoutButton computes that rectangle.
 * The static draw helpers also paint a dragged button at reduced opacity.
 */
using System.Drawing;
using System.Windows.Forms;
using System.Drawing.Drawing2D;

namespace DorteRix.Controls.Bars
{
    internal class SideBarButtonCollapsed : SideBarButton
    {
        // Fields
        private Rectangle pCollapsedImageBounds;

        // Methods
        #region Constructor
        public SideBarButtonCollapsed(SideBar sideBar, SideBarItem item, Rectangle bounds, Rectangle collapsedImageBounds, ControlSurfaceItemColor foreColor, ControlSurfaceItemColor backColor) : base(sideBar, item, bounds, foreColor, backColor)
        {
            pCollapsedImageBounds = collapsedImageBounds;
        }
        #endregion

        #region Public Methods
        public override void Draw(Point mouseLocation, Rectangle clipRectangle, Graphics graphics)
        {
            SideBar sideBar = this.Bar as SideBar;

            // Nothing is drawn unless the repaint area touches the button; the image is redrawn
            // only when the repaint area also touches the image rectangle.
            if (clipRectangle.IntersectsWith(this.Bounds))
            {
                graphics.SmoothingMode = SmoothingMode.None;
                sideBar.SideBarVisualiser.PaintButtonBackground(sideBar, graphics, this.Bounds, this.BackColor);

                if (clipRectangle.IntersectsWith(pCollapsedImageBounds))
                {
                    DrawImage(graphics, clipRectangle, pCollapsedImageBounds, (SideBarItem)this.Item, 255);
                }

                // The focus cue shows at run time when the bar shows focus and this button has it,
                // and in design mode when the item is selected in the designer; it sits 2 pixels
                // outside the image on each side.
                if ((sideBar.ShowFocus && this.Focused) || (sideBar.IsDesignMode && Item.DesignTimeSelected))
                {
                    Rectangle focusBounds;

                    focusBounds = pCollapsedImageBounds;
                    focusBounds.Inflate(2, 2);
                    ControlPaint.DrawFocusRectangle(graphics, focusBounds);
                }
            }
        }

        public static void DrawDragButton(Graphics graphics, Rectangle clipRectangle, SideBarItem item, Rectangle imageBounds)
        {
            // Dragged buttons use opacity 180 of 255, about 70 percent, against 255 for normal
            // painting.
            DrawImage(graphics, clipRectangle, imageBounds, item, 180);
        }

        public static void DrawImage(Graphics graphics, Rectangle clipRectangle, Rectangle imageBounds, SideBarItem item, int opacity)
        {
            // When there is no image nothing is drawn; a disabled item gets the disabled rendering
            // at the same opacity.
            if (item.ItemImage != null)
            {
                if (item.Enabled)
                {
                    DrawingUtilities.DrawTransparentImage(opacity, clipRectangle, graphics, imageBounds, item.ItemImage);
                }
                else
                {
                    DrawingUtilities.DrawDisabledImage(opacity, clipRectangle, graphics, imageBounds, item.ItemImage);
                }
            }
        }

        public override Cursor GetCursor(Point mouseLocation)
        {
            if (this.Bar.IsDesignMode)
                return (Cursors.Default);
            else
                return (Cursors.Hand);
        }

        public static void LayoutButton(Rectangle bounds, SideBarItem item, out Rectangle imageRectangle)
        {
            ContentAlignment iconAlign;
            Rectangle layoutBounds;

            // A 5-pixel margin is removed from each side, so a 40 by 40 button leaves a 30 by 30
            // area with the image centred in it; item.ItemImage must be set, because its Size is
            // read without a null check.
            bounds.Inflate(-5, -5);
            layoutBounds = bounds;
            iconAlign = ContentAlignment.MiddleCenter;
            imageRectangle = LayoutUtility.LayoutItem(iconAlign, item.ItemImage.Size, layoutBounds);
        }
        #endregion Methods
    }
}
