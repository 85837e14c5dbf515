using System;
using System.Drawing;
using System.Windows.Forms;

namespace DorteRix.Controls.Bars
{
    /// <summary>
    /// One drawn element of a bar (a button, separator, grip or header button). The bar paints,
    /// hit-tests, focuses and clicks its elements only through this interface.
    /// </summary>
    internal interface IGraphicsItem
    {
        Bar Bar { get; }
        Rectangle Bounds { get; }
        BarItem Item { get; }
        bool Focusable { get; }
        bool Focused { get; set; }
        bool Selectable { get; }
        string Tip { get; }

        bool ContainsPoint(Point point);
        void Draw(Point mouseLocation, Rectangle clipRectangle, Graphics graphics);
        Cursor GetCursor(Point mouseLocation);

        /// <summary>
        /// Returns the object that performs the requested operation (IClickOperation or
        /// IDragBehavior), or null when the element does not offer it.
        /// </summary>
        object GetOperation(Type requiredOperationType);
    }
}
