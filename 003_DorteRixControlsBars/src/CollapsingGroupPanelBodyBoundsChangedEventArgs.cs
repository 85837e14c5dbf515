/*
 * Event data holding one rectangle, fixed by the constructor and readable only through Bounds.
 */
using System;

namespace DorteRix.Controls.Bars
{
    public class CollapsingGroupPanelBodyBoundsChangedEventArgs : EventArgs
    {
        #region Instance Variables
        private System.Drawing.Rectangle pBounds;

        /// <summary>
        /// Read-only: no setter exists, so handlers cannot change the rectangle.
        /// </summary>
        public System.Drawing.Rectangle Bounds
        {
            get { return pBounds; }
        }

        public CollapsingGroupPanelBodyBoundsChangedEventArgs(System.Drawing.Rectangle bounds)
        {
            pBounds = bounds;
        }
        #endregion
    }
}
