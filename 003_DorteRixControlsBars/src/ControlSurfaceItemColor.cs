/*
 * Fades an item's colour toward the colour of its current ControlSurfaceState over NumberOfSteps
 * calls to Step. SetState applies a change at once when the state is Cold or when no fade or
 * pending change is active. Otherwise the change is held as pending, and Step applies it after
 * NumberOfTransitionSteps ticks or once the running fade completes. End and FastForward apply any
 * pending state before finishing or advancing the fade.
 */
using System.Drawing;
using System.Windows.Forms;
using System.Xml.Serialization;
using System.Resources;
namespace DorteRix.Controls.Bars
{
	internal class ControlSurfaceItemColor : IEffect
	{
        private const int NumberOfSteps            = 10;
        private       Color pCurrentColor;
        private       Color pFinalColor;
        private       ControlSurfaceState pState;
		private       Color pColdColor;
		private       Color pActiveColor;
		private       Color pHotColor;
        private       Color pPressedColor;
        private       Color pCheckedColor;
		private       Color pStartColor;
		private       int   pStepNumber;
		/// <summary>
		/// pTransitionSteps counts down the ticks left before pTransitionState, the pending state,
		/// is applied; zero means nothing is pending.
		/// </summary>
		private       int   pTransitionSteps;
		private       ControlSurfaceState pTransitionState;
		/// <summary>
		/// Holds the state from before the most recent applied change; ProcessSetState compares the
		/// next state with it to detect a return to that state.
		/// </summary>
		private       ControlSurfaceState pPreviousState;

