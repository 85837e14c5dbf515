/*
 * Creates bar items and attaches them to a bar. CreateItem builds a design-time SideBarItem
 * through the designer host and gives it a host-created, auto-scrolling panel. InitialiseItem
 * instead gives an existing item a plain new panel. Both routes end in SideBarItemSetProperties,
 * which sets the parent and index, sizes the panel to the bar's panel area and adds it to the
 * bar's controls. When asked, it also fills in default text and image.
 */
namespace DorteRix.Controls.Bars
{
    using System;
    using System.CodeDom.Compiler;
    using System.ComponentModel.Design;
    using System.Drawing;
    using System.IO;
    using System.Reflection;
    using System.Windows.Forms;

    internal class BarItemFactory
    {
        public static BarItem CreateItem(Bar bar, System.Type itemType)
        {
            // Any item type other than SideBarItem yields null.
            BarItem item = null;
            if (itemType == typeof(SideBarItem))
            {
                item = CreateSideBarItem(bar);
            }
            return item;
        }

        public static SideBarItem CreateSideBarItem(Bar bar)
        {
            IDesignerHost service = (IDesignerHost) bar.GetDesignTimeService(typeof(IDesignerHost));
            SideBarItem item = (SideBarItem) service.CreateComponent(typeof(SideBarItem));
            item.PasteCompleted();
            SideBar sideBar = (SideBar) bar;
            Panel panel = service.CreateComponent(typeof(Panel)) as Panel;
            // The panel and its AutoScroll are set through design-time property setting, so the
            // host sees the changes; InitialiseSideBarItem assigns them directly instead.
            PropertyUtilities.SetDesignTimePropertyValue(item, "InternalPanel", panel);
            PropertyUtilities.SetDesignTimePropertyValue(panel, "AutoScroll", true);
            // The index is the current item count, so the item goes at the end: with three items
            // it gets index 3.
            SideBarItemSetProperties(false, true, sideBar, item, sideBar.Items.Count);
            return item;
        }

        public static void InitialiseItem(bool attachParent, bool setProperties, Bar bar, BarItem item, int index)
        {
            if (item is SideBarItem)
            {
                InitialiseSideBarItem(attachParent, setProperties, bar as SideBar, item as SideBarItem, index);
            }
        }

        public static void InitialiseSideBarItem(bool attachParent, bool setProperties, SideBar bar, SideBarItem item, int index)
        {
            item.InternalPanel = new Panel();
            item.InternalPanel.AutoScroll = true;
            SideBarItemSetProperties(attachParent, setProperties, bar, item, index);
        }

        private static void SideBarItemSetProperties(bool attachParent, bool setProperties, SideBar bar, SideBarItem newItem, int index)
        {
            // With attachParent false, Parent is set as a design-time property; otherwise
            // AttachParent is called directly.
            if (!attachParent)
            {
                PropertyUtilities.SetDesignTimePropertyValue(newItem, "Parent", bar);
            }
            else
            {
                newItem.AttachParent(bar);
            }
            PropertyUtilities.SetDesignTimePropertyValue(newItem, "Index", index);
            // The panel takes the bar's current panel area before it is added, so it appears in
            // place at once.
            newItem.InternalPanel.Bounds = bar.PanelBounds;
            ((Control) bar).Controls.Add(newItem.InternalPanel);
            if (setProperties)
            {
                // Text defaults to the site name when the item is sited, else to the item's Name.
                string text = (newItem.Site != null) ? newItem.Site.Name : newItem.Name;
                PropertyUtilities.SetDesignTimePropertyValue(newItem, "Text", text);
                // A default image is loaded only when no image, image index or image key is set,
                // so an item that already has one keeps it.
                if (((newItem.Image == null) && (newItem.ImageIndex == -1)) && (newItem.ImageKey == ""))
                {
                    Stream stream = null;
                    // The resource is looked up in the assembly and namespace of the item's own
                    // type. If it is absent, the stream is null and the item stays without an
                    // image.
                    stream = Assembly.GetAssembly(newItem.GetType()).GetManifestResourceStream(newItem.GetType().Namespace + ".Resources.SideBarButtonDefaultImage.png");
                    if (stream != null)
                    {
                        PropertyUtilities.SetDesignTimePropertyValue(newItem, "Image", Image.FromStream(stream));
                    }
                }
            }
        }
    }
}
