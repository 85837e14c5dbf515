/*
 * Turns the mouse position during a drag of the size bar into a number of stack buttons. That
 * number is written to the side bar on every Update, so the layout follows the mouse. In design
 * mode End also stores the final count through the design-time property setter. Cancel and Paint
 * do nothing.
 */
using System.Drawing;
using System.Windows.Forms;

namespace DorteRix.Controls.Bars
{
    internal class SideBarButtonStackSizeBarDragBehavior : IDragBehavior
    {
        SideBar pSideBar;
        int pOldNumberOfStackButtons;
        int pNewNumberOfStackButtons;

        public SideBarButtonStackSizeBarDragBehavior(SideBar sideBar)
        {
            pSideBar = sideBar;
        }

        public void Cancel()
        {
        }

        public void End()
        {
            if (pSideBar.IsDesignMode)
            {
                PropertyUtilities.SetDesignTimePropertyValue(pSideBar, "RequiredNumberOfStackButtons", pNewNumberOfStackButtons);
            }
        }

        public void Paint(Graphics graphics, Rectangle clipRectangle)
        {
        }

        public void Start(IGraphicsItem graphicsItem, Point mouseLocation)
        {
            pOldNumberOfStackButtons = pSideBar.RequiredNumberOfStackButtons;
        }

        public void Update(Point mouseLocation)
        {
            UpdateNumberOfButtons(mouseLocation);
        }

        /// <summary>
        /// The space left between the mouse and the side bar bottom, minus the size bar and footer
        /// heights, is divided by the button height plus one separator pixel. For example, bottom
        /// 500, mouse Y 300, size bar 7, footer 33 and button height 32 give (160 + 1) / 33 = 4;
        /// integer division rounds down.
        /// </summary>
        void UpdateNumberOfButtons(Point mouseLocation)
        {
            // Take and round down the number of buttons:
            pNewNumberOfStackButtons = ((pSideBar.SideBarBounds.Bottom - mouseLocation.Y - pSideBar.SizeBarBounds.Height -
                pSideBar.FooterBounds.Height) + 1) / (pSideBar.SideBarButtonHeight + 1);
            // A mouse dragged below the available space gives a negative count, which is clamped
            // to zero. No upper limit is applied here.
            if (pNewNumberOfStackButtons < 0)
                pNewNumberOfStackButtons = 0;

            pSideBar.RequiredNumberOfStackButtons = pNewNumberOfStackButtons;
        }
    }
}
