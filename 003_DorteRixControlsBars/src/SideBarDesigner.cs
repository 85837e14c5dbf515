/*
 * Design-time behaviour for the SideBar control. Initialize stores the control and subscribes to
 * component removal. A newly dropped control gets a width of 200 and is docked left. Each item is
 * kept paired with its panel: removing an item destroys its panel, and removing a panel destroys
 * the item that owns it. Errors in Dispose, ActionLists and the removal handler are passed to
 * ExceptionHandler.Process instead of being rethrown.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Windows.Forms;

namespace DorteRix.Controls.Bars
{
	/// <summary>
    /// Designer for the SideBar control.
	/// </summary>
	internal class SideBarDesigner : BarDesigner<SideBar, SideBarItem>, IDisposable
	{
		/// <summary>
		/// Set in Initialize, which must run before ActionLists or OnComponentRemoved use it.
		/// </summary>
		SideBar pSideBar;

        #region Construction & Destruction

        public SideBarDesigner()
        {
        }

        protected override void Dispose(bool disposing)
        {
            try
            {
                // The removal handler is unhooked before base disposal; the null check covers the
                // service being unavailable at that point.
                IComponentChangeService cs = (IComponentChangeService)GetService(typeof(IComponentChangeService));
                if (cs != null)
                    cs.ComponentRemoved -= new ComponentEventHandler(OnComponentRemoved);

                base.Dispose(disposing);
            }
            catch (Exception ex)
            {
                ExceptionHandler.Process(ex);
            }
        }
        #endregion

        #region Public Properties
        /// <summary>
        /// A new collection with one action list is built on every read. If the action list
        /// constructor throws, the empty collection is returned; null is returned only if creating
        /// the collection itself fails.
        /// </summary>
        public override DesignerActionListCollection ActionLists
        {
            get
            {
                DesignerActionListCollection designerActionListColleciton = null;
                try
                {
                    designerActionListColleciton = new DesignerActionListCollection();
                    designerActionListColleciton.Add(new SideBarDesignerActionList(this, pSideBar));
                }
                catch (Exception ex)
                {
                    ExceptionHandler.Process(ex);
                }
                return designerActionListColleciton;
            }
        }
        #endregion

        #region Interface Implementations

        #region IDesigner

        public override void Initialize(IComponent component)
        {
            // The control is stored before base.Initialize runs.
            pSideBar = (SideBar)component;

            base.Initialize(component);

            IComponentChangeService cs = (IComponentChangeService)GetService(typeof(IComponentChangeService));
            // Unlike Dispose, this assumes the change service exists.
            cs.ComponentRemoved += new ComponentEventHandler(OnComponentRemoved);
        }

        public override void InitializeNewComponent(IDictionary defaultValues)
        {
            base.InitializeNewComponent(defaultValues);

            // InitializeNewComponent runs only for newly created controls, so controls loaded from
            // existing designer code keep their saved width and dock.
            PropertyUtilities.SetDesignTimePropertyValue(pSideBar, "Width", 200);
            PropertyUtilities.SetDesignTimePropertyValue(pSideBar, "Dock", DockStyle.Left);
        }
        #endregion
        #endregion

        void OnComponentRemoved(object sender, ComponentEventArgs e)
        {
            try
            {
                if (e.Component is SideBarItem)
                {
                    SideBarItem item = (SideBarItem)e.Component;
                    // Only items belonging to this side bar are handled.
                    if (pSideBar == item.Parent)
                    {
                        IDesignerHost host = (IDesignerHost)GetService(typeof(IDesignerHost));
                        // The panel is destroyed only if it is still alive and a designer host is
                        // available.
                        if (host != null && item.InternalPanel != null && !item.InternalPanel.IsDisposed)
                        {
                            Panel panel = item.InternalPanel;
                            // InternalPanel is cleared before the panel is destroyed, so the
                            // removal event raised for that panel finds no item that owns it and
                            // does not try to destroy the item a second time.
                            item.InternalPanel = null;
                            host.DestroyComponent(panel);
                        }
                    }
                }
                else if (e.Component is Panel)
                {
                    // A removed panel is matched against every item's InternalPanel to find its
                    // owner.
                    Panel p = (Panel)e.Component;
                    // Is it one of the item panels?
                    foreach (SideBarItem item in pSideBar.Items)
                    {
                        if (item.InternalPanel == p)
                        {
                            IDesignerHost host = (IDesignerHost)GetService(typeof(IDesignerHost));
                            // The link is cleared before the item is destroyed, so the item branch
                            // sees no panel and skips destroying it again.
                            item.InternalPanel = null;
                            host.DestroyComponent(item);
                            // At most one item owns a given panel, so the search stops at the
                            // first match.
                            break;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                ExceptionHandler.Process(ex);
            }
        }
    }
}
