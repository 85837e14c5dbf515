using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Drawing;
using System.Drawing.Text;
using System.Windows.Forms;

namespace DorteRix.Controls.Bars
{
    /// <summary>
    /// Base of the bars. A bar keeps the graphics items its layout builds, paints them, and turns
    /// mouse and keyboard input into hot tracking, clicks, drags, keyboard focus and tips. Colours
    /// of items fade between states through the bar's Animator when Animate is set.
    /// </summary>
    [ToolboxItem(false)]
    public abstract class Bar : ContainerControl, ISupportInitialize
    {
        #region Nested Types

        /// <summary>
        /// The item operation the designer is busy with.
        /// </summary>
        internal enum BarItemOperation
        {
            Idle,
            Adding,
            Clearing,
            DeletingParentBar
        }

        #endregion

        #region Fields

        private bool pInitialised;
        private bool pDisableLayout;
        private BarItemOperation pCurrentBarItemOperation = BarItemOperation.Idle;

        private BarItem pSelectedItem;
        private ImageList pImageList;
        private bool pAnimate = true;
        private TextRenderingHint pTextRenderingHint = TextRenderingHint.SystemDefault;

        private List<IGraphicsItem> pGraphicsItems = new List<IGraphicsItem>();
        private IGraphicsItem pFocusedItem;
        private IGraphicsItem pHotItem;
        private IGraphicsItem pPressedItem;
        private Point pMouseDownLocation;
        private IDragBehavior pDragBehavior;

        private Animator pAnimator;

        private ToolTip pToolTip;
        private string pToolTipText = "";
        private Pen pToolTipPen;
        private Color pToolTipBackColor = SystemColors.Info;
        private Color pToolTipForeColor = SystemColors.InfoText;

        #endregion

        #region Construction

        protected Bar()
        {
            pAnimator = new Animator(this);

            pToolTip = new ToolTip();
            pToolTip.OwnerDraw = true;
            pToolTip.Draw += OnToolTipDraw;
        }

        #endregion

        #region ISupportInitialize

        /// <summary>
        /// Suspends layout and item initialisation while the designer code sets the properties.
        /// </summary>
        public void BeginInit()
        {
            Initialised = false;
        }

        /// <summary>
        /// Initialises the items set up since BeginInit and lays the bar out.
        /// </summary>
        public void EndInit()
        {
            Initialised = true;
            InitialiseControl();
            PerformLayout();
        }

        #endregion

        #region Public Properties

        /// <summary>
        /// Gets/sets if item colours fade between states.
        /// </summary>
        [Browsable(true)]
        [Category("Appearance")]
        [Description("Specifies if the colours of the buttons fade between states.")]
        [DefaultValue(true)]
        public bool Animate
        {
            get { return pAnimate; }
            set { pAnimate = value; }
        }

        /// <summary>
        /// Gets/sets the ImageList holding the item images.
        /// </summary>
        [Browsable(true)]
        [Category("Appearance")]
        [Description("The ImageList containing the images of the items.")]
        [DefaultValue(null)]
        public ImageList ImageList
        {
            get { return pImageList; }
            set
            {
                pImageList = value;
                OnImageListChanged();
            }
        }

        /// <summary>
        /// Gets/sets the selected item.
        /// </summary>
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public BarItem SelectedItem
        {
            get { return pSelectedItem; }
            set
            {
                if (pSelectedItem != value)
                {
                    BarItem oldItem = pSelectedItem;
                    pSelectedItem = value;
                    OnSelectedItemChanged(oldItem, value);
                }
            }
        }

        /// <summary>
        /// Gets/sets how text is rendered on the bar.
        /// </summary>
        [Browsable(true)]
        [Category("Appearance")]
        [Description("The quality of the text drawn on the bar.")]
        [DefaultValue(TextRenderingHint.SystemDefault)]
        public TextRenderingHint TextRenderingHint
        {
            get { return pTextRenderingHint; }
            set
            {
                pTextRenderingHint = value;
                Invalidate();
            }
        }

