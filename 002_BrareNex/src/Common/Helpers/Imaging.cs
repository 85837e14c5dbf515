using System.Drawing;
using System.Windows.Forms;

namespace BrareNex.Common.Helpers
{
    public static class Imaging
    {
        public static Image CaptureScreen()
        {
            // The virtual screen spans all monitors and may start at negative coordinates, so its
            // Left and Top are the copy source.
            Rectangle r = SystemInformation.VirtualScreen;
            // The caller owns the returned bitmap and must dispose it.
            var ret = new Bitmap(r.Width, r.Height);

            using (Graphics g = Graphics.FromImage(ret))
            {
                g.CopyFromScreen(r.Left, r.Top, 0, 0, r.Size);
            }

            return ret;
        }
    }
}
