/*
 * Design-time support for CollapsingGroupPanel. Initialize builds a watermark adorner through
 * DesignerSupport and hands it to an AdornerSwitch, so the adorner appears only while the panel is
 * selected. For a newly dropped panel, InitializeNewComponent sets default text, border and footer
 * sizes, and images from embedded resources through PropertyUtilities. Auto-scroll and RightToLeft
 * are hidden from the property grid, and the smart tag offers an action list bound to the panel.
 * Dispose releases the switch.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Drawing;
using System.IO;
using System.Reflection;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using System.Windows.Forms.Design.Behavior;

namespace DorteRix.Controls.Bars
{
	internal class CollapsingGroupPanelDesigner : ParentControlDesigner
	{
		private CollapsingGroupPanel pCollapsingGroupPanel;

		private Adorner pWatermarkAdorner;

		private AdornerSwitch pAdornerSwitch;

		public override DesignerActionListCollection ActionLists
		{
			get
			{
				// A new action list wrapping the panel is built on each request.
				return new DesignerActionListCollection(new DesignerActionList[] { new CollapsingGroupPanelDesignerActionList(this.pCollapsingGroupPanel) });
			}
		}

		public CollapsingGroupPanelDesigner()
		{
		}

		protected override void Dispose(bool disposing)
		{
			try
			{
				// The switch exists only after Initialize has run.
				if (this.pAdornerSwitch != null)
				{
					this.pAdornerSwitch.Dispose();
				}
				base.Dispose(disposing);
			}
			catch (Exception exception)
			{
				ExceptionHandler.Process(exception);
			}
		}

		private void InitialiseAppearance()
		{
			PropertyUtilities.SetDesignTimePropertyValue(this.pCollapsingGroupPanel, "HeaderBorderWidth", 1);
			PropertyUtilities.SetDesignTimePropertyValue(this.pCollapsingGroupPanel, "FooterLineHeight", 4);
		}

		private void InitialiseImages()
		{
			Assembly assembly = Assembly.GetAssembly(base.GetType());
			// Each resource name is the designer's namespace plus ".Resources." and a file name. A
			// missing resource yields null, and that image is left unset.
			Stream manifestResourceStream = assembly.GetManifestResourceStream(string.Concat(base.GetType().Namespace, ".Resources.CollapsingGroupPanelHeaderImage.png"));
			if (manifestResourceStream != null)
			{
				PropertyUtilities.SetDesignTimePropertyValue(this.pCollapsingGroupPanel, "HeaderImage", Image.FromStream(manifestResourceStream));
			}
			manifestResourceStream = assembly.GetManifestResourceStream(string.Concat(base.GetType().Namespace, ".Resources.CollapsingGroupPanelFooterImage.png"));
			if (manifestResourceStream != null)
			{
				PropertyUtilities.SetDesignTimePropertyValue(this.pCollapsingGroupPanel, "FooterImage", Image.FromStream(manifestResourceStream));
			}
			manifestResourceStream = assembly.GetManifestResourceStream(string.Concat(base.GetType().Namespace, ".Resources.CollapsingGroupPanelWatermark.png"));
			if (manifestResourceStream != null)
			{
				PropertyUtilities.SetDesignTimePropertyValue(this.pCollapsingGroupPanel, "Watermark", Image.FromStream(manifestResourceStream));
				// Bounds are computed after Watermark is set, because the locator reads the
				// panel's Watermark, just assigned, and fits it into BodyBounds.
				PropertyUtilities.SetDesignTimePropertyValue(this.pCollapsingGroupPanel, "WatermarkBounds", this.pCollapsingGroupPanel.WatermarkLocator.CreateNewBounds(this.pCollapsingGroupPanel.Watermark, this.pCollapsingGroupPanel.BodyBounds));
			}
		}

		private void InitialiseText()
		{
			PropertyUtilities.SetDesignTimePropertyValue(this.pCollapsingGroupPanel, "HeaderText", "Header text");
			PropertyUtilities.SetDesignTimePropertyValue(this.pCollapsingGroupPanel, "FooterText", "Footer text");
			PropertyUtilities.SetDesignTimePropertyValue(this.pCollapsingGroupPanel, "FooterTextCollapsed", "Collapsed footer text");
		}

		public override void Initialize(IComponent component)
		{
			base.Initialize(component);
			this.pCollapsingGroupPanel = (CollapsingGroupPanel)component;
			BehaviorService service = (BehaviorService)this.GetService(typeof(BehaviorService));
			IComponentChangeService service1 = (IComponentChangeService)this.GetService(typeof(IComponentChangeService));
			// The adorner is tied to the Watermark, WatermarkBounds and LockWatermark properties
			// by name.
			this.pWatermarkAdorner = DesignerSupport.SetupWatermarkDesignerSupport(this.pCollapsingGroupPanel, "Watermark", "WatermarkBounds", "LockWatermark", service, service1);
			this.pAdornerSwitch = new AdornerSwitch(this.pCollapsingGroupPanel, (ISelectionService)this.GetService(typeof(ISelectionService)), service);
			this.pAdornerSwitch.AddAdorner(this.pWatermarkAdorner);
		}

		public override void InitializeNewComponent(IDictionary defaultValues)
		{
			base.InitializeNewComponent(defaultValues);
			// This runs only for a component newly created at design time, so a panel reloaded
			// from a saved form keeps its stored values.
			this.InitialiseText();
			this.InitialiseAppearance();
			this.InitialiseImages();
		}

		protected override void PreFilterProperties(IDictionary properties)
		{
			base.PreFilterProperties(properties);
			// Removing entries here hides them from the property grid for this panel only.
			properties.Remove("AutoScroll");
			properties.Remove("AutoScrollMargin");
			properties.Remove("AutoScrollMinSize");
			properties.Remove("RightToLeft");
		}
	}
}
