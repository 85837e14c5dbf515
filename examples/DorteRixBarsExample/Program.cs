// Example: a SideBar with three items and a CollapsingGroupPanel on one form.
// Start: mono examples/DorteRixBarsExample/bin/Release/net48/DorteRixBarsExample.exe
using System;
using System.Drawing;
using System.Windows.Forms;
using DorteRix.Controls.Bars;

static class Program
{
    /// <summary>
    /// Builds a 16 by 16 bitmap filled with one colour, used below both as the item icons and as
    /// the panel watermark.
    /// </summary>
    static Bitmap Swatch(Color color)
    {
        Bitmap bitmap = new Bitmap(16, 16);
        using (Graphics g = Graphics.FromImage(bitmap)) g.Clear(color);
        return bitmap;
    }

    [STAThread]
    static void Main()
    {
        Form form = new Form { Text = "DorteRix bars", ClientSize = new Size(620, 380) };

        SideBar sideBar = new SideBar { Dock = DockStyle.Left, Style = SideBarStyle.Office2007 };
        foreach (string name in new[] { "Mail", "Calendar", "Contacts" })
        {
            SideBarItem item = new SideBarItem(name, Swatch(Color.SteelBlue)) { Tip = name };
            // The handler casts its sender back to SideBarItem and puts that item's text in the
            // form's title, so the same lambda serves each of the three items.
            item.Click += (s, e) => form.Text = "Clicked " + ((SideBarItem)s).Text;
            sideBar.Items.Add(item);
            item.InternalPanel.Controls.Add(new Label { Text = name + " panel", Location = new Point(8, 8), AutoSize = true });
        }

        CollapsingGroupPanel panel = new CollapsingGroupPanel
        {
            Location = new Point(230, 12), Size = new Size(370, 220), BorderWidth = 2,
            HeaderText = "Group panel", FooterText = "Click the chevron to collapse",
            BodyBrush = new BrushDefinition(BrushStyle.Linear, Color.LightYellow, 255, Color.White, 255, FadeDirection.S, Color.Empty, 255, Color.Empty, 255),
            BorderPen = new PenDefinition(Color.Olive, 255),
            Watermark = Swatch(Color.FromArgb(60, Color.Olive)), WatermarkBounds = new Rectangle(290, 110, 64, 64)
        };
        // Assigning Color through HeaderBrush compiles only because the property returns a
        // reference type, so this alters the brush definition the panel already holds instead of
        // setting a new one.
        panel.HeaderBrush.Color = Color.Khaki;
        panel.Controls.Add(new TextBox { Location = new Point(16, 60), Width = 200 });

        // The panel is added before the side bar, so it has the lower index and sits in front of
        // the side bar in z-order wherever the two overlap.
        form.Controls.Add(panel);
        form.Controls.Add(sideBar);

        // Application.Run blocks on the form's message loop until the form is closed.
        Application.Run(form);
    }
}
