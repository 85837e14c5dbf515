/*
 * Paints the narrow panel shown when the side bar is collapsed: a uniform tinted background, white
 * highlight lines on the left and top edges, a border line along the bottom, and the selected
 * item's text running bottom to top. Clicking it while an item is selected raises the
 * navigation-panel-clicked notification and, if ShowCollapsedPanelWhenClicked is set, opens the
 * navigation pane window. When nothing is selected, no text is drawn and a click does nothing.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

namespace DorteRix.Controls.Bars
{
    internal class SideBarCollapsedPanel : GraphicsItemBase, IControlSurfaceItemContainer, IClickOperation
    {
        ControlSurfaceItemColor pForeColor;
        ControlSurfaceItemColor pBackColor;
        /// <summary>
        /// Built once in the constructor, holding the fore colour then the back colour;
        /// ControlSurfaceItemColors returns this same array.
        /// </summary>
        ControlSurfaceItemColor[] pControlSurfaceColorItems;

        public ControlSurfaceItemColor[] ControlSurfaceItemColors
        {
            get { return pControlSurfaceColorItems; }
        }

        public override bool Focusable
        {
            get { return true; }
        }

        public override bool Selectable
        {
            get { return false; }
        }

        public SideBarCollapsedPanel(SideBar sideBar, Rectangle bounds, ControlSurfaceItemColor foreColor, ControlSurfaceItemColor backColor)
            : base(sideBar, null, bounds)
        {
            pForeColor = foreColor;
            pBackColor = backColor;
            pControlSurfaceColorItems = new ControlSurfaceItemColor[] { pForeColor, pBackColor };
        }

        LinearGradientBrush CreateBackgroundBrush()
        {
            Rectangle bounds = Bounds;
            bounds.Inflate(1, 1);
            LinearGradientBrush brush = new LinearGradientBrush(bounds, Color.White,
                pBackColor.CurrentColor, 90f);

            Blend blend = new Blend();
            blend.Positions = new float[] { (float)0.0, (float)1.0 };
            // Both blend factors are 0.60, so the whole fill is a flat colour 60% of the way from
            // white to the back colour rather than a visible gradient.
            blend.Factors = new float[] { (float)0.60, (float)0.60 };
            brush.Blend = blend;

            return brush;
        }

        public override void Draw(Point mouseLocation, Rectangle clipRectangle, System.Drawing.Graphics graphics)
        {
            // The test uses the graphics clip bounds rather than the clipRectangle argument.
            if (graphics.ClipBounds.IntersectsWith(Bounds))
            {
              graphics.SmoothingMode = SmoothingMode.None;
              // Create brush:
              LinearGradientBrush brush = CreateBackgroundBrush();

              DrawBackground(graphics, brush);
              DrawText(graphics);
              brush.Dispose();
            }
        }

        void DrawBackground(Graphics graphics, LinearGradientBrush brush)
        {
            SideBar sideBar = (SideBar)Bar;
            graphics.FillRectangle(brush, Bounds);

            // Highlight:
            graphics.DrawLine(Pens.White, 
                Bounds.Left, Bounds.Bottom - 1,
                Bounds.Left, Bounds.Top);

            graphics.DrawLine(Pens.White, 
                Bounds.Left, Bounds.Top,
                Bounds.Right - 1, Bounds.Top);

            // Border:
            Pen borderPen = new Pen(sideBar.ButtonBackColor);
            // The bottom border uses the side bar's ButtonBackColor, not this panel's own colours.
            graphics.DrawLine(borderPen, Bounds.Left, Bounds.Bottom - 1,
                Bounds.Right - 1, Bounds.Bottom - 1);
        }

        void DrawText(Graphics graphics)
        {
            SideBar sideBar = (SideBar)Bar;
            StringFormat format = new StringFormat(StringFormat.GenericTypographic);
            format.Alignment = StringAlignment.Center;
            format.LineAlignment = StringAlignment.Center;

            // Width and height are swapped because the text is laid out in rotated space. A panel
            // 32 wide and 400 tall gives a 392 by 24 text area.
            Rectangle imageRect = new Rectangle(0, 0, Bounds.Height - 8, Bounds.Width - 8);

            // Rotate and translate:
            graphics.RotateTransform(-90);
            // With these transforms a point (x, y) lands at (Left + 4 + y, Bottom - 4 - x). The
            // text area therefore covers the bounds inset by 4 pixels on each side, and its text
            // runs upward from the bottom.
            graphics.TranslateTransform(-Bounds.Bottom + 4, Bounds.Left + 4);
            if (sideBar.SelectedItem != null)
                graphics.DrawString(sideBar.SelectedItem.Text, sideBar.TitleFont,
                    new SolidBrush(sideBar.TitleForeColor), imageRect, format);

            if (sideBar.ShowFocus)
            {
                if (Focused) { ControlPaint.DrawFocusRectangle(graphics, imageRect); }
            }
            // ResetTransform clears the whole world transform, not only the rotation and
            // translation set above.
            graphics.ResetTransform();
        }

        public override Cursor GetCursor(System.Drawing.Point mouseLocation)
        {
            // Design mode shows the default cursor because a click there has no visible effect for
            // the user.
            if (Bar.IsDesignMode)
                return Cursors.Default;
            else
                return Cursors.Hand;
        }

        public override object GetOperation(Type requiredOperationType)
        {
            if (requiredOperationType == typeof(IClickOperation))
                return this;

            return null;
        }

        public void Perform(Bar bar)
        {
            SideBar sideBar = bar as SideBar;
            // With no selected item, neither the notification nor the pane window is triggered.
            if (sideBar.SelectedItem != null)
            {
                sideBar.RaiseNavigationPanelClicked();
                if (sideBar.ShowCollapsedPanelWhenClicked)
                    sideBar.ShowNavigationPaneWindow();
            }
        }
    }
}
