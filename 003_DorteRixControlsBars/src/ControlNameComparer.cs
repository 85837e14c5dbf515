/*
 * Orders controls by Name with culture-sensitive string.Compare, for sorting the converter's
 * drop-down list.
 */
using System.Collections.Generic;
using System.Windows.Forms;

namespace DorteRix.Controls.Bars
{
	internal class ControlNameComparer : IComparer<Control>
	{
		public ControlNameComparer()
		{
		}

		public int Compare(Control control1, Control control2)
		{
			return string.Compare(control1.Name, control2.Name);
		}
	}
}
