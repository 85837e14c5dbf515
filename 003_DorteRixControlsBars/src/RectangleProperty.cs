/*
 * Uses reflection to find, by name, a control's rectangle property, its image property and,
 * optionally, a lock flag, so watermark glyphs can read and move the rectangle without knowing the
 * control's type. Value reads and writes the rectangle directly through reflection and repaints.
 * SetWatermarkBounds commits a final rectangle through the property descriptor, so the designer
 * records it.
 */
namespace DorteRix.Controls.Bars
{
    using System.CodeDom.Compiler;
    using System.ComponentModel;
    using System.Drawing;
    using System.Reflection;
    using System.Windows.Forms;

    internal class RectangleProperty
    {
        private Control pControl;
        private PropertyInfo pRectanglePropertyInfo;
        private PropertyInfo pImagePropertyInfo;
        private PropertyInfo pLockImagePropertyInfo;
        private System.ComponentModel.PropertyDescriptor pPropertyDescriptor;

        public RectangleProperty(Control control, string imagePropertyName, string rectanglePropertyName, string lockImagePropertyName)
        {
            this.pControl = control;
            // The rectangle and image use the default public lookup, while the lock lookup below
            // also finds non-public instance properties.
            this.pRectanglePropertyInfo = control.GetType().GetProperty(rectanglePropertyName);
            this.pImagePropertyInfo = control.GetType().GetProperty(imagePropertyName);
            // An empty name skips the lookup and leaves the lock info null.
            if (lockImagePropertyName != "")
            {
                this.pLockImagePropertyInfo = control.GetType().GetProperty(lockImagePropertyName, BindingFlags.Public | BindingFlags.Instance | BindingFlags.NonPublic);
            }
            this.pPropertyDescriptor = TypeDescriptor.GetProperties(control).Find(rectanglePropertyName, false);
        }

        public void SetWatermarkBounds(Rectangle originalBounds, Rectangle newBounds)
        {
            // The original rectangle is restored first, so the descriptor's change records a move
            // from the original bounds to the new ones rather than from the value already written
            // during the drag.
            this.pRectanglePropertyInfo.SetValue(this.pControl, originalBounds, null);
            this.pPropertyDescriptor.SetValue(this.pControl, newBounds);
            this.pControl.PerformLayout();
        }

        public Control Control
        {
            get
            {
                return this.pControl;
            }
        }

        public Image Image
        {
            get
            {
                return (Image) this.pImagePropertyInfo.GetValue(this.pControl, null);
            }
        }

        public bool Locked
        {
            get
            {
                if (this.pLockImagePropertyInfo == null)
                {
                    // Without a lock property the watermark counts as unlocked, and setting Locked
                    // does nothing.
                    return false;
                }
                return (bool) this.pLockImagePropertyInfo.GetValue(this.Control, null);
            }
            set
            {
                if (this.pLockImagePropertyInfo != null)
                {
                    this.pLockImagePropertyInfo.SetValue(this.Control, value, null);
                }
            }
        }

        public PropertyDescriptor PropertyDescriptor
        {
            get
            {
                return this.pPropertyDescriptor;
            }
        }

        public Rectangle Value
        {
            get
            {
                return (Rectangle) this.pRectanglePropertyInfo.GetValue(this.pControl, null);
            }
            set
            {
                // Written by reflection rather than through the descriptor, so no change
                // notification is raised; this serves live updates during a drag, while
                // SetWatermarkBounds records the final one.
                this.pRectanglePropertyInfo.SetValue(this.pControl, value, null);
                this.pControl.Refresh();
            }
        }
    }
}
