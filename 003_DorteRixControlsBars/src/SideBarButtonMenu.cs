/*
 * Draws the side bar's menu button and opens the side bar's menu when it is clicked. Draw paints
 * the background only while the button's color is not in its normal state or is mid-transition,
 * then the menu glyph, then a focus rectangle. GetOperation returns the button itself as its
 * IClickOperation, and Perform casts the bar to SideBar and calls ShowMenu on it.
 */
using System.Drawing;
using System.Diagnostics.CodeAnalysis;
using System;
using System.Windows.Forms;

namespace DorteRix.Controls.Bars
{
    internal class SideBarButtonMenu : SideBarButton, IClickOperation
    {
        Rectangle pBrushBounds;
        public override string Tip { get { return ((SideBar)Bar).TipMenuButton; } }

        public SideBarButtonMenu(SideBar sideBar, SideBarItem item, Rectangle bounds,
            Rectangle textBounds, Rectangle imageBounds,
            ControlSurfaceItemColor foreColor, ControlSurfaceItemColor backColor)
            : base(sideBar, item, bounds,foreColor, backColor)
        {
            pBrushBounds = bounds;
            pBrushBounds.Inflate(1, 1);
        }

        public override void Draw(Point mouseLocation, Rectangle clipRectangle, System.Drawing.Graphics graphics)
        {
            if (graphics.ClipBounds.IntersectsWith(Bounds))
            {
                SideBar sideBar = Bar as SideBar;

                // In the normal, settled state no button background is painted, so the bar's own
                // background shows behind the glyph.
                if (BackColor.State != ControlSurfaceState.Normal || BackColor.BusyWithTransition)
                    sideBar.SideBarVisualiser.PaintButtonBackground(sideBar, graphics, Bounds, BackColor);
                
                sideBar.SideBarVisualiser.PaintMenuButtonGlyph(sideBar, graphics, Bounds);

                // The focus rectangle needs both the bar-wide ShowFocus setting and this item
                // being focused.
                if (sideBar.ShowFocus)
                {
                    if (Focused)
                    {
                        ControlPaint.DrawFocusRectangle(graphics, Bounds);
                    }
                }
            }
        }

        public override Cursor GetCursor(Point mouseLocation)
        {
            return Cursors.Hand;
        }

        /// <summary>
        /// Only a request for IClickOperation is answered; any other operation type gets null, so
        /// this button offers clicking and nothing else.
        /// </summary>
        public override object GetOperation(Type requiredOperationType)
        {
            if (requiredOperationType == typeof(IClickOperation))
                return this;

            return null;
        }

        public void Perform(Bar bar)
        {
            ((SideBar)bar).ShowMenu();
        }
    }
}
