/*
 * Mouse behavior for dragging a watermark rectangle on a control at design time. Mouse down
 * records the start point; on the move glyph it also hides the glyphs and takes a copy of the
 * rectangle. Each move shifts the original by the mouse offset and writes the result live. Mouse
 * up commits the change from original to new once, through SetWatermarkBounds, and shows the
 * glyphs again.
 */
namespace DorteRix.Controls.Bars
{
    using System.CodeDom.Compiler;
    using System.ComponentModel.Design;
    using System.Drawing;
    using System.Runtime.CompilerServices;
    using System.Windows.Forms;
    using System.Windows.Forms.Design.Behavior;

    internal class WatermarkMoveBehavior : Behavior
    {
        private RectangleProperty pRectangleProperty;
        private IComponentChangeService pChangeService;
        /// <summary>
        /// Set on mouse down and cleared on mouse up; while it is false, moves fall through to the
        /// base behavior.
        /// </summary>
        public bool pMouseDown;
        public Point pStartDrag;
        public Rectangle pOriginalWatermarkRectangle;
        public Rectangle pNewWatermarkRectangle;
        private GlyphVisible pGlyphVisible;

        public WatermarkMoveBehavior(GlyphVisible glyphVisible, RectangleProperty rectangleProperty, IComponentChangeService changeService)
        {
            this.pGlyphVisible = glyphVisible;
            this.pRectangleProperty = rectangleProperty;
            this.pChangeService = changeService;
        }

        public override bool OnMouseDown(Glyph g, MouseButtons button, Point mouseLoc)
        {
            this.pMouseDown = true;
            this.pStartDrag = mouseLoc;
            if (g is WatermarkMoveGlyph)
            {
                this.pGlyphVisible.Visible = false;
                Rectangle rectangle3 = this.pRectangleProperty.Value;
                Rectangle rectangle2 = rectangle3;
                this.pOriginalWatermarkRectangle = rectangle3;
                this.pNewWatermarkRectangle = rectangle2;
            }
            return true;
        }

        public override bool OnMouseMove(Glyph g, MouseButtons button, Point mouseLoc)
        {
            if (!this.pMouseDown)
            {
                return base.OnMouseMove(g, button, mouseLoc);
            }
            if (g is WatermarkMoveGlyph)
            {
                // Computed from the original rectangle and start point rather than the previous
                // move, so errors do not build up. E.g. original at (10, 20), drag started at (50,
                // 50), mouse now at (65, 45): the new position is (25, 15), size unchanged.
                this.pNewWatermarkRectangle = new Rectangle((this.pOriginalWatermarkRectangle.Left + mouseLoc.X) - this.pStartDrag.X, (this.pOriginalWatermarkRectangle.Top + mouseLoc.Y) - this.pStartDrag.Y, this.pOriginalWatermarkRectangle.Width, this.pOriginalWatermarkRectangle.Height);
                this.pRectangleProperty.Value = this.pNewWatermarkRectangle;
                this.pRectangleProperty.Control.Refresh();
            }
            return true;
        }

        public override bool OnMouseUp(Glyph g, MouseButtons button)
        {
            if (!this.pMouseDown)
            {
                return false;
            }
            this.pMouseDown = false;
            // The commit runs before the glyph check, for whichever glyph ends the press.
            this.pRectangleProperty.SetWatermarkBounds(this.pOriginalWatermarkRectangle, this.pNewWatermarkRectangle);
            if (g is WatermarkMoveGlyph)
            {
                this.pGlyphVisible.Visible = true;
            }
            return true;
        }
    }
}
