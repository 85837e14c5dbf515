using System.Collections;
using System.ComponentModel;
using System.Windows.Forms;

namespace DorteRix.Controls.Bars
{
    /// <summary>
    /// Converter of a bar item's ImageIndex. The images come from the ImageList of the bar that
    /// holds the item being edited.
    /// </summary>
    internal class BarItemImageIndexConverter : ImageIndexConverter
    {
        /// <summary>
        /// The ImageList of the edited item's bar, or null. With several items selected the first
        /// one is used.
        /// </summary>
        public static ImageList GetParentImageList(ITypeDescriptorContext context)
        {
            if (context == null)
                return null;

            object instance = context.Instance;
            object[] instances = instance as object[];
            if (instances != null && instances.Length > 0)
                instance = instances[0];

            BarItem item = instance as BarItem;
            if (item == null || item.Parent == null)
                return null;

            return item.Parent.ImageList;
        }

        public override StandardValuesCollection GetStandardValues(ITypeDescriptorContext context)
        {
            ArrayList values = new ArrayList();
            ImageList imageList = GetParentImageList(context);
            if (imageList != null)
            {
                for (int i = 0; i < imageList.Images.Count; i++)
                    values.Add(i);
            }
            values.Add(-1);
            return new StandardValuesCollection(values);
        }
    }
}