        #endregion

        #region Internal Properties

        internal BarItemOperation CurrentBarItemOperation
        {
            get { return pCurrentBarItemOperation; }
            set { pCurrentBarItemOperation = value; }
        }

        /// <summary>
        /// While set, layout requests are ignored.
        /// </summary>
        internal bool DisableLayout
        {
            get { return pDisableLayout; }
            set { pDisableLayout = value; }
        }

        /// <summary>
        /// Gets/sets the graphics item that has the keyboard focus.
        /// </summary>
        internal IGraphicsItem FocusedItem
        {
            get { return pFocusedItem; }
            set
            {
                if (pFocusedItem != null && pFocusedItem != value)
                {
                    pFocusedItem.Focused = false;
                }
                pFocusedItem = value;
                if (pFocusedItem != null)
                {
                    pFocusedItem.Focused = true;
                }
            }
        }

        /// <summary>
        /// The graphics items of the last layout, painted in this order.
        /// </summary>
        internal List<IGraphicsItem> GraphicsItems
        {
            get { return pGraphicsItems; }
        }

        /// <summary>
        /// Gets the graphics item under the mouse.
        /// </summary>
        internal IGraphicsItem HotGraphicsItem
        {
            get { return pHotItem; }
        }

        /// <summary>
        /// While false, layout, sizing and painting do nothing and added items are not initialised.
        /// </summary>
        internal bool Initialised
        {
            get { return pInitialised; }
            set { pInitialised = value; }
        }

        internal bool IsDesignMode
        {
            get { return DesignMode; }
        }

        /// <summary>
        /// Gets if the focused graphics item shows a focus rectangle.
        /// </summary>
        internal bool ShowFocus
        {
            get { return Focused && ShowFocusCues; }
        }

        internal Color ToolTipBackColor
        {
            get { return pToolTipBackColor; }
            set { pToolTipBackColor = value; }
        }

        internal Color ToolTipForeColor
        {
            get { return pToolTipForeColor; }
            set
            {
                pToolTipForeColor = value;
                if (pToolTip != null)
                    pToolTip.ForeColor = value;
            }
        }

        internal Pen ToolTipPen
        {
            get { return pToolTipPen; }
            set { pToolTipPen = value; }
        }

        #endregion

        #region Virtual Members

        /// <summary>
        /// Creates the behaviour that drags the given graphics item; null when it cannot be dragged.
        /// </summary>
        internal virtual IDragBehavior CreateBarItemDragBehavior(IGraphicsItem graphicsItem)
        {
            return null;
        }

        internal virtual Rectangle GetItemBounds(BarItem item)
        {
            IGraphicsItem[] graphicsItems = item.GraphicsItems;
            return graphicsItems.Length > 0 ? graphicsItems[0].Bounds : Rectangle.Empty;
        }

        /// <summary>
        /// The index an item dropped at the point would get.
        /// </summary>
        internal virtual int GetItemDropIndex(Point point)
        {
            return 0;
        }

        /// <summary>
        /// Called when the bar finishes its initialisation: hot, pressed and focused elements of an
        /// earlier layout are forgotten.
        /// </summary>
        internal virtual void InitialiseControl()
        {
            pHotItem = null;
            pPressedItem = null;
            pFocusedItem = null;
        }

        /// <summary>
        /// The item whose graphics item contains the point, or null.
        /// </summary>
        public virtual BarItem ItemFromPoint(Point point)
        {
            IGraphicsItem graphicsItem = GraphicsItemFromPoint(point);
            return graphicsItem != null ? graphicsItem.Item : null;
        }

        /// <summary>
        /// True when the bar handles the mouse at the point itself, also in the designer.
        /// </summary>
        internal virtual bool MouseInputRequired(Point point)
        {
            return GraphicsItemFromPoint(point) != null;
        }

        internal virtual void OnImageListChanged()
        {
            Invalidate();
        }

