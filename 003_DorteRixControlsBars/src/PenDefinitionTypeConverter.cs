/*
 * Converts PenDefinition values for the designer: to an InstanceDescriptor for the Color and
 * opacity constructor, and back by invoking such a descriptor. As an expandable converter it
 * exposes Color and Opacity in the property grid, and CreateInstance builds a new pen from the
 * edited values. Exceptions go to ExceptionHandler.Process, and the method then returns what it
 * held.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.Design.Serialization;
using System.Collections;
using System.Drawing;
using System.Globalization;
using System.Reflection;

namespace DorteRix.Controls.Bars
{
	internal class PenDefinitionTypeConverter : System.ComponentModel.ExpandableObjectConverter
	{

		public PenDefinitionTypeConverter () : base()
		{
		}

		public override bool CanConvertFrom (ITypeDescriptorContext context, Type sourceType)
		{
			if (sourceType == typeof(System.ComponentModel.Design.Serialization.InstanceDescriptor)) {
				return true;
			}
			return base.CanConvertFrom(context, sourceType);
		}

		public override bool CanConvertTo (ITypeDescriptorContext context, Type destinationType)
		{
			if (destinationType == typeof(System.ComponentModel.Design.Serialization.InstanceDescriptor)) {
				return true;
			}
			return base.CanConvertTo(context, destinationType);
		}

		public override object ConvertFrom (ITypeDescriptorContext context, CultureInfo culture, object value)
		{
			object result = null;
			try {
				if ((value is InstanceDescriptor)) {
                    result = ((InstanceDescriptor)value).Invoke();
                }
				else {
                    result = base.ConvertFrom(context, culture, value);
                }
			}
			catch (Exception ex) {
				ExceptionHandler.Process(ex);
			}
			return result;
		}

		public override object ConvertTo (ITypeDescriptorContext context, CultureInfo culture, object value, Type destinationType)
		{
			object result = null;
			PenDefinition penDefinition = value as PenDefinition;
			try {
				if (penDefinition != null) {
					if (destinationType == typeof(string)) {
						// The string form is always empty, so the grid shows no summary text and
						// the values are reached by expanding.
						result = string.Empty;
                    }
					else if (destinationType == typeof(System.ComponentModel.Design.Serialization.InstanceDescriptor)) {
                        Type penDefinitionType = typeof(PenDefinition);
                        // Must match a PenDefinition constructor taking Color then int, in that
                        // order, or no constructor is found.
                        Type[] ctorArgTypes = { typeof(Color), typeof(int) };
                        ConstructorInfo ctorInfo = penDefinitionType.GetConstructor(ctorArgTypes);
                        object[] ctorArgVals = { penDefinition.Color, penDefinition.Opacity };
                        result = new InstanceDescriptor(ctorInfo, ctorArgVals);
                    }
					else {
                        result = base.ConvertTo(context, culture, value, destinationType);
                    }
				}
			}
			catch (Exception ex) {
				ExceptionHandler.Process(ex);
			}
			return result;
		}

        public override object CreateInstance(ITypeDescriptorContext context, IDictionary propertyValues)
        {
            // This default pen is returned if reading either value throws.
            PenDefinition penDefinition = new PenDefinition();
            try
            {
                penDefinition = new PenDefinition();
                // The dictionary must hold a boxed Color under "Color" and a boxed int under
                // "Opacity"; anything else throws and falls to the catch.
                penDefinition.Color = (Color)propertyValues["Color"];
                penDefinition.Opacity = (int)propertyValues["Opacity"];
            }
            catch (Exception ex)
            {
                ExceptionHandler.Process(ex);
            }
            return penDefinition;
        }

        /// <summary>
        /// Makes the grid rebuild the pen through CreateInstance after a sub-property edit.
        /// </summary>
        public override bool GetCreateInstanceSupported(ITypeDescriptorContext context)
        {
            return true;
        }

    }
}
