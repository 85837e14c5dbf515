/*
 * Shared state for a watermark's glyph pair: a visibility flag that starts true, plus slots for a
 * current glyph and cursor. Setting Visible invalidates the adorner, so its glyphs repaint with
 * the new state.
 */
namespace DorteRix.Controls.Bars
{
    using System.CodeDom.Compiler;
    using System.Resources;
    using System.Windows.Forms.Design.Behavior;

    internal class GlyphVisible
    {
        /// <summary>
        /// Both slots are typed as object, so readers must cast; nothing here limits what is
        /// stored.
        /// </summary>
        private object pCurrentGlyph;
        private object pCurrentGlyphCursor;
        private bool pVisible = true;
        private Adorner pAdorner;

        public GlyphVisible(Adorner adorner)
        {
            this.pAdorner = adorner;
        }

        public object CurrentGlyph
        {
            get
            {
                return this.pCurrentGlyph;
            }
            set
            {
                this.pCurrentGlyph = value;
            }
        }

        public object CurrentGlyphCursor
        {
            get
            {
                return this.pCurrentGlyphCursor;
            }
            set
            {
                this.pCurrentGlyphCursor = value;
            }
        }

        public bool Visible
        {
            get
            {
                return this.pVisible;
            }
            set
            {
                this.pVisible = value;
                // The adorner is invalidated even when the value did not change.
                this.pAdorner.Invalidate();
            }
        }
    }
}