        /// <summary>
        /// Called when the mouse leaves a graphics item: it returns to its resting colour, which
        /// for the button of the selected item is the checked colour.
        /// </summary>
        internal virtual void OnItemCold(IGraphicsItem item)
        {
            bool selected = (item.Item != null) && (item.Item == SelectedItem);
            TransitionColor(item, selected ? ControlSurfaceState.Checked : ControlSurfaceState.Cold);
            UpdateToolTip(null);
        }

        internal virtual void OnItemEnabled(BarItem item)
        {
        }

        /// <summary>
        /// Called when the mouse moves onto a graphics item: it takes the hot colour and shows its
        /// tip.
        /// </summary>
        internal virtual void OnItemHot(IGraphicsItem item)
        {
            TransitionColor(item, ControlSurfaceState.Hot);
            UpdateToolTip(item);
        }

        /// <summary>
        /// Called when a bar item is set visible or hidden; a hidden item's elements stop being hot,
        /// pressed or focused.
        /// </summary>
        internal virtual void OnItemVisible(BarItem item)
        {
            if (!item.Visible)
            {
                if (pHotItem != null && pHotItem.Item == item) pHotItem = null;
                if (pPressedItem != null && pPressedItem.Item == item) pPressedItem = null;
                if (pFocusedItem != null && pFocusedItem.Item == item) FocusedItem = null;
            }
        }

        internal virtual void OnSelectedItemChanged(BarItem oldItem, BarItem newItem)
        {
            Invalidate();
        }

        #endregion

        #region Configuration Hooks

        /// <summary>
        /// Extra types a bar stores in its configuration file; the base bar stores none.
        /// </summary>
        internal virtual List<Type> GetResetTypes()
        {
            return new List<Type>();
        }

        internal virtual void OnLoadConfiguration(ConfigurationInformation configurationInformation)
        {
        }

        internal virtual void OnSaveConfiguration(ConfigurationInformation configurationInformation)
        {
        }

        #endregion

        #region Internal Methods

        internal object GetDesignTimeService(Type serviceType)
        {
            return GetService(serviceType);
        }

        /// <summary>
        /// The topmost graphics item containing the point, or null.
        /// </summary>
        internal IGraphicsItem GraphicsItemFromPoint(Point point)
        {
            for (int i = pGraphicsItems.Count - 1; i >= 0; i--)
            {
                IGraphicsItem graphicsItem = pGraphicsItems[i];
                if (graphicsItem != null && graphicsItem.ContainsPoint(point))
                    return graphicsItem;
            }
            return null;
        }

        /// <summary>
        /// Moves item to newIndex, an insertion point in the current order (so the slot after the
        /// last item is Count), and numbers the items again. In the designer the new indexes are
        /// set through their property descriptors in one transaction.
        /// </summary>
        internal void MoveBarItem<TBarItem>(Bar bar, TBarItem item, int newIndex, BarItemCollection<TBarItem> items) where TBarItem : BarItem
        {
            int oldIndex = items.IndexOf(item);
            if (oldIndex < 0 || newIndex < 0)
                return;

            if (newIndex > oldIndex)
                newIndex--;
            if (newIndex >= items.Count)
                newIndex = items.Count - 1;
            if (newIndex == oldIndex)
                return;

            List<TBarItem> order = new List<TBarItem>();
            foreach (TBarItem member in items)
                order.Add(member);
            order.RemoveAt(oldIndex);
            order.Insert(newIndex, item);

            DesignerTransaction designerTransaction = null;
            PropertyDescriptor indexDescriptor = null;
            if (bar.IsDesignMode)
            {
                IDesignerHost designerHost = (IDesignerHost)bar.GetDesignTimeService(typeof(IDesignerHost));
                indexDescriptor = TypeDescriptor.GetProperties(typeof(BarItem)).Find("Index", false);
                if (designerHost != null)
                    designerTransaction = designerHost.CreateTransaction("Move " + item.Name);
            }

            bar.DisableLayout = true;
            try
            {
                for (int i = 0; i < order.Count; i++)
                {
                    if (order[i].Index != i)
                    {
                        if (indexDescriptor != null)
                            indexDescriptor.SetValue(order[i], i);
                        else
                            order[i].Index = i;
                    }
                }
            }
            finally
            {
                bar.DisableLayout = false;
                if (designerTransaction != null)
                    designerTransaction.Commit();
            }

            items.SortOnIndex();
            bar.PerformLayout();
        }

