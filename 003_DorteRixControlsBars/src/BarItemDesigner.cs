/*
 * Base designer for bar items. It keeps an item's Name in step with its designer site name and
 * reports the item's Parent as its parent component. Initialize stores the item and subscribes to
 * rename events. Dispose unsubscribes before disposing the base, and hands any error to
 * ExceptionHandler instead of throwing.
 */
namespace DorteRix.Controls.Bars
{
    using System;
    using System.ComponentModel;
    using System.ComponentModel.Design;

    internal class BarItemDesigner<TBarItem> : ComponentDesigner where TBarItem: BarItem
    {
        private TBarItem pBarItem;

        protected override void Dispose(bool disposing)
        {
            try
            {
                IComponentChangeService service = (IComponentChangeService) this.GetService(typeof(IComponentChangeService));
                if (service != null)
                {
                    service.ComponentRename -= new ComponentRenameEventHandler(this.OnComponentRename);
                }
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
            this.pBarItem = component as TBarItem;
            IComponentChangeService service = (IComponentChangeService) this.GetService(typeof(IComponentChangeService));
            // The handler stays attached until Dispose removes it; without that removal the
            // service would keep calling into this designer.
            service.ComponentRename += new ComponentRenameEventHandler(this.OnComponentRename);
        }

        private void OnComponentRename(object sender, ComponentRenameEventArgs e)
        {
            // Rename events arrive for every component on the surface. Any component of type
            // TBarItem is renamed, not only the one this designer owns; other types are ignored.
            TBarItem component = e.Component as TBarItem;
            if (component != null)
            {
                component.Name = e.NewName;
            }
        }

        protected override IComponent ParentComponent
        {
            get
            {
                return this.pBarItem.Parent;
            }
        }
    }
}
