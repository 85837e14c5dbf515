/*
 * Converts BrushDefinition values for the designer: to an InstanceDescriptor for the ten-argument
 * constructor, so designer code can rebuild the brush, and back from one by invoking it. As an
 * ExpandableObjectConverter it lets the property grid expand the brush into its sub-properties.
 * When those are edited, CreateInstance builds a fresh BrushDefinition from the dictionary of
 * values. Every conversion catches exceptions, hands them to ExceptionHandler.Process and returns
 * whatever result it held at that point, often null.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.ComponentModel.Design.Serialization;
using System.Drawing;
using System.Globalization;
using System.Reflection;

namespace DorteRix.Controls.Bars
{
	internal class BrushDefinitionTypeConverter : System.ComponentModel.ExpandableObjectConverter
	{

		public BrushDefinitionTypeConverter () : base()
		{
        }

		public override bool CanConvertFrom (ITypeDescriptorContext context, Type sourceType)
		{
			// Accepting InstanceDescriptor here pairs with ConvertFrom, which rebuilds the object
			// by invoking the descriptor.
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
			return base.CanConvertTo(destinationType);
		}

		public override object ConvertFrom (ITypeDescriptorContext context, CultureInfo culture, object value)
		{
			// Stays null if the conversion throws before it is assigned.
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
			// The as-cast yields null for any other type, and then every branch is skipped and
			// null is returned.
			BrushDefinition brushDefinition = value as BrushDefinition;
			try {
				if (brushDefinition != null) {
					if (destinationType == typeof(string)) {
						// The string form is always empty; the individual values are reached by
						// expanding the property.
						return string.Empty;
					}
					else if (destinationType == typeof(System.ComponentModel.Design.Serialization.InstanceDescriptor)) {
                        Type brushDefinitionType = typeof(BrushDefinition);
                        // These types must match the constructor's parameters in number and order,
                        // or GetConstructor finds no match.
                        Type[] ctorArgTypes = { typeof(DorteRix.Controls.Bars.BrushStyle),
                                                typeof(Color),
                                                typeof(int),
                                                typeof(Color),
                                                typeof(int),
                                                typeof(DorteRix.Controls.Bars.FadeDirection),
                                                typeof(Color),
                                                typeof(int),
                                                typeof(Color),
                                                typeof(int) };
                        ConstructorInfo ctorInfo = brushDefinitionType.GetConstructor(ctorArgTypes);
                        // Values are listed in the same order as ctorArgTypes, so each lines up
                        // with its parameter.
                        object[] ctorArgVals = { brushDefinition.BrushStyle,
                                                 brushDefinition.Color,
                                                 brushDefinition.ColorOpacity,
                                                 brushDefinition.FadeColor,
                                                 brushDefinition.FadeColorOpacity,
                                                 brushDefinition.FadeDirection,
                                                 brushDefinition.HotColor,
                                                 brushDefinition.HotColorOpacity,
                                                 brushDefinition.HotFadeColor,
                                                 brushDefinition.HotFadeColorOpacity };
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
            // If any lookup or cast below throws, this default instance is returned instead.
            BrushDefinition brushDefinition = new BrushDefinition();
            try
            {
                // Each key must be present with the right boxed type: a missing key unboxes null
                // and throws NullReferenceException, and a mismatched type throws
                // InvalidCastException.
                brushDefinition = new BrushDefinition((BrushStyle)propertyValues["BrushStyle"],
                                                      (Color)propertyValues["Color"],
                                                      (int)propertyValues["ColorOpacity"],
                                                      (Color)propertyValues["FadeColor"],
                                                      (int)propertyValues["FadeColorOpacity"],
                                                      (FadeDirection)propertyValues["FadeDirection"],
                                                      (Color)propertyValues["HotColor"],
                                                      (int)propertyValues["HotColorOpacity"],
                                                      (Color)propertyValues["HotFadeColor"],
                                                      (int)propertyValues["HotFadeColorOpacity"]);
            }
            catch (Exception ex)
            {
                ExceptionHandler.Process(ex);
            }
            return brushDefinition;
        }

        /// <summary>
        /// Returning true makes the property grid call CreateInstance with the edited sub-property
        /// values rather than changing the existing object.
        /// </summary>
        public override bool GetCreateInstanceSupported(ITypeDescriptorContext context)
        {
            return true;
        }

    }
}