        /// <summary>
        /// Called after an item joined the bar's items. The first item added to a bar without a
        /// selection becomes the selected item.
        /// </summary>
        internal void OnItemAdded(int count)
        {
            if (Initialised && !IsDesignMode && SelectedItem == null && count == 1)
            {
                IList items = GetType().GetProperty("Items").GetValue(this, null) as IList;
                if (items != null && items.Count == 1)
                {
                    BarItem item = (BarItem)items[0];
                    if (item.Visible && item.Enabled)
                        SelectedItem = item;
                }
            }
        }

        /// <summary>
        /// Sets the state of the colours of a graphics item and repaints it, fading when Animate
        /// is set.
        /// </summary>
        internal void TransitionColor(IGraphicsItem graphicsItem, ControlSurfaceState state)
        {
            IControlSurfaceItemContainer container = graphicsItem as IControlSurfaceItemContainer;
            if (container != null)
            {
                foreach (ControlSurfaceItemColor color in container.ControlSurfaceItemColors)
                {
                    color.SetState(state);
                    if (Animate)
                        pAnimator.AddAnimationEffect(new GraphicsItemEffect(graphicsItem.Bounds, color));
                    else
                        color.End();
                }
            }
            Invalidate(graphicsItem.Bounds);
        }

        /// <summary>
        /// Brings the control shown for an item in front of its siblings.
        /// </summary>
        internal void UpdateExternalControlZOrder(Control control)
        {
            control.BringToFront();
        }

        #endregion

        #region Mouse and Keyboard

        /// <summary>
        /// Acts on a click on a graphics item: an item with its own click operation performs it;
        /// otherwise the enabled item of a selectable element raises Click and becomes the
        /// selected item (in the designer it is selected as a component, Shift toggling).
        /// </summary>
        private void PerformClick(IGraphicsItem graphicsItem)
        {
            IClickOperation clickOperation = graphicsItem.GetOperation(typeof(IClickOperation)) as IClickOperation;
            if (clickOperation != null)
            {
                clickOperation.Perform(this);
                return;
            }

            BarItem item = graphicsItem.Item;
            if (!graphicsItem.Selectable || item == null || !item.Enabled)
                return;

            if (DesignMode)
            {
                ISelectionService selectionService = (ISelectionService)GetService(typeof(ISelectionService));
                if (selectionService != null)
                {
                    IComponent[] components = { item };
                    if ((ModifierKeys & Keys.Shift) == Keys.Shift)
                        selectionService.SetSelectedComponents(components, SelectionTypes.Toggle);
                    else
                        selectionService.SetSelectedComponents(components);
                }
                SelectedItem = item;
                Invalidate();
            }
            else
            {
                BarItemCommand commandItem = item as BarItemCommand;
                if (commandItem != null)
                    commandItem.FireClickEvent(EventArgs.Empty);
                SelectedItem = item;
            }
        }

        /// <summary>
        /// Graphics items are rebuilt by every layout, so one kept from before may be gone.
        /// </summary>
        private bool IsCurrent(IGraphicsItem graphicsItem)
        {
            return (graphicsItem != null) && pGraphicsItems.Contains(graphicsItem);
        }

        private void SetHotItem(IGraphicsItem graphicsItem)
        {
            IGraphicsItem oldItem = pHotItem;
            pHotItem = graphicsItem;

            if (IsCurrent(oldItem))
                OnItemCold(oldItem);
            else if (graphicsItem == null)
                UpdateToolTip(null);

            if (graphicsItem != null)
                OnItemHot(graphicsItem);
        }

