/*
 * Smart-tag panel for a SideBar. GetSortedActionItems lists the entries shown, grouped under
 * Items, Appearance, Layout and About. Method entries refer to methods of this class by name
 * string, so each name must match a public method here. The command methods hand their action to
 * the SideBarDesigner and route any exception to ExceptionHandler, so a failure does not escape
 * into the design surface. Property entries read the bar directly and write through design-time
 * property setting.
 */
namespace DorteRix.Controls.Bars
{
    using System;
    using System.CodeDom.Compiler;
    using System.ComponentModel.Design;
    using System.Drawing.Design;
    using System.Windows.Forms;
    using System.Drawing.Imaging;
    using System.Resources;
    using System.Windows.Forms.Design;
    using System.Windows.Forms.Design.Behavior;
    using System.Runtime.CompilerServices;

    internal class SideBarDesignerActionList : DesignerActionList
    {
        private SideBar pSideBar;
        private SideBarDesigner pSideBarDesigner;

        public SideBarDesignerActionList(SideBarDesigner sideBarDesigner, SideBar sideBar)
            : base(sideBar)
        {
            this.pSideBar = sideBar;
            this.pSideBarDesigner = sideBarDesigner;
        }

        public void AddItem()
        {
            try
            {
                // The designer receives the item type; BarItemFactory builds an item only for
                // SideBarItem.
                this.pSideBarDesigner.AddCommand(typeof(SideBarItem));
            }
            catch (Exception exception)
            {
                ExceptionHandler.Process(exception);
            }
        }

        public void ApplyStyle()
        {
            try
            {
                this.pSideBarDesigner.ApplyStyle();
            }
            catch (Exception exception)
            {
                ExceptionHandler.Process(exception);
            }
        }

        public void Clear()
        {
            try
            {
                this.pSideBarDesigner.Clear();
            }
            catch (Exception exception)
            {
                ExceptionHandler.Process(exception);
            }
        }

        public override DesignerActionItemCollection GetSortedActionItems()
        {
            DesignerActionItemCollection items = new DesignerActionItemCollection();
            items.Add(new DesignerActionHeaderItem("Items"));
            // The final true also lists each method entry as a designer verb, besides showing it
            // in the panel.
            items.Add(new DesignerActionMethodItem(this, "AddItem", "Add item", "Items", true));
            // The member name Items binds to the method below, which opens the item collection
            // editor through the designer.
            items.Add(new DesignerActionMethodItem(this, "Items", "Items ...", "Items", true));
            items.Add(new DesignerActionMethodItem(this, "Clear", "Clear", "Items", true));
            items.Add(new DesignerActionHeaderItem("Appearance"));
            items.Add(new DesignerActionPropertyItem("Animate", "Animate", "Appearance"));
            items.Add(new DesignerActionPropertyItem("Style", "Style:", "Appearance"));
            items.Add(new DesignerActionMethodItem(this, "SaveStyle", "Save style", "Appearance", true));
            // The label is built each time the list is requested, from the bar's current style
            // provider name, so it follows style changes.
            items.Add(new DesignerActionMethodItem(this, "ApplyStyle", "Apply style " + StyleManager.GetStyleProviderName(this.pSideBar), "Appearance", true));
            // The category is Layout, matching the Dock and Collapsed entries below, while the
            // header shows the longer text.
            items.Add(new DesignerActionHeaderItem("Layout and behavior", "Layout"));
            items.Add(new DesignerActionPropertyItem("Dock", "Dock:", "Layout"));
            items.Add(new DesignerActionPropertyItem("Collapsed", "Collapsed", "Layout"));
            items.Add(new DesignerActionMethodItem(this, "About", "About", "About", true));
            return items;
        }

        public void Items()
        {
            try
            {
                this.pSideBarDesigner.EditItems();
            }
            catch (Exception exception)
            {
                ExceptionHandler.Process(exception);
            }
        }

        public void SaveStyle()
        {
            try
            {
                this.pSideBarDesigner.SaveStyle();
            }
            catch (Exception exception)
            {
                ExceptionHandler.Process(exception);
            }
        }

        /// <summary>
        /// Property entries bind to these properties by name. Each getter reads the bar directly,
        /// while each setter uses design-time setting, so the designer sees the change.
        /// </summary>
        public bool Animate
        {
            get
            {
                return this.pSideBar.Animate;
            }
            set
            {
                PropertyUtilities.SetDesignTimePropertyValue(this.pSideBar, "Animate", value);
            }
        }

        public bool Collapsed
        {
            get
            {
                return this.pSideBar.Collapsed;
            }
            set
            {
                PropertyUtilities.SetDesignTimePropertyValue(this.pSideBar, "Collapsed", value);
                // After the change, the bar's selection is toggled, so views bound to the
                // selection read the new collapsed state.
                DesignerSupport.RefreshComponentSection(this.pSideBar, this);
            }
        }

        public DockStyle Dock
        {
            get
            {
                return this.pSideBar.Dock;
            }
            set
            {
                PropertyUtilities.SetDesignTimePropertyValue(this.pSideBar, "Dock", value);
            }
        }

        public SideBarStyle Style
        {
            get
            {
                return this.pSideBar.Style;
            }
            set
            {
                PropertyUtilities.SetDesignTimePropertyValue(this.pSideBar, "Style", value);
            }
        }
    }
}
