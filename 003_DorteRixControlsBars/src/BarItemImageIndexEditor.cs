/*
 * Draws a preview of a bar item's image in a property grid: it asks
 * BarItemImageIndexConverter.GetParentImageList for the image list tied to the edited context,
 * turns the value into an index, and draws that image into the preview bounds.
 */
namespace DorteRix.Controls.Bars
{


    #region BarItemImageIndexEditor class

    /// <remarks>
    /// <para>
    /// Class BarItemImageIndexEditor
    /// </para>
    /// </remarks>
    /// @exclude
    internal class BarItemImageIndexEditor : System.Drawing.Design.UITypeEditor
    {

        public BarItemImageIndexEditor()
            : base()
        // NOP
        {
        }

        public override bool GetPaintValueSupported(System.ComponentModel.ITypeDescriptorContext context)
        {
            // Always reports support, so the grid calls PaintValue and shows a preview box, even
            // when PaintValue draws nothing.
            return true;
        }

        public override void PaintValue(System.Drawing.Design.PaintValueEventArgs e)
        {
            System.Windows.Forms.ImageList found = BarItemImageIndexConverter.GetParentImageList(e.Context);
            if (found != null)
            {
                int idx = -1;
                if (e.Value is int)
                {
                    idx = (int)e.Value;
                }
                else if (e.Value is string)
                {
                    // A string value is taken as an image key; a key not in the list gives -1, so
                    // nothing is drawn.
                    idx = found.Images.Keys.IndexOf((string)e.Value);
                }
                // Skips out-of-range values, e.g. index 5 with 3 images, and the -1 kept when the
                // value is neither int nor string.
                if (idx >= 0 && idx < found.Images.Count)
                {
                    e.Graphics.DrawImage(found.Images[idx], e.Bounds);
                }
            }
        }
    }
    #endregion

}
