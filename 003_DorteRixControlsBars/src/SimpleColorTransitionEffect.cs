/*
 * Animates a color between a start and an end over a fixed number of steps, tracking a current
 * step from 0 (start) to numberOfSteps (end). ToEndColor and ToStartColor only set the direction.
 * Step, FastForward and End then move the step, and each move recomputes CurrentColor. Changing
 * any start or end value also recomputes it at once. The alpha of the result blends both the
 * colors' own alpha and the separate opacity values.
 */
using System.Drawing;

namespace DorteRix.Controls.Bars
{
    internal class SimpleColorTransitionEffect : IEffect
    {

        private Color pCurrentColor;

        public Color CurrentColor
        {
            get { return pCurrentColor; }
        }

        private Color pEndColor;

        public Color EndColor
        {
            get { return pEndColor; }
            set
            {
                pEndColor = value;
                // Recomputing here keeps CurrentColor in step with the new endpoint without
                // waiting for the next Step.
                UpdateColor();
            }
        }

        private int pEndOpacity = 255;

        public int EndOpacity
        {
            get { return pEndOpacity; }
            set
            {
                pEndOpacity = value;
                UpdateColor();
            }
        }

        /// <summary>
        /// Finished means the step has reached the limit for the current direction: 0 toward the
        /// start, numberOfSteps toward the end.
        /// </summary>
        public bool IsFinished
        {
            get
            {
                if (!pToEnd)
                {
                    return pCurrentStep == 0;
                }
                else
                {
                    return pCurrentStep == pNumberOfSteps;
                }
            }
        }

        private Color pStartColor;

        public Color StartColor
        {
            get { return pStartColor; }
            set
            {
                pStartColor = value;
                UpdateColor();
            }
        }

        private int pStartOpacity = 255;

        public int StartOpacity
        {
            get { return pStartOpacity; }
            set
            {
                pStartOpacity = value;
                UpdateColor();
            }
        }

        private bool pToEnd;

        private int pCurrentStep;
        private int pNumberOfSteps;

        public SimpleColorTransitionEffect(int numberOfSteps)
        {
            pNumberOfSteps = numberOfSteps;
        }

        public void End()
        {
            if (!pToEnd)
            {
                pCurrentStep = 0;
            }
            else
            {
                pCurrentStep = pNumberOfSteps;
            }
            UpdateColor();
        }

        public void FastForward()
        {
            if (!pToEnd)
            {
                // Halves the distance left to 0, rounding toward staying put: from step 7 it goes
                // to 7 - 3 = 4, and from 1 it stays at 1, so only End or Step reaches 0.
                pCurrentStep = pCurrentStep - pCurrentStep / 2;
            }
            else
            {
                // Halves the distance left to the end: with 10 steps, from 3 it goes to 3 + 7/2 =
                // 6.
                pCurrentStep = pCurrentStep + (pNumberOfSteps - pCurrentStep) / 2;
            }
            UpdateColor();
        }

        /// <summary>
        /// Moves one step in the current direction and returns false, without changing the color,
        /// when already at that direction's limit.
        /// </summary>
        public bool Step()
        {
            if (!pToEnd)
            {
                if (pCurrentStep == 0)
                {
                    return false;
                }
                pCurrentStep -= 1;
            }
            else
            {
                if (pCurrentStep == pNumberOfSteps)
                {
                    return false;
                }
                pCurrentStep += 1;
            }
            UpdateColor();
            return true;
        }

        public void ToEndColor()
        {
            // Only the direction changes; CurrentColor moves on the next Step, FastForward or End.
            pToEnd = true;
        }

        public void ToStartColor()
        {
            pToEnd = false;
        }

        private void UpdateColor()
        {
            Color newColor = AnimationEffects.GetTransitionColor(pStartColor, pEndColor, pCurrentStep, pNumberOfSteps);
            // The opacity is scaled by the color's own alpha: opacity 128 with alpha 128 gives 128
            // * 128 / 255 = 64.
            int startOpacity = StartOpacity * StartColor.A / 255;
            int endOpacity = EndOpacity * EndColor.A / 255;
            int newOpacity = AnimationEffects.GetTransitionOpacity(startOpacity, endOpacity, pCurrentStep, pNumberOfSteps);
            pCurrentColor = Color.FromArgb(newOpacity, newColor.R, newColor.G, newColor.B);
        }
    }
}
