/*
 * Designer for a side bar item. On top of the base rename handling, it lists the item's internal
 * panel and any hosted control as associated components. It also clears the item's Control
 * property when that control is removed from the design surface. It subscribes to component
 * removal in Initialize and unsubscribes in Dispose before the base class does its own cleanup.
 */
namespace DorteRix.Controls.Bars
{
    using System;
    using System.Collections;
    using System.CodeDom.Compiler;
    using System.ComponentModel;
    using System.ComponentModel.Design;

    internal class SideBarItemDesigner : BarItemDesigner<SideBarItem>
    {
        private SideBarItem pSideBarItem;

        public SideBarItemDesigner()
        {
        }

        private void AttachEvents()
        {
            IComponentChangeService service = (IComponentChangeService) this.GetService(typeof(IComponentChangeService));
            service.ComponentRemoved += new ComponentEventHandler(this.OnComponentRemoved);
        }

        private void DetachEvents()
        {
            IComponentChangeService service = (IComponentChangeService) this.GetService(typeof(IComponentChangeService));
            // If the change service is not available at disposal, the unsubscribe is skipped
            // instead of throwing.
            if (service != null)
            {
                service.ComponentRemoved -= new ComponentEventHandler(this.OnComponentRemoved);
            }
        }

        protected override void Dispose(bool disposing)
        {
            try
            {
                this.DetachEvents();
                base.Dispose(disposing);
            }
            catch (Exception exception)
            {
                ExceptionHandler.Process(exception);
            }
        }

        public override void Initialize(IComponent component)
        {
            base.Initialize(component);
            this.pSideBarItem = component as SideBarItem;
            this.AttachEvents();
        }

        private void OnComponentRemoved(object sender, ComponentEventArgs e)
        {
            // Removal events arrive for every component; only removal of this item's hosted
            // control clears the reference, through design-time setting so the designer records
            // it.
            if (e.Component == this.pSideBarItem.Control)
            {
                PropertyUtilities.SetDesignTimePropertyValue(this.pSideBarItem, "Control", null);
            }
        }

        /// <summary>
        /// The designer host treats associated components as going with the item, for example when
        /// the item is copied.
        /// </summary>
        public override ICollection AssociatedComponents
        {
            get
            {
                ArrayList list = new ArrayList();
                // The internal panel is listed every time, and the hosted control only when one is
                // set.
                list.Add(this.pSideBarItem.InternalPanel);
                if (this.pSideBarItem.Control != null)
                {
                    list.Add(this.pSideBarItem.Control);
                }
                return list;
            }
        }
    }
}
