/*
 * Lets a property be edited as the name of a control nested anywhere inside the edited instance.
 * GetStandardValues collects every named descendant depth first, sorts them by name and offers
 * them as an exclusive drop-down. ConvertTo shows a control as its Name, or an empty string for
 * null. ConvertFrom maps a name back through a depth-first search of the same instance.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Globalization;
using System.Windows.Forms;

namespace DorteRix.Controls.Bars
{
	internal class CollapsingGroupPanelDefaultControlTypeConverter : TypeConverter
	{
		public CollapsingGroupPanelDefaultControlTypeConverter()
		{
		}

		private void AddControls(Control parentControl, List<Control> controls)
		{
			foreach (Control control in parentControl.Controls)
			{
				// Unnamed controls are left out of the list, but their children are still
				// searched.
				if (control.Name != "")
				{
					controls.Add(control);
				}
				this.AddControls(control, controls);
			}
		}

		public override bool CanConvertFrom(ITypeDescriptorContext context, Type sourceType)
		{
			return sourceType == typeof(string);
		}

		public override bool CanConvertTo(ITypeDescriptorContext context, Type destinationType)
		{
			return destinationType == typeof(string);
		}

		public override object ConvertFrom(ITypeDescriptorContext context, CultureInfo culture, object value)
		{
			string str = value as string;
			Control instance = context.Instance as Control;
			// Null or empty text clears the property to null without searching.
			if (str == null || str == "")
			{
				return null;
			}
			return this.FindControl(instance, str);
		}

		public override object ConvertTo(ITypeDescriptorContext context, CultureInfo culture, object value, Type destinationType)
		{
			Control control = value as Control;
			if (control == null)
			{
				return "";
			}
			return control.Name;
		}

		/// <summary>
		/// Depth-first search: a child that does not match has its whole subtree searched before
		/// its next sibling. The first match in that order wins, so where names are duplicated the
		/// earlier one in the Controls order is returned.
		/// </summary>
		private Control FindControl(Control parentControl, string controlName)
		{
			foreach (Control control in parentControl.Controls)
			{
				if (control.Name != controlName)
				{
					Control control1 = this.FindControl(control, controlName);
					if (control1 == null)
					{
						continue;
					}
					Control control2 = control1;
					return control2;
				}
				Control control3 = control;
				return control3;
			}
			return null;
		}

		public override TypeConverter.StandardValuesCollection GetStandardValues(ITypeDescriptorContext context)
		{
			List<Control> controls = new List<Control>();
			this.AddControls(context.Instance as Control, controls);
			controls.Sort(new ControlNameComparer());
			return new TypeConverter.StandardValuesCollection(controls);
		}

		public override bool GetStandardValuesExclusive(ITypeDescriptorContext context)
		{
			return true;
		}

		public override bool GetStandardValuesSupported(ITypeDescriptorContext context)
		{
			return true;
		}
	}
}
