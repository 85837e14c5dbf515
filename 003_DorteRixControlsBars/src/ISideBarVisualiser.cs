/*
 * Separates the drawing of a SideBar from its look. Each method takes the bar being drawn, and the
 * Paint methods draw into the given Graphics, with a ControlSurfaceItemColor passing in the
 * colours for a button's current state.
 */
using System.Drawing;

namespace DorteRix.Controls.Bars
{
    /// <summary>
    /// Draws the parts of a SideBar in one visual style (see SideBarVisualiserManager).
    /// </summary>
    internal interface ISideBarVisualiser
    {
        /// <summary>
        /// The only member that returns a value instead of painting.
        /// </summary>
        Color GetFooterBackColor(SideBar sideBar);
        void PaintBorder(SideBar sideBar, Graphics graphics, Rectangle bounds);
        void PaintButtonBackground(SideBar sideBar, Graphics graphics, Rectangle bounds, ControlSurfaceItemColor color);
        void PaintExpandCollapseButton(SideBar sideBar, Graphics graphics, Rectangle bounds, ControlSurfaceItemColor color, Orientation orientation);
        void PaintFooter(SideBar sideBar, Graphics graphics);
        void PaintHeader(SideBar sideBar, Graphics graphics);
        void PaintMenuButtonGlyph(SideBar sideBar, Graphics graphics, Rectangle bounds);
        void PaintSeparator(SideBar sideBar, Graphics graphics, Point start, Point end);
    }
}