        private void CancelDrag()
        {
            if (pDragBehavior != null)
            {
                IDragBehavior dragBehavior = pDragBehavior;
                pDragBehavior = null;
                pPressedItem = null;
                dragBehavior.Cancel();
                Capture = false;
                PerformLayout();
                Invalidate();
            }
        }

        private void MoveFocus(int step)
        {
            List<IGraphicsItem> focusable = new List<IGraphicsItem>();
            foreach (IGraphicsItem graphicsItem in pGraphicsItems)
            {
                if (graphicsItem.Focusable)
                    focusable.Add(graphicsItem);
            }
            if (focusable.Count == 0)
                return;

            int index = focusable.IndexOf(pFocusedItem);
            if (index < 0 && pFocusedItem != null && pFocusedItem.Item != null)
            {
                // The focused element is from an earlier layout: find the new one of its item.
                index = focusable.FindIndex(delegate(IGraphicsItem candidate) { return candidate.Item == pFocusedItem.Item; });
            }

            if (index < 0)
                index = step > 0 ? 0 : focusable.Count - 1;
            else
                index = Math.Max(0, Math.Min(focusable.Count - 1, index + step));

            FocusedItem = focusable[index];
            Invalidate();
        }

        protected override bool IsInputKey(Keys keyData)
        {
            switch (keyData)
            {
                case Keys.Up:
                case Keys.Down:
                case Keys.Left:
                case Keys.Right:
                    return true;
                case Keys.Enter:
                    return IsCurrent(pFocusedItem);
                case Keys.Escape:
                    return pDragBehavior != null;
            }
            return base.IsInputKey(keyData);
        }

        protected override void OnKeyDown(KeyEventArgs e)
        {
            base.OnKeyDown(e);
            switch (e.KeyCode)
            {
                case Keys.Up:
                case Keys.Left:
                    MoveFocus(-1);
                    e.Handled = true;
                    break;
                case Keys.Down:
                case Keys.Right:
                    MoveFocus(1);
                    e.Handled = true;
                    break;
                case Keys.Enter:
                case Keys.Space:
                    if (IsCurrent(pFocusedItem))
                    {
                        PerformClick(pFocusedItem);
                        e.Handled = true;
                    }
                    break;
                case Keys.Escape:
                    CancelDrag();
                    break;
            }
        }

        protected override void OnGotFocus(EventArgs e)
        {
            base.OnGotFocus(e);
            Invalidate();
        }

        protected override void OnLostFocus(EventArgs e)
        {
            base.OnLostFocus(e);
            Invalidate();
        }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            base.OnMouseDown(e);
            if (e.Button != MouseButtons.Left)
                return;

            if (!Focused && CanFocus && !DesignMode)
                Focus();

            pMouseDownLocation = e.Location;
            pPressedItem = GraphicsItemFromPoint(e.Location);
            if (pPressedItem != null)
            {
                TransitionColor(pPressedItem, ControlSurfaceState.Pressed);
                if (pPressedItem.Focusable)
                    FocusedItem = pPressedItem;
            }
        }

