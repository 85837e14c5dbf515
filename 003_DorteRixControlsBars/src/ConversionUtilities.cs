/*
 * Converts a WinForms HorizontalAlignment into the StringAlignment that GDI+ string formatting
 * uses, so the side bar visualisers can align header text from TitleTextAlign.
 */
namespace DorteRix.Controls.Bars
{
    internal class ConversionUtilities
    {
        public ConversionUtilities()
        {
        }

        public static System.Drawing.StringAlignment StringAlignmentFromHorizontalAlignment(
                                                               System.Windows.Forms.HorizontalAlignment alignment)
        {
            // Center is the starting value, so Center, and any value other than Left or Right,
            // comes back as Center; Left maps to Near and Right to Far.
            System.Drawing.StringAlignment retValue = System.Drawing.StringAlignment.Center;
            if (alignment == System.Windows.Forms.HorizontalAlignment.Left)
            {
                retValue = System.Drawing.StringAlignment.Near;
            }
            else if (alignment == System.Windows.Forms.HorizontalAlignment.Right)
            {
                retValue = System.Drawing.StringAlignment.Far;
            }

            return retValue;
        }
    }
}
