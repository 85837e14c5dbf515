/*
 * Wraps a container, an edited object, one of its property descriptors and a service provider into
 * a type descriptor context, so an editor can run against that property outside the property grid.
 * Service lookups go to the wrapped provider. The two change notifications fetch the component
 * change service through that same path and report the stored instance and property, with no old
 * or new values.
 */
namespace DorteRix.Controls.Bars
{
    using System;
    using System.CodeDom.Compiler;
    using System.ComponentModel;
    using System.ComponentModel.Design;

    internal class BarContext : ITypeDescriptorContext, IServiceProvider
    {
        private IContainer pContainer;
        private object pInstance;
        private System.ComponentModel.PropertyDescriptor pPropertyDescriptor;
        private System.IServiceProvider pServiceProvider;

        public BarContext(IContainer container, object instance, PropertyDescriptor propertyDescriptor, System.IServiceProvider serviceProvider)
        {
            this.pContainer = container;
            this.pInstance = instance;
            this.pPropertyDescriptor = propertyDescriptor;
            this.pServiceProvider = serviceProvider;
        }

        public object GetService(System.Type type)
        {
            return this.pServiceProvider.GetService(type);
        }

        public void OnComponentChanged()
        {
            // Old and new values are passed as null, so listeners learn which property changed but
            // not from what to what.
            IComponentChangeService service = (IComponentChangeService) this.GetService(typeof(IComponentChangeService));
            service.OnComponentChanged(this.pInstance, this.pPropertyDescriptor, null, null);
        }

        public bool OnComponentChanging()
        {
            IComponentChangeService service = (IComponentChangeService) this.GetService(typeof(IComponentChangeService));
            service.OnComponentChanging(this.pInstance, this.pPropertyDescriptor);
            // Returns true once the service has been notified, so callers never see the change
            // refused through the return value.
            return true;
        }

        public IContainer Container
        {
            get
            {
                return this.pContainer;
            }
        }

        public object Instance
        {
            get
            {
                return this.pInstance;
            }
        }

        public PropertyDescriptor PropertyDescriptor
        {
            get
            {
                return this.pPropertyDescriptor;
            }
        }
    }
}
