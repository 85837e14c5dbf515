/*
 * Animates an integer opacity between a start and an end value over a fixed number of steps, with
 * the current step running from 0 (start) to numberOfSteps (end). ToEndOpacity and ToStartOpacity
 * only choose the direction. Step, FastForward and End move the step and recompute CurrentOpacity.
 * Setting either endpoint also recomputes it at once.
 */
namespace DorteRix.Controls.Bars
{
    internal class SimpleOpacityTransitionEffect : IEffect
    {

        private int pCurrentOpacity;

        public int CurrentOpacity
        {
            get { return pCurrentOpacity; }
        }

        private int pEndOpacity;

        public int EndOpacity
        {
            get { return pEndOpacity; }
            set
            {
                pEndOpacity = value;
                UpdateOpacity();
            }
        }

        /// <summary>
        /// Reports whether the step has reached the limit for the chosen direction.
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

        private int pStartOpacity;

        public int StartOpacity
        {
            get { return pStartOpacity; }
            set
            {
                pStartOpacity = value;
                UpdateOpacity();
            }
        }

        private bool pToEnd;

        private int pCurrentStep;
        private int pNumberOfSteps;

        public SimpleOpacityTransitionEffect(int numberOfSteps)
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
            UpdateOpacity();
        }

        public void FastForward()
        {
            if (!pToEnd)
            {
                // Halves the remaining distance with integer division: from 5 it goes to 5 - 2 =
                // 3, and from 1 it stays at 1, so End or Step is needed to reach 0.
                pCurrentStep = pCurrentStep - pCurrentStep / 2;
            }
            else
            {
                pCurrentStep = pCurrentStep + (pNumberOfSteps - pCurrentStep) / 2;
            }
            UpdateOpacity();
        }

        /// <summary>
        /// Returns false, leaving the opacity unchanged, once the step is already at the limit for
        /// the current direction.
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
            UpdateOpacity();
            return true;
        }

        /// <summary>
        /// Sets only the direction; the opacity starts moving on the next Step, FastForward or End.
        /// </summary>
        public void ToEndOpacity()
        {
            pToEnd = true;
        }

        public void ToStartOpacity()
        {
            pToEnd = false;
        }

        private void UpdateOpacity()
        {
            // Every change to the step or an endpoint comes through here, so CurrentOpacity always
            // matches the current step.
            pCurrentOpacity = AnimationEffects.GetTransitionOpacity(pStartOpacity, pEndOpacity, pCurrentStep, pNumberOfSteps);
        }

    }
}
