/*
 * Base for the objects a bar draws and hit-tests. Each one holds its bar, the bar item it shows
 * and a fixed rectangle in bar coordinates. Subclasses supply drawing and say whether they can
 * take focus or selection, and they may override the cursor, the hit test and the operation
 * lookup.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace DorteRix.Controls.Bars
{
    internal abstract class GraphicsItemBase : IGraphicsItem
    {
        // Fields
        private Rectangle pBounds;
        private BarItem pItem;
        private Bar pBar;
        private bool pFocused;

        // Properties
        public Bar Bar
        {
            get
            {
                return (pBar);
            }
        }
        public Rectangle Bounds
        {
            get
            {
                return (pBounds);
            }
        }
        public BarItemCommand CommandItem
        {
            get
            {
                return (Item as BarItemCommand);
            }
        }

        public abstract bool Focusable
        {
            get;
        }

        /// <summary>
        /// Reads as focused only while the bar itself has keyboard focus and no child control is
        /// active; the stored flag is kept while the bar is unfocused. Setting a new value
        /// invalidates the item's bounds so it repaints.
        /// </summary>
        public bool Focused
        {
            get
            {
                if (Bar.Focused && (Bar.ActiveControl == null))
                    return (pFocused);
                else
                    return (false);
            }
            set
            {
                if (pFocused != value)
                {
                    pBar.Invalidate(this.Bounds);
                }
                pFocused = value;
            }
        }
        public BarItem Item
        {
            get
            {
                return (pItem);
            }
        }

        /// <summary>
        /// Items that are not command items have no tip and return an empty string.
        /// </summary>
        public virtual string Tip
        {
            get
            {
                if (CommandItem == null)
                    return ("");
                else
                    return (CommandItem.Tip);
            }
        }

        public abstract bool Selectable
        {
            get;
        }

        // Methods
        #region Constructor
        public GraphicsItemBase(Bar bar, BarItem item, Rectangle bounds)
        {
            pBar = bar;
            pItem = item;
            pBounds = bounds;
        }
        #endregion

        #region Public Methods
        /// <summary>
        /// Hit test against the fixed bounds; a point on the right or bottom edge falls outside,
        /// because Rectangle.Contains excludes those edges.
        /// </summary>
        public virtual bool ContainsPoint(Point point)
        {
            return (pBounds.Contains(point));
        }

        public abstract void Draw(Point MouseLocation, Rectangle clipRectangle, Graphics graphics);
        
        public virtual Cursor GetCursor(Point mouseLocation)
        {
            return (Cursors.Default);
        }

        public virtual object GetOperation(Type requiredOperationType)
        {
            return (null);
        }
        #endregion
    }
}
