/*
 * Common base for side bar buttons. It stores the foreground and background surface colors and
 * exposes them as one array, foreground first, through IControlSurfaceItemContainer.
 */
using System.Drawing;

namespace DorteRix.Controls.Bars
{
    internal abstract class SideBarButton : GraphicsItemBase, IControlSurfaceItemContainer
    {
        // Fields
        private ControlSurfaceItemColor pForeColor;
        private ControlSurfaceItemColor pBackColor;
        private ControlSurfaceItemColor[] pControlSurfaceColorItems;

        // Properties
        protected ControlSurfaceItemColor BackColor
        {
            get
            {
                return (pBackColor);
            }
        }
        public ControlSurfaceItemColor[] ControlSurfaceItemColors
        {
            get
            {
                return (pControlSurfaceColorItems);
            }
        }

        /// <summary>
        /// A button with no item can take focus; otherwise only an enabled, visible item can.
        /// </summary>
        public override bool Focusable
        {
            get
            {
                if (Item == null)
                    return (true);
                if (!Item.Enabled)
                    return (false);
                else
                    return (Item.Visible);
            }
        }

        protected ControlSurfaceItemColor ForeColor
        {
            get
            {
                return (pForeColor);
            }
        }
        /// <summary>
        /// Every side bar button can be selected, whatever its item's state.
        /// </summary>
        public override bool Selectable
        {
            get
            {
                return (true);
            }
        }

        // Methods
        #region Constructor
        public SideBarButton(SideBar sideBar, SideBarItem item, Rectangle bounds, ControlSurfaceItemColor foreColor, ControlSurfaceItemColor backColor) : base(sideBar, item, bounds)
        {
            ControlSurfaceItemColor[] colorItems;

            pForeColor = foreColor;
            pBackColor = backColor;

            // The array order is fixed: index 0 holds the foreground color and index 1 the
            // background color.
            colorItems = new ControlSurfaceItemColor[2] { pForeColor, pBackColor };
            pControlSurfaceColorItems = colorItems;
        }
        #endregion
    }
}
