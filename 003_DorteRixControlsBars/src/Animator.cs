using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace DorteRix.Controls.Bars
{
    /// <summary>
    /// Runs colour and opacity effects for a control: a timer steps every registered effect and
    /// repaints its area, and drops it once it stops changing. The timer runs only while there is
    /// something to animate.
    /// </summary>
    internal class Animator
    {
        private const int Interval = 20;

        private Control pControl;
        private Timer pTimer;
        private List<GraphicsItemEffect> pEffects = new List<GraphicsItemEffect>();

        public Animator(Control control)
        {
            pControl = control;
            pTimer = new Timer();
            pTimer.Interval = Interval;
            pTimer.Tick += OnTick;
        }

        /// <summary>
        /// An effect already running only takes the new bounds, so it is never stepped twice.
        /// </summary>
        public void AddAnimationEffect(GraphicsItemEffect graphicsItemEffect)
        {
            GraphicsItemEffect existing = Find(graphicsItemEffect.ItemEffect);
            if (existing != null)
            {
                existing.Bounds = graphicsItemEffect.Bounds;
            }
            else
            {
                pEffects.Add(graphicsItemEffect);
            }
            pTimer.Enabled = true;
        }

        /// <summary>
        /// Does nothing for an effect that is not running.
        /// </summary>
        public void UpdateAnimationEffectBounds(IEffect effect, Rectangle bounds)
        {
            GraphicsItemEffect existing = Find(effect);
            if (existing != null)
            {
                existing.Bounds = bounds;
            }
        }

        private GraphicsItemEffect Find(IEffect effect)
        {
            foreach (GraphicsItemEffect graphicsItemEffect in pEffects)
            {
                if (graphicsItemEffect.ItemEffect == effect)
                    return graphicsItemEffect;
            }
            return null;
        }

        private void OnTick(object sender, System.EventArgs e)
        {
            foreach (GraphicsItemEffect graphicsItemEffect in pEffects.ToArray())
            {
                bool changing = graphicsItemEffect.ItemEffect.Step();
                if (!pControl.IsDisposed)
                {
                    pControl.Invalidate(graphicsItemEffect.Bounds);
                }
                if (!changing)
                {
                    pEffects.Remove(graphicsItemEffect);
                }
            }
            if (pEffects.Count == 0 || pControl.IsDisposed)
            {
                pTimer.Enabled = false;
            }
        }
    }
}
