/*
 * Handles dragging a side bar item to a new position. Start records the dragged item and its index
 * among the visible items, the offset between the mouse and the button's corner, and the layout of
 * both a stack-button image and a footer-button image placed at the origin. Update gets the drop
 * slot from the side bar and invalidates it; Paint then draws a translucent copy of the button
 * under the cursor plus a drop-position indicator. End converts the visible indices into positions
 * in Items and moves the item. Visible indices 0 to ActualNumberOfStackButtons - 1 are stack
 * buttons, and the footer buttons follow.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace DorteRix.Controls.Bars
{
    internal class SideBarItemDragBehavior : IDragBehavior
    {
        SideBar pSideBar;
        SideBarItem pDraggedItem;
        /// <summary>
        /// The visible-item slot where the item would land; a value equal to VisibleItems.Count
        /// means after the last item.
        /// </summary>
        int pDropIndex;
        int pDraggedItemIndex;

        /// <summary>
        /// Added to the mouse position to get the top-left corner of the floating image, one offset
        /// for the stack shape and one for the footer shape.
        /// </summary>
        Size pLargeButtonOffset;
        Size pSmallButtonOffset;
        /// <summary>
        /// These layouts start at (0, 0) and are shifted to the mouse position on every paint.
        /// </summary>
        Rectangle pButtonBounds;
        Rectangle pButtonTextBounds;
        Rectangle pButtonImageBounds;

        Rectangle pFooterButtonBounds;
        Rectangle pFooterButtonImageBounds;

        public SideBarItemDragBehavior(Bar bar)
        {
            pSideBar = (SideBar)bar;
        }

        public void Cancel()
        {
        }

        void DrawDropIndicator(Graphics graphics)
        {
            Rectangle bounds = Rectangle.Empty;

            // Dropping inside the stack draws a horizontal line across the top of the button now
            // at that slot.
            if (pDropIndex < pSideBar.ActualNumberOfStackButtons)
            {
                bounds = pSideBar.VisibleItems[pDropIndex].GraphicsItems[0].Bounds;
                DrawingUtilities.DrawDropLocationIndicator(graphics, pSideBar.ButtonBackColor,
                    new Point(bounds.Left, bounds.Top),
                    new Point(bounds.Right - 1, bounds.Top));
                return;
            }
            else if (pDropIndex <= pSideBar.ActualNumberOfStackButtons)
            {
                // The slot between the last stack button and the first footer button depends on
                // where the drag came from. With 4 stack buttons, an item from slot 5 gives a
                // vertical line at the left of the first footer button, while an item from slot 2
                // gives a line under the last stack button.
                if (pDropIndex <= pDraggedItemIndex)
                {
                    bounds = pSideBar.VisibleItems[pDropIndex].GraphicsItems[0].Bounds;
                    DrawingUtilities.DrawDropLocationIndicator(graphics, pSideBar.ButtonBackColor,
                        new Point(bounds.Left, bounds.Top),
                        new Point(bounds.Left, bounds.Bottom));
                }
                else
                {
                    bounds = pSideBar.VisibleItems[pDropIndex - 1].GraphicsItems[0].Bounds;
                    DrawingUtilities.DrawDropLocationIndicator(graphics, pSideBar.ButtonBackColor,
                        new Point(bounds.Left, bounds.Bottom),
                        new Point(bounds.Right, bounds.Bottom));
                }
                return;

            }
            else if (pDropIndex < pSideBar.ActualNumberOfStackButtons + pSideBar.NumberOfVisibleFooterButtons)
            {
                // Inside the footer the indicator is a vertical line at the left edge of the
                // footer button at that slot, drawn in the footer background colour.
                bounds = pSideBar.VisibleItems[pDropIndex].GraphicsItems[0].Bounds;
                DrawingUtilities.DrawDropLocationIndicator(graphics, pSideBar.SideBarVisualiser.GetFooterBackColor(pSideBar),
                    new Point(bounds.Left, bounds.Top),
                    new Point(bounds.Left, bounds.Bottom));
            }
            else
            {
                // Past the last footer button the line goes on the right edge of the last one.
                bounds = pSideBar.VisibleItems[pSideBar.ActualNumberOfStackButtons + pSideBar.NumberOfVisibleFooterButtons - 1].GraphicsItems[0].Bounds;
                DrawingUtilities.DrawDropLocationIndicator(graphics, pSideBar.SideBarVisualiser.GetFooterBackColor(pSideBar),
                    new Point(bounds.Right, bounds.Top),
                    new Point(bounds.Right, bounds.Bottom));
            }
        }

        public void End()
        {
            int oldPosition = pSideBar.Items.IndexOf(pSideBar.VisibleItems[pDraggedItemIndex]);
            int newPosition = -1;

            // Items can contain hidden items, so visible slots are mapped through IndexOf. With
            // Items [A, B hidden, C, D], drop slot 1 maps to C's position 2, and slot 3 (after D)
            // maps to D's position plus one, which is 4.
            if (pDropIndex == pSideBar.VisibleItems.Count)
                newPosition = pSideBar.Items.IndexOf(pSideBar.VisibleItems[pDropIndex - 1]) + 1;
            else
                newPosition = pSideBar.Items.IndexOf(pSideBar.VisibleItems[pDropIndex]);

            pSideBar.MoveBarItem(pSideBar, pDraggedItem, newPosition, pSideBar.Items);
        }

        /// <summary>
        /// Sized from the first visible item when stack buttons exist; otherwise the size is empty,
        /// which makes the centring offset zero.
        /// </summary>
        Size GetLargeButtonSize()
        {
            Size size = Size.Empty;
            if (pSideBar.VisibleItems.Count > 0
                && pSideBar.ActualNumberOfStackButtons > 0)
            {
                size = new Size(pSideBar.VisibleItems[0].GraphicsItems[0].Bounds.Width,
                    pSideBar.VisibleItems[0].GraphicsItems[0].Bounds.Height);
            }
            return size;
        }

        /// <summary>
        /// Sized from the first footer button, which sits at index ActualNumberOfStackButtons; if
        /// there are no footer buttons the size is empty.
        /// </summary>
        Size GetSmallButtonSize()
        {
            Size size = Size.Empty;

            if (pSideBar.VisibleItems.Count > pSideBar.ActualNumberOfStackButtons)
            {
                size = new Size(pSideBar.VisibleItems[pSideBar.ActualNumberOfStackButtons].GraphicsItems[0].Bounds.Width,
                    pSideBar.VisibleItems[pSideBar.ActualNumberOfStackButtons].GraphicsItems[0].Bounds.Height);
            }
            return size;
        }

        public void Paint(Graphics graphics, Rectangle clipRectangle)
        {
            // The cursor position is read directly here, not taken from Update, so the image
            // follows the mouse on every repaint.
            Point mouseLocation = pSideBar.PointToClient(Cursor.Position);

            IGraphicsItem graphicsItem = pDraggedItem.GraphicsItems[0];

            // Fill bounds of button with a translucent white background:
            Brush brush = new SolidBrush(Color.FromArgb(80, Color.White));
            // The footer shape is used for drop slots beyond the stack, and for the boundary slot
            // when the item came from that slot or later. This matches the cases where
            // DrawDropIndicator draws a footer-side line; every other case uses the stack shape.
            if (!(pDropIndex == pSideBar.ActualNumberOfStackButtons && pDropIndex <= pDraggedItemIndex
                || pDropIndex > pSideBar.ActualNumberOfStackButtons))
            {
                // The layout at the origin is moved by the mouse position plus the offset. For
                // example, mouse (50, 120) with offset (-10, -5) puts the image's corner at (40,
                // 115).
                Rectangle bounds = new Rectangle(
                    pButtonBounds.Left + mouseLocation.X + pLargeButtonOffset.Width,
                    pButtonBounds.Top + mouseLocation.Y + pLargeButtonOffset.Height,
                    pButtonBounds.Width,
                    pButtonBounds.Height);

                Rectangle buttonTextBounds = new Rectangle(
                    pButtonTextBounds.Left + mouseLocation.X + pLargeButtonOffset.Width,
                    pButtonTextBounds.Top + mouseLocation.Y + pLargeButtonOffset.Height,
                    pButtonTextBounds.Width,
                    pButtonTextBounds.Height);
                Rectangle buttonImageBounds = new Rectangle(
                    pButtonImageBounds.Left + mouseLocation.X + pLargeButtonOffset.Width,
                    pButtonImageBounds.Top + mouseLocation.Y + pLargeButtonOffset.Height,
                    pButtonImageBounds.Width,
                    pButtonImageBounds.Height);

                graphics.FillRectangle(brush, bounds);
                // Expanded buttons are drawn with text and image, collapsed ones with the image
                // only.
                if (!pSideBar.Collapsed)
                    SideBarButtonExpanded.DrawDragButton(graphics, clipRectangle, pDraggedItem, buttonTextBounds, buttonImageBounds);
                else
                    SideBarButtonCollapsed.DrawDragButton(graphics, clipRectangle, pDraggedItem, buttonImageBounds);
            }
            else
            {
                // Footer Button
                Rectangle bounds = new Rectangle(
                    pFooterButtonBounds.Left + mouseLocation.X + pSmallButtonOffset.Width,
                    pFooterButtonBounds.Top + mouseLocation.Y + pSmallButtonOffset.Height,
                    pFooterButtonBounds.Width,
                    pFooterButtonBounds.Height);

                Rectangle buttonImageBounds = new Rectangle(
                    pFooterButtonImageBounds.Left + mouseLocation.X + pSmallButtonOffset.Width,
                    pFooterButtonImageBounds.Top + mouseLocation.Y + pSmallButtonOffset.Height,
                    pFooterButtonImageBounds.Width,
                    pFooterButtonImageBounds.Height);

                graphics.FillRectangle(brush, bounds);
                // Footer buttons have no text, so only the image bounds are used.
                SideBarFooterButton.DrawDragButton(graphics, clipRectangle, pDraggedItem, buttonImageBounds);
            }

            // Draw the drag indicator
            DrawDropIndicator(graphics);
        }

        public void Start(IGraphicsItem graphicsItem, Point mouseLocation)
        {
            pDraggedItem = (SideBarItem)graphicsItem.Item;

            pDraggedItemIndex = pSideBar.VisibleItems.IndexOf(pDraggedItem);
            pDropIndex = pDraggedItemIndex;

            Size largeButtonSize = Size.Empty;
            Size smallButtonSize = Size.Empty;

            // If not collapsed then get the small button size:
            if (pSideBar.Collapsed == false)
                smallButtonSize = GetSmallButtonSize();
            // When the bar is collapsed the small size is not measured and stays empty, so
            // centring the footer image gives a zero offset.
            largeButtonSize = GetLargeButtonSize();

            // Get offset from mouse up left pos of selected button:
            Size mouseOffset = new Size(pDraggedItem.GraphicsItems[0].Bounds.Left - mouseLocation.X,
                pDraggedItem.GraphicsItems[0].Bounds.Top - mouseLocation.Y);
            
            // The offset for the shape the item started in keeps the point where it was grabbed
            // under the cursor. The other shape is centred on the cursor; a 198 by 32 stack button
            // gets an offset of (-99, -16).
            if (pDraggedItemIndex >= pSideBar.ActualNumberOfStackButtons)
            {
                // Set the small button offset:
                pSmallButtonOffset = mouseOffset;

                // Set the big button offset to be centerd on the mouse point:
                pLargeButtonOffset = new Size(-largeButtonSize.Width / 2, -(largeButtonSize.Height / 2));
            }
            else
            {
                // Set the big button offset:
                pLargeButtonOffset = mouseOffset;

                // Set the small button offset to be centerd on the mouse point:
                pSmallButtonOffset = new Size(-smallButtonSize.Width / 2, -(smallButtonSize.Height / 2));
            }

            // Initialise height and width of rectangles:
            pButtonBounds = new Rectangle(0, 0, pSideBar.SideBarBounds.Width - 2, pSideBar.SideBarButtonHeight);
            // The stack image is the side bar width less 2 by one button height; the footer image
            // has a fixed 26 by 33 size.
            pFooterButtonBounds = new Rectangle(0, 0, 26, 33);

            // Define button layout:
            if (!pSideBar.Collapsed)
            {
                // Expanded layout fills both text and image bounds; the collapsed layout sets only
                // the image bounds, which are all the collapsed Paint path uses.
                SideBarButtonExpanded.LayoutButton(pButtonBounds, pSideBar, pDraggedItem,
                    out pButtonTextBounds, out pButtonImageBounds);
            }
            else
            {
                SideBarButtonCollapsed.LayoutButton(pButtonBounds, pDraggedItem, out pButtonImageBounds);
            }
            // The footer layout is always computed because the drop can move into the footer even
            // when the drag starts in the stack.
            SideBarFooterButton.LayoutButton(pFooterButtonBounds, out pFooterButtonImageBounds);
        }

        public void Update(System.Drawing.Point mouseLocation)
        {
            // The side bar is invalidated so it repaints with the new drop slot and the floating
            // image at the current mouse position.
            pDropIndex = pSideBar.GetItemDropIndex(mouseLocation);
            pSideBar.Invalidate();
        }
    }
}
