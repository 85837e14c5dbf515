using System.Collections;
using System.ComponentModel;
using System.Windows.Forms;

namespace DorteRix.Controls.Bars.Designers
{
    /// <summary>
    /// Converter of a bar item's ImageKey: offers the keys of the ImageList of the item's bar.
    /// </summary>
    internal class BarItemImageKeyConverter : ImageKeyConverter
    {
        public override StandardValuesCollection GetStandardValues(ITypeDescriptorContext context)
        {
            ArrayList values = new ArrayList();
            ImageList imageList = BarItemImageIndexConverter.GetParentImageList(context);
            if (imageList != null)
            {
                foreach (string key in imageList.Images.Keys)
                    values.Add(key);
            }
            values.Add("");
            return new StandardValuesCollection(values);
        }
    }
}
