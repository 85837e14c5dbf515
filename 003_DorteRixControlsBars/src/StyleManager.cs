/*
 * Saves and restores a control's style in a per-user file named after the control's type, so all
 * controls of one type share one saved style. The file is a BinaryFormatter stream holding the
 * control's site name (or Name), then one PropertyValue for each readable, writable property
 * marked with StylePropertyAttribute, then a closing "end" string. ApplyStyle reads the records
 * back in that order inside a designer transaction and sets each value as a design-time property.
 * GetStyleProviderName reads only the leading name.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Reflection;
using System.Windows.Forms;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Runtime.Serialization;
using System.Runtime.Serialization.Formatters.Binary;

namespace DorteRix.Controls.Bars
{
	#region StyleManager Class

	internal class StyleManager
	{
		#region StyleAppliedCallback Delegate

		public delegate void StyleAppliedCallback();

		#endregion

		#region PropertyValue Class

		/// <summary>
		/// One serialised record of a style property's name and value; null values are stored as
		/// the string "(null)".
		/// </summary>
		[Serializable]
		private class PropertyValue
		{
			#region Private Instance Fields

			private string pName;
			private object pValue;

			#endregion

			#region Construction

			public PropertyValue(string name, object value)
			{
				pName = name;
				pValue = value;
			}
			#endregion

			#region Public Instance Properties

			#region Name Property
			public string Name
			{
				get
				{
					return pName;
				}
			}
			#endregion

			#region Value Property
			public object Value
			{
				get
				{
					return pValue;
                }
			}
			#endregion

			#endregion
		}
		#endregion

		#region ApplyStyle()

		public static void ApplyStyle(Control control, IDesignerHost designerHost)
		{
			ApplyStyle(control, designerHost, null);
		}

		/// <summary>
		/// Any failure is passed to ExceptionHandler. The finally block still calls styleApplied,
		/// closes the file, commits and resumes layout, so the callback also runs when no style
		/// file exists.
		/// </summary>
		public static void ApplyStyle(Control control, IDesignerHost designerHost, StyleAppliedCallback styleApplied)
		{
			IFormatter formatter = new BinaryFormatter();
			Stream file = null;
			DesignerTransaction designerTransaction = null;

			try
			{
				string filePath = GetStyleFileName(control);
				if (File.Exists(filePath))
				{
					file = new FileStream(filePath, FileMode.Open, FileAccess.Read, FileShare.Read);
					// The first record is the saved control name, and it only labels the
					// transaction.
					string designerTransactionName = "Apply style " + formatter.Deserialize(file).ToString();

					// Opens its own transaction only when none is running; otherwise the changes
					// join the outer transaction.
					if (!designerHost.InTransaction)
					{
						designerTransaction = designerHost.CreateTransaction(designerTransactionName);
					}

					control.SuspendLayout();
					SetControlStyleProperties(control, formatter, file);
				}
			}
			catch (Exception exception)
			{
				ExceptionHandler.Process(exception);
			}
			finally
			{
				if (styleApplied != null)
				{
					styleApplied();
				}

				if (file != null)
				{
					file.Close();
				}

				if (designerTransaction != null)
				{
					designerTransaction.Commit();
				}

				control.ResumeLayout(true);
			}
		}

		/// <summary>
		/// Prefers the site name, which the designer assigns, over the control's Name.
		/// </summary>
		private static string GetControlName(Control control)
		{
			if (control.Site == null)
			{
				return control.Name;
			}

			return control.Site.Name;
		}

		#endregion

		#region GetStyleFileName()

		/// <summary>
		/// For example, a control of type MyBar maps to the file DorteRix\MyBar.dat under the local
		/// application data folder.
		/// </summary>
		private static string GetStyleFileName(Control control)
		{
			return Environment.GetFolderPath( Environment.SpecialFolder.LocalApplicationData) + "\\DorteRix\\" + control.GetType().Name +  ".dat";
		}
		#endregion

		#region SetControlStyleProperties()

		private static void SetControlStyleProperties(Control control, IFormatter formatter, Stream file)
		{
			PropertyDescriptorCollection controlProperties = TypeDescriptor.GetProperties(control);

			PropertyValue propertyValue = (PropertyValue)formatter.Deserialize(file);

			// Reads records until one is not a PropertyValue; the trailing "end" string stops the
			// loop.
			while (propertyValue != null)
			{
				object restorationValue = null;
				// The "(null)" marker written by SaveControlStyleProperties is turned back into
				// null.
				if (!propertyValue.Value.Equals("(null)"))
				{
					restorationValue = propertyValue.Value;
				}

				PropertyUtilities.SetDesignTimePropertyValue(control, propertyValue.Name, restorationValue);

                // Restored values that implement IChildProperty are attached to the control they
                // now belong to.
                var item = restorationValue as IChildProperty;
                if (item != null)
                {
                    item.AttachParent(control);
                }

                propertyValue = formatter.Deserialize(file) as PropertyValue;
            }
		}

		#endregion

		#region GetStyleProviderName()

		public static string GetStyleProviderName(Control control)
		{
			string providerName = "";

			IFormatter formatter = new BinaryFormatter();
			Stream file = null;

			try
			{
				string filePath = GetStyleFileName(control);
				if (File.Exists(filePath))
				{
					file = new FileStream(filePath, FileMode.Open, FileAccess.Read,FileShare.Read);
					// A first record that is not a string yields an empty name.
					providerName = (formatter.Deserialize(file) as string) ?? "";
				}
			}
			catch (Exception exception)
			{
				ExceptionHandler.Process(exception);
			}
			finally
			{
				if (file != null)
				{
					file.Close();
				}
			}

			return providerName;
		}

		#endregion

		#region SaveControlStyleProperties()

		/// <summary>
		/// A failure while reading or writing a property is rethrown with the property name, and
		/// the handler in SaveStyle receives it.
		/// </summary>
		private static void SaveControlStyleProperties(Control control, IFormatter formatter, Stream file)
		{
			string propertyName = "";

			foreach (PropertyInfo property in control.GetType().GetProperties())
			{
				propertyName = property.Name;

				if (property.GetCustomAttributes(typeof(StylePropertyAttribute), true).Length > 0)
				{
					if (property.CanRead && property.CanWrite)
					{
						try
						{
							object styleValue = property.GetValue(control, null);

							if (styleValue == null)
							{
								styleValue = "(null)";
							}

							formatter.Serialize(file, new PropertyValue(property.Name, styleValue));
						}
						catch (Exception exception)
						{
							throw new Exception("Error saving the property " + propertyName, exception);
						}
					}
				}
			}
		}
		#endregion

		#region SaveStyle()

		public static void SaveStyle(Control control)
		{
			IFormatter formatter = new BinaryFormatter();
			Stream file = null;

			try
			{
				string filePath = GetStyleFileName(control);

				string directory = Path.GetDirectoryName(filePath);

				if (!Directory.Exists(directory))
				{
					Directory.CreateDirectory(directory);
				}

				// FileMode.Create replaces any previous style saved for this control type.
				file = new FileStream(filePath, FileMode.Create);
				formatter.Serialize(file, GetControlName(control));
				
				// Save the properties flagged with StyleProperty attributes
				SaveControlStyleProperties(control, formatter, file);
				formatter.Serialize(file, "end");
			}
			catch (Exception exception)
			{
				ExceptionHandler.Process(exception);
			}
			finally
			{
				if (file != null)
				{
					file.Close();
				}
			}
		}
		#endregion
	}
	#endregion
}