        protected override void OnMouseMove(MouseEventArgs e)
        {
            base.OnMouseMove(e);

            if (pDragBehavior != null)
            {
                pDragBehavior.Update(e.Location);
                return;
            }

            if (pPressedItem != null && (e.Button & MouseButtons.Left) == MouseButtons.Left)
            {
                Size dragSize = SystemInformation.DragSize;
                if (Math.Abs(e.X - pMouseDownLocation.X) > dragSize.Width / 2 || Math.Abs(e.Y - pMouseDownLocation.Y) > dragSize.Height / 2)
                {
                    IDragBehavior dragBehavior = pPressedItem.GetOperation(typeof(IDragBehavior)) as IDragBehavior;
                    if (dragBehavior == null)
                        dragBehavior = CreateBarItemDragBehavior(pPressedItem);
                    if (dragBehavior != null)
                    {
                        TransitionColor(pPressedItem, (pPressedItem.Item != null && pPressedItem.Item == SelectedItem) ? ControlSurfaceState.Checked : ControlSurfaceState.Cold);
                        UpdateToolTip(null);
                        pDragBehavior = dragBehavior;
                        Capture = true;
                        dragBehavior.Start(pPressedItem, pMouseDownLocation);
                        dragBehavior.Update(e.Location);
                        return;
                    }
                }
            }

            IGraphicsItem graphicsItem = GraphicsItemFromPoint(e.Location);
            if (graphicsItem != pHotItem)
                SetHotItem(graphicsItem);

            Cursor = (graphicsItem != null) ? graphicsItem.GetCursor(e.Location) : Cursors.Default;
        }

        protected override void OnMouseUp(MouseEventArgs e)
        {
            base.OnMouseUp(e);
            if (e.Button != MouseButtons.Left)
                return;

            if (pDragBehavior != null)
            {
                IDragBehavior dragBehavior = pDragBehavior;
                pDragBehavior = null;
                pPressedItem = null;
                Capture = false;
                dragBehavior.End();
                Invalidate();
                return;
            }

            IGraphicsItem pressedItem = pPressedItem;
            pPressedItem = null;
            if (IsCurrent(pressedItem))
            {
                bool selected = (pressedItem.Item != null) && (pressedItem.Item == SelectedItem);
                TransitionColor(pressedItem, pressedItem == pHotItem ? ControlSurfaceState.Hot : (selected ? ControlSurfaceState.Checked : ControlSurfaceState.Cold));
                if (pressedItem.ContainsPoint(e.Location))
                    PerformClick(pressedItem);
            }
        }

        protected override void OnMouseLeave(EventArgs e)
        {
            base.OnMouseLeave(e);
            if (pDragBehavior == null)
            {
                SetHotItem(null);
                Cursor = Cursors.Default;
            }
        }

        protected override void OnMouseCaptureChanged(EventArgs e)
        {
            base.OnMouseCaptureChanged(e);
            if (pDragBehavior != null && !Capture)
                CancelDrag();
        }

        #endregion

        #region Painting

        /// <summary>
        /// Paints the graphics items over what the derived bar drew, then the feedback of a drag.
        /// </summary>
        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            if (!Initialised)
                return;

            try
            {
                Point mouseLocation = PointToClient(Cursor.Position);
                foreach (IGraphicsItem graphicsItem in pGraphicsItems.ToArray())
                {
                    if (graphicsItem != null)
                        graphicsItem.Draw(mouseLocation, e.ClipRectangle, e.Graphics);
                }

                if (pDragBehavior != null)
                    pDragBehavior.Paint(e.Graphics, e.ClipRectangle);
            }
            catch (Exception ex)
            {
                ExceptionHandler.Process(ex);
            }
        }

        #endregion

        #region Tool Tips

        private void UpdateToolTip(IGraphicsItem graphicsItem)
        {
            if (pToolTip == null)
                return;
            string tip = (graphicsItem != null && !DesignMode) ? (graphicsItem.Tip ?? "") : "";
            if (tip != pToolTipText)
            {
                pToolTipText = tip;
                pToolTip.SetToolTip(this, tip);
            }
        }

        private void OnToolTipDraw(object sender, DrawToolTipEventArgs e)
        {
            try
            {
                Pen pen = pToolTipPen ?? SystemPens.InfoText;
                DrawingUtilities.DrawGradientTip(e, pen, ToolTipBackColor);
            }
            catch (Exception ex)
            {
                ExceptionHandler.Process(ex);
            }
        }

        #endregion

        protected override void Dispose(bool disposing)
        {
            if (disposing && pToolTip != null)
            {
                pToolTip.Dispose();
                pToolTip = null;
            }
            base.Dispose(disposing);
        }
    }
}
