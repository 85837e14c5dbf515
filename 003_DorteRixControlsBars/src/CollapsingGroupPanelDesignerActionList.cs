/*
 * Supplies the design-time smart-tag panel of a CollapsingGroupPanel. GetSortedActionItems names
 * the properties of this list to show, and the designer reads and writes them through those names.
 * Each getter reads the panel directly, while each setter passes the value to PropertyUtilities
 * rather than assigning the panel property itself.
 */
namespace DorteRix.Controls.Bars
{
    using System.ComponentModel.Design;
    using System.Windows.Forms;

    /// <summary>
    /// Smart-tag list for the collapsing group panel: its texts and how it collapses. Values are
    /// set through property descriptors so the designer records them and they can be undone.
    /// </summary>
    internal class CollapsingGroupPanelDesignerActionList : DesignerActionList
    {
        /// <summary>
        /// The panel whose properties are shown, also passed to the base class as its component.
        /// </summary>
        private CollapsingGroupPanel pCollapsingGroupPanel;

        public CollapsingGroupPanelDesignerActionList(CollapsingGroupPanel collapsingGroupPanel)
            : base(collapsingGroupPanel)
        {
            this.pCollapsingGroupPanel = collapsingGroupPanel;
        }

        /// <summary>
        /// The first argument of each DesignerActionPropertyItem must match a public property of
        /// this class by name, since the smart-tag panel finds the property through that name. The
        /// third argument places the item under the header of the same category, so "ShowFooter"
        /// with category "Layout" appears under the header shown as "Layout and behavior", whose
        /// category is "Layout".
        /// </summary>
        public override DesignerActionItemCollection GetSortedActionItems()
        {
            DesignerActionItemCollection items = new DesignerActionItemCollection();
            items.Add(new DesignerActionHeaderItem("Text"));
            items.Add(new DesignerActionPropertyItem("HeaderText", "Header text:", "Text"));
            items.Add(new DesignerActionPropertyItem("FooterText", "Footer text:", "Text"));
            items.Add(new DesignerActionHeaderItem("Layout and behavior", "Layout"));
            items.Add(new DesignerActionPropertyItem("ShowFooter", "Show footer", "Layout"));
            items.Add(new DesignerActionPropertyItem("CollapseDirection", "Collapse direction:", "Layout"));
            items.Add(new DesignerActionPropertyItem("Collapsed", "Collapsed", "Layout"));
            items.Add(new DesignerActionPropertyItem("Dock", "Dock:", "Layout"));
            return items;
        }

        public string HeaderText
        {
            get { return this.pCollapsingGroupPanel.HeaderText; }
            set { PropertyUtilities.SetDesignTimePropertyValue(this.pCollapsingGroupPanel, "HeaderText", value); }
        }

        public string FooterText
        {
            get { return this.pCollapsingGroupPanel.FooterText; }
            set { PropertyUtilities.SetDesignTimePropertyValue(this.pCollapsingGroupPanel, "FooterText", value); }
        }

        public bool ShowFooter
        {
            get { return this.pCollapsingGroupPanel.ShowFooter; }
            set { PropertyUtilities.SetDesignTimePropertyValue(this.pCollapsingGroupPanel, "ShowFooter", value); }
        }

        public CollapseDirection CollapseDirection
        {
            get { return this.pCollapsingGroupPanel.CollapseDirection; }
            set { PropertyUtilities.SetDesignTimePropertyValue(this.pCollapsingGroupPanel, "CollapseDirection", value); }
        }

        public bool Collapsed
        {
            get { return this.pCollapsingGroupPanel.Collapsed; }
            set
            {
                // Unlike the other setters, this one also calls
                // DesignerSupport.RefreshComponentSection with this list after the value is set.
                PropertyUtilities.SetDesignTimePropertyValue(this.pCollapsingGroupPanel, "Collapsed", value);
                DesignerSupport.RefreshComponentSection(this.pCollapsingGroupPanel, this);
            }
        }

        public DockStyle Dock
        {
            get { return this.pCollapsingGroupPanel.Dock; }
            set { PropertyUtilities.SetDesignTimePropertyValue(this.pCollapsingGroupPanel, "Dock", value); }
        }
    }
}
