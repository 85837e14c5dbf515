/*
 * A focusable button that collapses or expands the side bar. Its tooltip follows the bar's current
 * Collapsed state. The orientation passed to the visualiser is fixed in the constructor from the
 * dock side and the Collapsed state at that moment. A click reaches Perform through GetOperation
 * and toggles Collapsed, except in design mode.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

namespace DorteRix.Controls.Bars
{
    internal class SideBarCollapseExpandButton : GraphicsItemBase, IClickOperation, IControlSurfaceItemContainer
    {
        Orientation pOrientation;
        ControlSurfaceItemColor pBrush;

        public ControlSurfaceItemColor[] ControlSurfaceItemColors
        {
            // A new one-element array holding the button's colour is returned on every call.
            get { return new ControlSurfaceItemColor[] { pBrush }; }
        }

        public override bool Focusable
        {
            get { return true; }
        }

        public override bool Selectable
        {
            get { return false; }
        }

        public override string Tip
        {
            get
            {
                SideBar sb = (SideBar)Bar;
                if (sb.Collapsed)
                    return sb.TipExpand;

                return sb.TipCollapse;
            }
        }

        public SideBarCollapseExpandButton(SideBar sideBar, BarItem item, Rectangle bounds, ControlSurfaceItemColor brush)
            : base(sideBar, item, bounds)
        {
            pBrush = brush;
            // Docked right, a collapsed bar gets Left and an expanded one gets Right. With any
            // other dock the mapping is reversed: collapsed gives Right and expanded gives Left.
            if (sideBar.Dock == DockStyle.Right)
            {
                if (sideBar.Collapsed)
                {
                    pOrientation = Orientation.Left;
                    return;
                }
                pOrientation = Orientation.Right;
                return;
            }

            if (sideBar.Collapsed) { pOrientation = Orientation.Right; }
            else { pOrientation = Orientation.Left; }
        }

        public override void Draw(System.Drawing.Point MouseLocation, Rectangle clipRectangle, System.Drawing.Graphics graphics)
        {
            SideBar sideBar = (SideBar)Bar;

            if (clipRectangle.IntersectsWith(Bounds))
            {
                sideBar.SideBarVisualiser.PaintExpandCollapseButton(sideBar, graphics, Bounds, pBrush, pOrientation);
                if (sideBar.ShowFocus)
                {
                    if (Focused) { ControlPaint.DrawFocusRectangle(graphics, Bounds); }
                }
            }
        }

        public override Cursor GetCursor(System.Drawing.Point mouseLocation)
        {
            return Cursors.Hand;
        }

        public override object GetOperation(Type requiredOperationType)
        {
            // Only IClickOperation is supported; every other type returns null.
            if (requiredOperationType == typeof(IClickOperation))
                return this;

                return null;
        }

        public void Perform(Bar bar)
        {
            SideBar sideBar = (SideBar)bar;

            // In the designer a click leaves Collapsed unchanged.
            if (!sideBar.IsDesignMode)
                sideBar.Collapsed = !sideBar.Collapsed;
        }
    }
}
