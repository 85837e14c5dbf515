/*
 * Colour helpers for the bar controls: clamp an alpha value to 0–255, and derive darker, lighter
 * or scaled colours by passing a colour through RGBHSL saturation and brightness changes, then
 * putting back the original alpha.
 */
using System.Drawing;
using System.Windows.Forms;
using Microsoft.Win32;

namespace DorteRix.Controls.Bars
{
	internal class ColorManagement
	{
		#region Construction

		public ColorManagement()
		{
		}

		#endregion

		#region Methods

		public static int ClipOpacity(int opacity)
		{
			if (opacity < 0)
				opacity = 0;
			else if (opacity > 255)
				opacity = 255;

			return opacity;
		}

		public static Color DarkenColor(Color color)
		{
			return Color.FromArgb(color.A,
				RGBHSL.ModifyBrightness(RGBHSL.ModifySaturation(color, 0.85f), 0.85f)
				);
		}

		public static Color LightenColor(Color color)
		{
			return Color.FromArgb(color.A,
				RGBHSL.ModifyBrightness(RGBHSL.ModifySaturation(color, 0.85f), 1.15f)
				);
		}

		public static Color ModifyIntensity(Color color, float factor)
		{
			// A factor above 1 uses its reciprocal for saturation, so 1.25 gives 0.8 while 0.85
			// stays 0.85; brightness always gets the raw factor.
			float delta = (factor > 1F) ? (1 / factor) : factor;
			return Color.FromArgb(color.A,
				RGBHSL.ModifyBrightness(RGBHSL.ModifySaturation(color, delta), factor)
				);
		}
		#endregion
	}
}
