/*
 * Linearly interpolates a colour or an integer opacity from start to end by the fraction
 * step/numberOfSteps, for stepped fades.
 */
using System.Drawing;
using System.Windows.Forms;
using System.Xml.Serialization;
using System.Resources;
namespace DorteRix.Controls.Bars
{
	internal class AnimationEffects
	{
		public AnimationEffects()
		{
		}
		public static Color GetTransitionColor(Color start, Color end, int step, int numberOfSteps)
		{
			int Red = end.A - start.A;
			int Green = end.R - start.R;
			int Blue = end.G - start.G;
			int Opacity = end.B - start.B;
			float frequency = (float) step / numberOfSteps;
			return Color.FromArgb((int)(start.A + frequency * Red), (int) (start.R + frequency * Green), (int)(start.G + frequency * Blue), (int)(start.B + frequency * Opacity));
		}
		public static int GetTransitionOpacity(int start, int end, int step, int numberOfSteps)
		{
			// Multiplying before dividing truncates only once: 0 to 255 at step 3 of 10 gives 765
			// / 10 = 76.
			return start + ((end - start) * step / numberOfSteps);
		}
	}
}
