using System.ComponentModel;
using System.Reflection;

namespace DorteRix.Controls.Bars
{
    /// <summary>
    /// Reads and writes properties by name. The design-time setter goes through the property
    /// descriptor, so the designer records the change for undo and code generation.
    /// </summary>
    internal class PropertyUtilities
    {
        public static void SetDesignTimePropertyValue(object component, string propertyName, object value)
        {
            PropertyDescriptor descriptor = TypeDescriptor.GetProperties(component)[propertyName];
            if (descriptor == null)
            {
                throw new System.ArgumentException(string.Format("'{0}' has no property '{1}'.", component.GetType().Name, propertyName));
            }
            descriptor.SetValue(component, value);
        }

        public static void SetPropertyValue(object component, string propertyName, object value)
        {
            PropertyInfo property = component.GetType().GetProperty(propertyName);
            if (property == null)
            {
                throw new System.ArgumentException(string.Format("'{0}' has no property '{1}'.", component.GetType().Name, propertyName));
            }
            property.SetValue(component, value, null);
        }

        /// <summary>
        /// Returns defaultValue when the component has no such property.
        /// </summary>
        public static object GetPropertyValue(object component, string propertyName, object defaultValue)
        {
            PropertyInfo property = component.GetType().GetProperty(propertyName);
            if (property == null)
            {
                return defaultValue;
            }
            return property.GetValue(component, null);
        }
    }
}
