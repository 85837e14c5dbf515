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

        /// <summary>
        /// The window of this program behind the handle, copied from the screen at its place and size;
        /// any other handle gives the whole screen.
        /// </summary>
        public static Image CaptureWindow(System.IntPtr handle)
        {
            Control c = Control.FromHandle(handle);
            if (c == null) return CaptureScreen();
            var ret = new Bitmap(System.Math.Max(1, c.Width), System.Math.Max(1, c.Height));
            using (Graphics g = Graphics.FromImage(ret))
            {
                g.CopyFromScreen(c.Parent == null ? c.Location : c.Parent.PointToScreen(c.Location), Point.Empty, ret.Size);
            }
            return ret;
        }
    }
}
