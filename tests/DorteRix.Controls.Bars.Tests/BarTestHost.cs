/*
 * MouseSideBar exposes the protected mouse handlers so a test can press, move, click and drag at
 * given points, and can find an item's centre or a graphics element. BarTestHost builds a sidebar
 * of named items with solid icons on a form, shows the form while letting pending messages run,
 * and paints a control into a bitmap for pixel checks. The tests call CreateSideBar, then Show,
 * before reading bounds or pixels.
 */
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using DorteRix.Controls.Bars;

namespace DorteRix.Controls.Bars.Tests
{
    /// <summary>
    /// A SideBar that takes mouse input from the tests, and the form that shows it.
    /// </summary>
    internal class MouseSideBar : SideBar
    {
        public void Down(Point p) { OnMouseDown(new MouseEventArgs(MouseButtons.Left, 1, p.X, p.Y, 0)); }
        public void Move(Point p) { OnMouseMove(new MouseEventArgs(MouseButtons.Left, 0, p.X, p.Y, 0)); }
        public void Up(Point p) { OnMouseUp(new MouseEventArgs(MouseButtons.Left, 1, p.X, p.Y, 0)); }
        public void Click(Point p) { Down(p); Up(p); }

        public void Drag(Point from, Point to)
        {
            Down(from);
            // The drag takes two moves, a 5-pixel step toward the target and then the target
            // itself, rather than one jump.
            Move(new Point(from.X, from.Y + (to.Y > from.Y ? 5 : -5)));
            Move(to);
            Up(to);
        }

        public Point CentreOf(SideBarItem item)
        {
            Rectangle r = GetItemBounds(item);
            return new Point(r.Left + r.Width / 2, r.Top + r.Height / 2);
        }

        public T Element<T>() where T : class
        {
            // Returns the first graphics element of the type; First throws if there is none.
            return GraphicsItems.OfType<T>().First();
        }
    }

    internal static class BarTestHost
    {
        public static Bitmap Swatch(Color color)
        {
            Bitmap bitmap = new Bitmap(16, 16);
            using (Graphics g = Graphics.FromImage(bitmap)) g.Clear(color);
            return bitmap;
        }

        public static MouseSideBar CreateSideBar(Form form, params string[] names)
        {
            // The name "sideBarTest" is part of the layout file name that the persistence test
            // checks and deletes.
            MouseSideBar sideBar = new MouseSideBar { Name = "sideBarTest", Location = new Point(0, 0), Height = 400, Animate = false };
            foreach (string name in names)
                sideBar.Items.Add(new SideBarItem(name, name, Swatch(Color.SteelBlue)));
            form.ClientSize = new Size(500, 420);
            form.Controls.Add(sideBar);
            return sideBar;
        }

        public static void Show(Form form)
        {
            form.Show();
            // DoEvents lets the new form handle pending layout and paint messages before the test
            // reads it.
            Application.DoEvents();
        }

        public static Bitmap Picture(Control control)
        {
            Bitmap bitmap = new Bitmap(control.Width, control.Height);
            // DrawToBitmap paints the whole control, so bitmap pixels line up with the control's
            // own coordinates.
            control.DrawToBitmap(bitmap, new Rectangle(Point.Empty, control.Size));
            return bitmap;
        }
    }
}
