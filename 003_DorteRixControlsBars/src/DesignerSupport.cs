/*
 * Static helpers for design-time UI upkeep. RefreshComponentSection gets a selection service from
 * a bar or from an action list and toggles a selected, design-mode component off and on, so
 * selection-change handlers run again. RefreshDesignerActionList asks the action UI service to
 * refresh a bar's smart tag. SetupWatermarkDesignerSupport builds an adorner with a move glyph and
 * a size glyph. Both share one visibility object and one rectangle property for dragging a
 * watermark on a control.
 */
namespace DorteRix.Controls.Bars
{
    using System.CodeDom.Compiler;
    using System.ComponentModel;
    using System.ComponentModel.Design;
    using System.Windows.Forms;
    using System.Windows.Forms.Design;
    using System.Windows.Forms.Design.Behavior;

    internal class DesignerSupport
    {
        public static void RefreshComponentSection(Bar bar)
        {
            ISelectionService service = (ISelectionService) bar.GetDesignTimeService(typeof(ISelectionService));
            RefreshComponentSection(bar, service);
        }

        public static void RefreshComponentSection(Component component, DesignerActionList designerActionList)
        {
            ISelectionService service = (ISelectionService) designerActionList.GetService(typeof(ISelectionService));
            RefreshComponentSection(component, service);
        }

        public static void RefreshComponentSection(Component component, ISelectionService selectionService)
        {
            // Nothing happens for unsited or runtime components, or for ones not selected, since
            // toggling an unselected component would select it.
            if (((selectionService != null) && (component.Site != null)) && (component.Site.DesignMode && selectionService.GetComponentSelected(component)))
            {
                Component[] array = new Component[] { component };
                // The first toggle deselects and the second reselects, so the net selection is
                // unchanged but two selection changes are raised.
                selectionService.SetSelectedComponents(array, SelectionTypes.Toggle);
                Component[] componentArray2 = new Component[] { component };
                selectionService.SetSelectedComponents(componentArray2, SelectionTypes.Toggle);
            }
        }

        public static void RefreshDesignerActionList(Bar bar)
        {
            DesignerActionUIService service = (DesignerActionUIService) bar.GetDesignTimeService(typeof(DesignerActionUIService));
            // If the action UI service is not available, nothing is refreshed.
            if (service != null)
            {
                service.Refresh(bar);
            }
        }

        public static Adorner SetupWatermarkDesignerSupport(Control control, string watermark, string watermarkRectangle, BehaviorService behaviorService, IComponentChangeService changeService)
        {
            // An empty lock property name means RectangleProperty looks up no lock, and Locked
            // then reads as false.
            return SetupWatermarkDesignerSupport(control, watermark, watermarkRectangle, "", behaviorService, changeService);
        }

        public static Adorner SetupWatermarkDesignerSupport(Control control, string watermark, string watermarkRectangle, string lockWatermark, BehaviorService behaviorService, IComponentChangeService changeService)
        {
            RectangleProperty property = new RectangleProperty(control, watermark, watermarkRectangle, lockWatermark);
            Adorner adorner = new Adorner();
            // Both behaviors and both glyphs share this object. A drag on one glyph can therefore
            // hide the pair, and setting its Visible repaints this adorner.
            GlyphVisible glyphVisible = new GlyphVisible(adorner);
            WatermarkMoveBehavior behavior = new WatermarkMoveBehavior(glyphVisible, property, changeService);
            WatermarkSizeBehavior behavior2 = new WatermarkSizeBehavior(glyphVisible, property, changeService);
            WatermarkMoveGlyph glyph = new WatermarkMoveGlyph(property, behavior, behaviorService, glyphVisible);
            WatermarkSizeGlyph glyph2 = new WatermarkSizeGlyph(property, behavior2, behaviorService, glyphVisible, adorner);
            adorner.Glyphs.Add(glyph);
            adorner.Glyphs.Add(glyph2);
            return adorner;
        }
    }
}
