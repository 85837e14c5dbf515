/*
 * Design-time behaviour for a bar control and its items inside the forms designer. It adds, clears
 * and edits items inside designer transactions, selects items by dragging a rectangle, and decides
 * which clicks reach the bar itself. From Initialize until Dispose it listens to the selection and
 * component-change services. Items pasted into the bar are gathered while the paste transaction is
 * open and moved into place when it closes. Items re-created by an undo are reselected once the
 * undo finishes, and removing the bar destroys its items. The bar's CurrentBarItemOperation value
 * tells those handlers which bulk operation is running, so they can skip per-item work.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Diagnostics;
using System.Drawing;
using System.Drawing.Design;
using System.Windows.Forms;
using System.Windows.Forms.Design;

namespace DorteRix.Controls.Bars
{
	#region BarDesigner Class

	/// <summary>
	/// TBar is the designed control and TBarItem is the item type it holds. The designer reaches
	/// the bar's Items property by reflection, so TBar must expose Items as a
	/// BarItemCollection&lt;TBarItem&gt;.
	/// </summary>
	internal class BarDesigner<TBar, TBarItem> : ParentControlDesigner, IServiceProvider where TBar : Bar where TBarItem : BarItem, new()
	{
		#region Private Instance Fields

		/// <summary>
		/// The designed component cast to TBar. It is set in Initialize and used by nearly every
		/// other member.
		/// </summary>
		private TBar pBar;
		/// <summary>
		/// Drag start in bar client coordinates, recorded by OnMouseDragBegin and read by
		/// OnMouseDragEnd.
		/// </summary>
		private Point pDragStartPoint;
		/// <summary>
		/// True between drag begin and drag end; while it is set, GetHitTest returns false so the
		/// designer keeps the drag.
		/// </summary>
		private bool pBusyDragging;

		#endregion

		#region Public Instance Properties

		/// <summary>
		/// Adds the bar's items to the base list, so designer operations that act on associated
		/// components, such as copying the bar, carry its items with it.
		/// </summary>
		public override ICollection AssociatedComponents
		{
			get 
			{
				ArrayList additionalItems = new ArrayList(base.AssociatedComponents);

				foreach(TBarItem barItem in GetItems(pBar))
				{
					additionalItems.Add(barItem);
				}

				return additionalItems; 
			}
		}

		/// <summary>
		/// The getter always reports false, so no grid is drawn on the bar; a value that is set is
		/// still passed to the base.
		/// </summary>
		protected override bool DrawGrid
		{
			get 
			{
				return false;
			}
			set
			{
				base.DrawGrid = value;
			}
		}
        #endregion

        #region Public Instance Methods

        #region Commands

        #region AddCommand()

        /// <summary>
        /// Creates one item of barItemType through BarItemFactory inside a transaction and then
        /// selects it. The operation is set to Adding so that OnComponentAdded leaves the new item
        /// alone instead of treating it as a paste. The finally block resumes layout, commits,
        /// selects and returns to Idle even when creation throws; in that case newBarItem stays
        /// null and SelectBarItem does nothing.
        /// </summary>
        public void AddCommand(Type barItemType)
		{
            TBarItem newBarItem = default(TBarItem); ;
			DesignerTransaction designerTransaction = null;
			
			try
			{
				pBar.CurrentBarItemOperation = Bar.BarItemOperation.Adding;
				pBar.SuspendLayout();
				
                IDesignerHost designerHost = (IDesignerHost)GetService(typeof(IDesignerHost));
				designerTransaction = designerHost.CreateTransaction("Add " + typeof(TBarItem).Name);

                newBarItem = (TBarItem)BarItemFactory.CreateItem(pBar, barItemType);
            }
            finally
            {
                pBar.ResumeLayout(false);
                pBar.PerformLayout();

                if (designerTransaction != null)
                {
                    designerTransaction.Commit();
                }

                SelectBarItem(newBarItem);
                pBar.CurrentBarItemOperation = Bar.BarItemOperation.Idle;
            }
		}
		#endregion

		#region Clear()

		/// <summary>
		/// Destroys every item within one transaction. The Clearing operation makes
		/// OnComponentRemoving skip renumbering the remaining items after each removal.
		/// </summary>
		public void Clear()
		{
			DesignerTransaction designerTransaction = null;

			try
			{
				pBar.CurrentBarItemOperation = Bar.BarItemOperation.Clearing;
				pBar.SuspendLayout();
				
				IDesignerHost designerHost = (IDesignerHost)GetService(typeof(IDesignerHost));
				designerTransaction = designerHost.CreateTransaction("Clear " + pBar.Name);

				// Always destroys the first item. The ComponentRemoving handler takes that item
				// out of the collection, which is what shrinks the count and ends the loop.
				while (GetItems(pBar).Count > 0)
				{
					designerHost.DestroyComponent(GetItems(pBar)[0]);
				}
			}
			finally
			{
				pBar.CurrentBarItemOperation = Bar.BarItemOperation.Idle;
				pBar.ResumeLayout(false);
				pBar.PerformLayout();
				
				if (designerTransaction != null)
				{
					designerTransaction.Commit();
				}
			}
        }

        #endregion

        #region EditItems()

        /// <summary>
        /// Opens the Items property's UITypeEditor on the bar's collection. It passes a context
        /// built from the site's container, the bar, the property descriptor and a service provider
        /// that wraps this designer.
        /// </summary>
        public void EditItems()
		{			
			BarItemCollectionEditor barItemCollectionEditor = new BarItemCollectionEditor(typeof(TBarItem));

            PropertyDescriptor itemsPropertyDescriptor = TypeDescriptor.GetProperties(pBar).Find("Items", true);
            BarServiceProvider barServiceProvider = new BarServiceProvider(this);
            BarContext barContext = new BarContext(Control.Site.Container, pBar, itemsPropertyDescriptor, barServiceProvider);

			BarItemCollection<TBarItem> items = (BarItemCollection<TBarItem>)((UITypeEditor)itemsPropertyDescriptor.GetEditor(typeof(UITypeEditor))).EditValue(barContext, barServiceProvider, GetItems(pBar));
        }
		#endregion

		#region GetService()

		/// <summary>
		/// Makes the protected designer GetService public to satisfy IServiceProvider, so
		/// BarServiceProvider can resolve services through this designer.
		/// </summary>
		public new object GetService(Type type)
		{
			return base.GetService(type);
		}

		#endregion

		#region OnMouseDragBegin()

		/// <summary>
		/// x and y arrive in screen coordinates and are stored in bar client coordinates.
		/// </summary>
		protected override void OnMouseDragBegin(int x, int y)
		{
			try
			{
				base.OnMouseDragBegin(x, y);
                pDragStartPoint = pBar.PointToClient(new Point(x, y));
                pBusyDragging = true;
			}
			catch(Exception exception)
			{
				ExceptionHandler.Process(exception);
			}
		}
		#endregion

		#region OnMouseDragEnd()

		/// <summary>
		/// Ends a rectangle drag. Unless the drag was cancelled, every item whose non-empty bounds
		/// intersect the dragged rectangle becomes the selection.
		/// </summary>
		protected override void OnMouseDragEnd(bool cancel)
		{
			try
			{
                pBusyDragging = false;
				base.OnMouseDragEnd(cancel);

				if (!cancel)
				{
					Point dragEndPoint = pBar.PointToClient(System.Windows.Forms.Cursor.Position);

					// A drag whose LayoutUtility.Distance is 5 or less counts as a click and
					// selects nothing here.
					if (LayoutUtility.Distance(pDragStartPoint, dragEndPoint) > 5)
					{
						// The rectangle is normalised whatever the drag direction: a start of
						// (10,40) and an end of (60,20) give x 10, y 20, width 50 and height 20.
						int x = Math.Min(pDragStartPoint.X, dragEndPoint.X);
						int y = Math.Min(pDragStartPoint.Y, dragEndPoint.Y);
						int width = Math.Abs(pDragStartPoint.X - dragEndPoint.X);
						int height = Math.Abs(pDragStartPoint.Y - dragEndPoint.Y);

						Rectangle selectionRectangle = new Rectangle(x, y, width, height);


						ArrayList selectedItems = new ArrayList();

						foreach (TBarItem barItem in GetItems(pBar))
						{
							Rectangle r = pBar.GetItemBounds(barItem);
							if ((r != Rectangle.Empty) && r.IntersectsWith(selectionRectangle))
							{
								selectedItems.Add(barItem);
							}
						}

						if (selectedItems.Count > 0)
						{
							ISelectionService selectionService = (ISelectionService)GetService(typeof(ISelectionService));
							selectionService.SetSelectedComponents(selectedItems);
							
							pBar.Invalidate();
						}
					}
				}
			}
			catch(Exception exception)
			{
				ExceptionHandler.Process(exception);
			}
		}
        #endregion 

        #region GetHitTest()

        /// <summary>
        /// Returning true lets a click reach the bar at design time. That happens only when no drag
        /// is running, Ctrl is not held, and the point is over an item or over an area the bar
        /// reports as needing mouse input. The point is converted from screen to client coordinates
        /// first. Otherwise the designer handles the click, so holding Ctrl hands every click to
        /// the designer.
        /// </summary>
        protected override bool GetHitTest(Point point)
        {
            bool hitTest = false;
            try
            {
                if (!pBusyDragging)
                {
                    if ((System.Windows.Forms.Control.ModifierKeys & Keys.Control) != Keys.Control)
                    {
                        Point p = pBar.PointToClient(point);
                        hitTest = ((pBar.ItemFromPoint(p) != null) || pBar.MouseInputRequired(p));
                    }
                }
            }
            catch (Exception exception)
            {
                ExceptionHandler.Process(exception);
            }
            return hitTest;
        }
        #endregion 

        #region Initialize()

        /// <summary>
        /// pBar is set before the base call. AttachEvents runs after it because GetService resolves
        /// through the component's site, which base.Initialize records.
        /// </summary>
        public override void Initialize(IComponent component)
		{
			pBar = component as TBar;
			base.Initialize(component);

            AttachEvents();
		}
		#endregion

		#endregion

		#region Style Methods

		#region ApplyStyle()

		/// <summary>
		/// Loads the saved style for this control type through StyleManager, with OnStyleApplied as
		/// the completion callback.
		/// </summary>
		public void ApplyStyle()
		{
			try
			{
				IDesignerHost designerHost = (IDesignerHost)GetService(typeof(IDesignerHost));
				StyleManager.ApplyStyle(pBar, designerHost, new StyleManager.StyleAppliedCallback(OnStyleApplied));
			}
			catch(Exception exception)
			{
				ExceptionHandler.Process(exception);
			}
		}
		#endregion

		#region OnStyleApplied() - virtual method

		/// <summary>
		/// Hook for subclasses. StyleManager calls it when ApplyStyle finishes, whether or not a
		/// style file was found.
		/// </summary>
		protected virtual void OnStyleApplied()
		{
		}

		/// <summary>
		/// Makes the item the only selected component; a SideBarItem also becomes the bar's
		/// SelectedItem. A null item is ignored.
		/// </summary>
		private void SelectBarItem(Component barItem)
		{	
			if (barItem != null)
			{
				ISelectionService selectionService = (ISelectionService)GetService(typeof(ISelectionService));
				Component[] selection = {barItem};
				selectionService.SetSelectedComponents(selection);

                if ((BarItem)barItem is SideBarItem)
				{
					pBar.SelectedItem = (BarItem)barItem;
				}
			}
		}


		#endregion

		#region SaveStyle()

		/// <summary>
		/// Writes the bar's style properties to the per-type style file that ApplyStyle reads.
		/// </summary>
		public void SaveStyle()
		{
			try
			{
				StyleManager.SaveStyle(pBar);
			}
			catch(Exception exception)
			{
				ExceptionHandler.Process(exception);
			}
		}
		#endregion

		#endregion

		#endregion

		#region Private Instance Methods

		#region AttachEvents()

		/// <summary>
		/// Paired with DetachEvents in Dispose, so these handlers stay attached for the designer's
		/// lifetime.
		/// </summary>
		private void AttachEvents()
		{
			ISelectionService selectionService = (ISelectionService)GetService(typeof(ISelectionService));
			IComponentChangeService componentChangeService = (IComponentChangeService)GetService(typeof(IComponentChangeService));

			selectionService.SelectionChanged += new EventHandler(OnSelectionChanged);
			componentChangeService.ComponentRemoving += new ComponentEventHandler(OnComponentRemoving);
			componentChangeService.ComponentAdded += new ComponentEventHandler(OnComponentAdded);
		}
		#endregion

		#region AttachToUndoneEvent()

		/// <summary>
		/// Moves the Undone subscription to the given engine, and starts a fresh list of re-created
		/// items only when the engine differs. OnUndone clears the current engine, so the first
		/// item of each undo starts a new list and later items of the same undo join it.
		/// </summary>
		private void AttachToUndoneEvent(UndoEngine undoEngine)
		{
			if (pCurrentUndoEngine != undoEngine)
			{
				if (pCurrentUndoEngine != null)
				{
					pCurrentUndoEngine.Undone -= new EventHandler(OnUndone);
				}

				pCurrentUndoEngine = undoEngine;

				if (pCurrentUndoEngine != null)
				{
					pCurrentUndoEngine.Undone += new EventHandler(OnUndone);
				}

				pUndoneComponents = new List<TBarItem>();
			}
		}
		#endregion

		#region DetachEvents()

		/// <summary>
		/// GetService can return null, so each service is checked before unsubscribing.
		/// </summary>
		private void DetachEvents()
		{
			ISelectionService selectionService = (ISelectionService)GetService(typeof(ISelectionService));
			IComponentChangeService componentChangeService = (IComponentChangeService)GetService(typeof(IComponentChangeService));

			if (selectionService != null)
			{
				selectionService.SelectionChanged -= new EventHandler(OnSelectionChanged);
			}
						
			if (componentChangeService != null)
			{
				componentChangeService.ComponentRemoving -= new ComponentEventHandler(OnComponentRemoving);
				componentChangeService.ComponentAdded  -= new ComponentEventHandler(OnComponentAdded);
			}
		}
		#endregion

		#region DetachFromUndoneEvent()

		/// <summary>
		/// Makes the Undone subscription one-shot; the next undo re-attaches through
		/// AttachToUndoneEvent.
		/// </summary>
		private void DetachFromUndoneEvent()
		{
			if (pCurrentUndoEngine != null)
			{
				pCurrentUndoEngine.Undone -= new EventHandler(OnUndone);
			}
			pCurrentUndoEngine = null;
		}
		#endregion

		#region Dispose()

		protected override void Dispose(bool disposing)
		{
            try
            {
                DetachEvents();
                base.Dispose(disposing);
            }
            catch (Exception exception)
            {
                ExceptionHandler.Process(exception);
            }
		}

		#endregion

		#region GetItems()

		/// <summary>
		/// Reads the Items property by reflection. The as-cast yields null when the value is not a
		/// BarItemCollection&lt;TBarItem&gt;.
		/// </summary>
		private BarItemCollection<TBarItem> GetItems(Control bar)
		{
            return bar.GetType().GetProperty("Items").GetValue(bar, null) as BarItemCollection<TBarItem>;
        }
        #endregion

        #region GetPasteIndex()

        /// <summary>
        /// Works out where pasted items go: just after the selected item, or after the last item
        /// when only the bar is selected, or 0 when there is no bar. For example, a selected item
        /// at position 2 gives 3, and a bar with 4 items and no selected item gives 4.
        /// </summary>
        private int GetPasteIndex(TBar commandPanel, TBarItem commandPanelItem)
		{
			int index = 0;
			
			if (commandPanel != null)
			{
				if (commandPanelItem != null)
				{
					index = GetItems(commandPanel).IndexOf(commandPanelItem) + 1;
				}
				else
				{
					index = GetItems(commandPanel).Count;
				}
			}

			return index;
		}
		#endregion

		#region GetSelectedBarAndItem()

		/// <summary>
		/// Resolves the primary selection to a bar and an item. A selected bar yields that bar and
		/// a null item. A selected item yields the item, plus its parent when that parent is a
		/// TBar. Anything else yields two nulls.
		/// </summary>
		private void GetSelectedBarAndItem(out TBar commandPanel, out TBarItem commandPanelItem)
		{
			ISelectionService selectionService = (ISelectionService)GetService(typeof(ISelectionService));
			commandPanel = selectionService.PrimarySelection as TBar;
			commandPanelItem = default(TBarItem);

			if (commandPanel == null)
			{
				commandPanelItem = selectionService.PrimarySelection as TBarItem;
				if (commandPanelItem != null)
				{
					commandPanel = commandPanelItem.Parent as TBar;
				}
			}
		}
		#endregion

		#region InsertItems()

		/// <summary>
		/// Gives each pasted item, in sorted order, the bar as parent and consecutive indexes
		/// starting at insertIndex. The values are set through property descriptors, so the changes
		/// pass through the designer's component-change notifications.
		/// </summary>
		private void InsertItems(TBar bar, int insertIndex, List<TBarItem> items)
		{
			for (int index = 0; index < items.Count; index++)
			{
				items[index].PasteCompleted();

				TypeDescriptor.GetProperties(items[index]).Find("Parent", false).SetValue(items[index], bar);
				TypeDescriptor.GetProperties(items[index]).Find("Index", false).SetValue(items[index], insertIndex + index);
			}
		}
		#endregion

		#region MoveItemsForInsertion()

		/// <summary>
		/// Opens a gap by adding numberOfItems to the Index of every item at or after insertIndex.
		/// For example, with five items and two pasted at 3, items 3 and 4 get indexes 5 and 6, and
		/// InsertItems then fills indexes 3 and 4.
		/// </summary>
		private void MoveItemsForInsertion(TBar bar, int insertIndex, int numberOfItems)
		{
			BarItemCollection<TBarItem> items = GetItems(bar);
			 
			for (int index = insertIndex; index < items.Count; index++)
			{
				TypeDescriptor.GetProperties(items[index]).Find("Index", false).SetValue(items[index], index + numberOfItems);
			}	
		}
		#endregion

		#region ProcessPasteOperation()

		/// <summary>
		/// Collects a pasted item only when this designer's bar, or one of its items, is the
		/// primary selection. The first item seen in an open transaction subscribes to the
		/// transaction's close, starts the list, fixes the paste index from the selection and
		/// suspends layout. Later items are only prepared and added.
		/// OnPasteBarItemTransactionClosed finishes the work.
		/// </summary>
		private void ProcessPasteOperation(IDesignerHost designerHost, TBarItem item)
		{
			TBar currentBar;
			TBarItem currentBarItem;
			GetSelectedBarAndItem(out currentBar, out currentBarItem);

			if ((currentBar == pBar) && (item != null))
			{
				if (pCurrentDesignerHost == null && designerHost.InTransaction)
				{
					pCurrentDesignerHost = designerHost;
					pCurrentDesignerHost.TransactionClosed += new DesignerTransactionCloseEventHandler(OnPasteBarItemTransactionClosed);

					pPastedComponents = new List<TBarItem>();
					pPasteIndex = GetPasteIndex(currentBar, currentBarItem);

					pBar.SuspendLayout();
				}

                item.PrepareForPaste();
				pPastedComponents.Add(item);
			}
		}
		#endregion

		#region OnComponentAdded()

		/// <summary>
		/// Reacts to components added outside AddCommand, once the bar is initialised and the
		/// designer is not loading.
		/// </summary>
		private void OnComponentAdded(object sender, ComponentEventArgs args)
		{
			try
			{
				IDesignerHost designerHost = (IDesignerHost)GetService(typeof(IDesignerHost));

				if (pBar.Initialised && designerHost != null && !designerHost.Loading)
				{
					TBarItem item = args.Component as TBarItem;
					TBar bar = args.Component as TBar;

                    if (pBar.CurrentBarItemOperation != Bar.BarItemOperation.Adding)
					{
						if (bar != null)
						{
							// The bar itself was pasted. Layout stays suspended until its
							// transaction closes, so OnPasteBarTransactionClosed arranges the
							// items once.
							if (bar == pBar && designerHost.InTransaction)
							{
								pCurrentDesignerHost = designerHost;
								pCurrentDesignerHost.TransactionClosed += new DesignerTransactionCloseEventHandler(OnPasteBarTransactionClosed);
								bar.PerformLayout();
								bar.SuspendLayout();
							}
						}
						// Add notification for cut and paste - catches commander item pasting
						else if (item != null)
						{
							// Get the undo service - to cater for undoing deleting a Bar Item component
							UndoEngine undoEngine = (UndoEngine)GetService(typeof(UndoEngine));
							// An item re-created by an undo is not a paste; it is remembered so
							// that OnUndone can select it.
							if (undoEngine == null || !undoEngine.UndoInProgress)
							{
								ProcessPasteOperation(designerHost, item);
							}
							else
							{
								AttachToUndoneEvent(undoEngine);
								pUndoneComponents.Add(item);
							}
						}
					}
				}
			}
			catch (Exception exception)
			{
				ExceptionHandler.Process(exception);
			}
		}

		#endregion

        #region OnComponentRemoving()

        /// <summary>
        /// Handles two cases: one of this bar's items being removed, and the bar itself being
        /// removed.
        /// </summary>
        private void OnComponentRemoving(object sender, ComponentEventArgs args)
		{
			try
			{
				TBarItem item = args.Component as TBarItem;

				if (item != null && item.Parent == pBar)
				{
                    item.ItemDeletedAtDesignTime();

                    // While the parent bar is being deleted, its items are left in the collection;
                    // that keeps the foreach below valid while it destroys them.
                    if (pBar.CurrentBarItemOperation != Bar.BarItemOperation.DeletingParentBar)
					{
						BarItemCollection<TBarItem> items = GetItems(pBar);
						
						if (items.Contains(item))
						{
							items.Remove(item);
						}

						UndoEngine undoEngine = (UndoEngine)GetService(typeof(UndoEngine));
						
						// Renumbering is skipped during Clear, which removes every item anyway,
						// and while an undo is in progress.
						if (pBar.CurrentBarItemOperation != Bar.BarItemOperation.Clearing)
						{
							if (undoEngine == null || !undoEngine.UndoInProgress)
							{
								UpdateItemsIndex();
							}
						}

						pBar.PerformLayout();
					}
				}

				TBar bar = args.Component as TBar;
				if (bar != null)
				{
					if (bar == pBar)
					{
						if (GetItems(pBar).Count > 0)
						{
							IDesignerHost designerHost = (IDesignerHost)GetService(typeof(IDesignerHost));
							BarItemCollection<TBarItem> itemCollection = GetItems(pBar);

                            // DeletingParentBar makes the nested removal of each item skip the
                            // collection and index work above.
                            pBar.CurrentBarItemOperation = Bar.BarItemOperation.DeletingParentBar;

							pBar.SuspendLayout();

							foreach (TBarItem barItem in itemCollection)
							{
								designerHost.DestroyComponent(barItem);
							}

							pBar.ResumeLayout(false);

                            pBar.CurrentBarItemOperation = Bar.BarItemOperation.Idle;
						}
					}
				}
			}
			catch (Exception exception)
			{
				ExceptionHandler.Process(exception);
			}
		}
		#endregion

		#region OnPasteBarTransactionClosed()

		/// <summary>
		/// Ends the layout suspension that OnComponentAdded started when the bar was pasted.
		/// </summary>
		private void OnPasteBarTransactionClosed(object sender, DesignerTransactionCloseEventArgs e)
		{
			pCurrentDesignerHost.TransactionClosed -= new DesignerTransactionCloseEventHandler(OnPasteBarTransactionClosed);
			pCurrentDesignerHost = null;

			pBar.ResumeLayout(false);
			pBar.PerformLayout();
		}
		#endregion

		#region OnPasteBarItemTransactionClosed()

		/// <summary>
		/// Runs when the paste transaction closes. The pasted items are sorted by their current
		/// Index, and existing items from the paste index onward are shifted. The pasted items are
		/// then placed into the gap and selected, and the layout suspended in ProcessPasteOperation
		/// is resumed.
		/// </summary>
		private void OnPasteBarItemTransactionClosed(object sender, DesignerTransactionCloseEventArgs e)
		{
			if (pCurrentDesignerHost != null)
			{
				pCurrentDesignerHost.TransactionClosed -= new DesignerTransactionCloseEventHandler(OnPasteBarItemTransactionClosed);
				pCurrentDesignerHost = null;
			}

			if (pPastedComponents != null)
			{
				pPastedComponents.Sort(new BarItemIndexComparer<TBarItem>());

				MoveItemsForInsertion(pBar, pPasteIndex, pPastedComponents.Count);
				InsertItems(pBar, pPasteIndex, pPastedComponents);

				ISelectionService selectionService = (ISelectionService)GetService(typeof(ISelectionService));
				if (selectionService != null)
				{
					selectionService.SetSelectedComponents(pPastedComponents);
				}

				pPastedComponents = null;
				pPasteIndex = -1;
			}

			pBar.ResumeLayout(false);
			pBar.PerformLayout();
		}
		#endregion

		#region OnSelectionChanged()

		/// <summary>
		/// Repaints the bar on any selection change in the designer.
		/// </summary>
		private void OnSelectionChanged(object sender, EventArgs e)
		{
			pBar.Invalidate();
		}
        #endregion

        #region OnUndone()

        /// <summary>
        /// Items re-created during the current undo; OnUndone selects them.
        /// </summary>
        private List<TBarItem> pUndoneComponents;

		/// <summary>
		/// Runs after an undo completes and selects the items re-created during it, replacing the
		/// current selection.
		/// </summary>
		private void OnUndone(object sender, EventArgs e)
		{
			DetachFromUndoneEvent();

			ISelectionService selectionService = (ISelectionService)GetService(typeof(ISelectionService));
			selectionService.SetSelectedComponents((ICollection)pUndoneComponents, SelectionTypes.Replace);
		}
		#endregion

		#region SelectBarItem()

		#endregion

		#region UpdateItemsIndex()

		/// <summary>
		/// Sets each item's Index to its position in the collection; for example, after the second
		/// of four items is removed, the rest become 0, 1 and 2. A transaction is opened only when
		/// none is already running.
		/// </summary>
		private void UpdateItemsIndex()
		{
			IDesignerHost designerHost = (IDesignerHost)GetService(typeof(IDesignerHost));
			DesignerTransaction designerTransaction = null;

			BarItemCollection<TBarItem> barCollection = GetItems(pBar);

			pBar.SuspendLayout();

			if (!designerHost.InTransaction)
			{
				designerTransaction = designerHost.CreateTransaction("Updating " + pBar.Name + " Items index");
			}

			for (int itemIndex = 0; itemIndex < barCollection.Count; itemIndex++)
			{
				TypeDescriptor.GetProperties(barCollection[itemIndex]).Find("Index", false).SetValue(barCollection[itemIndex], itemIndex);
			}

			if (designerTransaction != null) 
			{
				designerTransaction.Commit();
			}

			pBar.ResumeLayout(true);
        }
        #endregion 

        #region Private Instance Fields

        /// <summary>
        /// The undo engine whose Undone event is currently subscribed, or null when there is none.
        /// </summary>
        private System.ComponentModel.Design.UndoEngine pCurrentUndoEngine;
        /// <summary>
        /// The host whose TransactionClosed event is subscribed during a bar or item paste; while
        /// it is non-null, a paste is in progress.
        /// </summary>
        private IDesignerHost pCurrentDesignerHost;
        /// <summary>
        /// Items gathered during one paste transaction; null outside it.
        /// </summary>
        private List<TBarItem> pPastedComponents; 
        /// <summary>
        /// Target position for the current paste; it is set to -1 once a paste has been applied.
        /// </summary>
        private int pPasteIndex;
        #endregion

		#endregion
	}
	#endregion
}