        protected Color ActiveColor
        {
            get {return pActiveColor;}
        }
		public bool BusyWithTransition
		{
			get {return pTransitionSteps > 0 || pStepNumber < NumberOfSteps;}
		}
        protected Color CheckedColor
        {
            get {return pCheckedColor;}
        }
		protected Color ColdColor
		{
			get {return pColdColor;}
		}
		public Color CurrentColor
		{
			get {return pCurrentColor;}
		}
		public int CurrentOpacity
		{
			get {return CurrentColor.A;}
		}
        public Color FinalColor
        {
            get {return pFinalColor;}
        }
		protected Color HotColor
		{
			get {return pHotColor;}
		}
        public bool IsDepressed
        {
            get {return State == ControlSurfaceState.Checked || State == ControlSurfaceState.Pressed;}
        }
        public bool IsFinished
        {
            get {return !BusyWithTransition;}
        }
        public bool IsHot
        {
            get {return State == ControlSurfaceState.Active || State == ControlSurfaceState.Hot || State == ControlSurfaceState.Pressed;}
        }
        protected Color PressedColor
        {
            get {return pPressedColor;}
        }
        public ControlSurfaceState State
        {
            get {return pState;}
        }
        /// <summary>
        /// The chained constructor first initialises using the hot colour as the active colour; the
        /// Initialise call here then overwrites every field with the distinct active colour.
        /// </summary>
        public ControlSurfaceItemColor(Color coldColor, Color activeColor, Color hotColor, Color pressedColor, Color checkedColor, ControlSurfaceState state)
            :this(coldColor, hotColor, pressedColor, checkedColor, state) 
        {
            Initialise(coldColor, activeColor, hotColor, pressedColor, checkedColor, state);
        }
        private int     NumberOfTransitionSteps    = 8;
		public ControlSurfaceItemColor(Color coldColor, Color hotColor, Color pressedColor, Color checkedColor, ControlSurfaceState state)
		{
            Initialise(coldColor, hotColor, hotColor, pressedColor, checkedColor, state);
		}
        /// <summary>
        /// Applies any pending state, which restarts the fade, then jumps straight to its final
        /// colour with the step counter at the end so Step does nothing more.
        /// </summary>
        public void End()
        {
            // If we are in a transition, revert back to correct state
            ResetTransition();
            pStepNumber = NumberOfSteps; // Stop any transitions
            pCurrentColor = pFinalColor;
        }
        public void FastForward()
        {
            ResetTransition();
            // Skips three steps and clamps: step 8 becomes 11, then 10, which shows the final
            // colour.
            pStepNumber += 3;
            if (pStepNumber > NumberOfSteps)
            {
                pStepNumber = NumberOfSteps;
            }
            UpdateColor();
        }
        private Color GetColorFromState(ControlSurfaceState state)
        {
            Color color = Color.Empty;
            switch(state)
            {
                case ControlSurfaceState.Cold:
                    color = pColdColor;
                    break;
                case ControlSurfaceState.Active:
                    color = pActiveColor;
                    break;
                case ControlSurfaceState.Hot:
                    color = pHotColor;
                    break;
                case ControlSurfaceState.Pressed:
                    color = pPressedColor;
                    break;
                case ControlSurfaceState.Checked:
                    color = pCheckedColor;
                    break;
            }
            return color;
        }
        private void Initialise(Color coldColor, Color activeColor, Color hotColor, Color pressedColor, Color checkedColor, ControlSurfaceState state)
        {
            pColdColor    = coldColor;
            pActiveColor  = activeColor;
            pHotColor     = hotColor;
            pPressedColor = pressedColor;
            pCheckedColor = checkedColor;
            pState        = state;
            pPreviousState = state;
            // Starts idle at the final step, with current and final colour both set to the state's
            // colour, so nothing animates until the state changes.
            pStepNumber   = NumberOfSteps;
            pCurrentColor = GetColorFromState(state);
            pFinalColor   = pCurrentColor;
        }
        private void ProcessSetState(ControlSurfaceState state)
        {
            // The new fade starts from the colour now showing, which may be partway through a
            // previous fade.
            pStartColor    = pCurrentColor;
            ControlSurfaceState previousState = pState;
            pState         = state;
            pFinalColor    = GetColorFromState(pState);
            if (pPreviousState != state)
            {
                pStepNumber = 0;
            }
            else
            {
                // Returning to the state held before the last change reverses the count: Hot to
                // Cold reached step 4, then Cold to Hot starts at step 6, leaving 4 steps.
                pStepNumber = NumberOfSteps - pStepNumber;
            }
            pPreviousState = previousState;
            pTransitionSteps = 0;
        }
        private void ResetTransition()
        {
            if (pTransitionSteps > 0)
            {
                ProcessSetState(pTransitionState);
            }
        }
        public void SetState(ControlSurfaceState state)
        {
            if (state != State)
            {
                // A change out of Cold, or one made when idle, is applied immediately; any other
                // change while busy becomes pending.
                if (State == ControlSurfaceState.Cold || IsFinished)
                {
                    ProcessSetState(state);
                    return;
                }
                else
                {
                    // Only the first pending request starts the countdown; later ones replace the
                    // target without restarting it.
                    if (pTransitionSteps == 0)
                    {
                        pTransitionSteps = NumberOfTransitionSteps;
                    }
                    pTransitionState = state;
                }
            }
        }
        public bool Step()
        {
            bool result = (pTransitionSteps > 0);
            if (result)
            {
                // Make a transition
                pTransitionSteps--;
                // The pending state is applied when its countdown ends or the running fade has
                // reached its last step; the reset step number is then advanced in this same call.
                if (pTransitionSteps == 0 || pStepNumber == NumberOfSteps)
                {
                    ProcessSetState(pTransitionState);
                }
            }
            bool busyWithAnimation = pStepNumber < NumberOfSteps;
            if (busyWithAnimation)
            {
                // Make running animation
                pStepNumber   ++;
                UpdateColor();
            }
            // True if this call counted down a pending state or advanced the fade; false means it
            // changed nothing.
            return result || busyWithAnimation;
        }
        private void UpdateColor()
        {
            pCurrentColor = AnimationEffects.GetTransitionColor(pStartColor, pFinalColor, pStepNumber, NumberOfSteps);
        }
	}
}
