/*
 * Turns a SideBarStyle value into the ISideBarVisualiser that paints that style, creating a new
 * instance on each call.
 */
using System.Drawing.Drawing2D;
using System.Windows.Forms;

namespace DorteRix.Controls.Bars
{
    internal class SideBarVisualiserManager
    {
        public SideBarVisualiserManager()
        {
        }

        public static ISideBarVisualiser CreateSideBarVisualise(SideBarStyle style)
        {
            ISideBarVisualiser retValue = null;
            // Each listed style maps to its own visualiser class; any other value leaves retValue
            // null, so the caller gets null and must handle it.
            switch (style)
            {
                case SideBarStyle.Flat:
                    retValue = new SideBarVisualiserFlat();
                    break;

                case SideBarStyle.Office2003:
                    retValue = new SideBarVisualiserOffice2003();
                    break;

                case SideBarStyle.Office2007:
                    retValue = new SideBarVisualiserOffice2007();
                    break;

                case SideBarStyle.Mac:
                    retValue = new SideBarVisualiserMac();
                    break;

                case SideBarStyle.Modern:
                    retValue = new SideBarVisualiserModern();
                    break;

                case SideBarStyle.Vista:
                    retValue = new SideBarVisualiserVista();
                    break;
            }

            return retValue;
        }
    }
}
