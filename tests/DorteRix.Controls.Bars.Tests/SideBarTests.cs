/*
 * Exercises the SideBar through MouseSideBar and BarTestHost on real forms. The tests cover layout
 * and painting in every style, item clicks, collapsing, dragging the size grip and the buttons,
 * the options dialog, and saving the layout. Each test builds its own form and sidebar and shows
 * it before measuring, since bounds come from the laid-out control. The persistence test writes a
 * file in the user's application data folder, named from the form's full type name and the
 * sidebar's name, and deletes it in finally.
 */
using System;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using DorteRix.Controls.Bars;
using Xunit;

namespace DorteRix.Controls.Bars.Tests
{
    public class SideBarTests
    {
        [Fact]
        public void EveryStyleLaysOutAndPaintsTheButtonsWithTheSelectedOneChecked()
        {
            using (Form form = new Form())
            {
                MouseSideBar sideBar = BarTestHost.CreateSideBar(form, "A", "B", "C");
                BarTestHost.Show(form);

                // Enum.GetValues yields every defined style, so each one is laid out and painted
                // in turn.
                foreach (SideBarStyle style in Enum.GetValues(typeof(SideBarStyle)))
                {
                    sideBar.Style = style;
                    // All three items stay stack buttons in every style.
                    Assert.Equal(3, sideBar.ActualNumberOfStackButtons);
                    Rectangle a = sideBar.GetItemBounds(sideBar.Items[0]);
                    Rectangle b = sideBar.GetItemBounds(sideBar.Items[1]);
                    // The first button must have height and the second must start below it; the
                    // style name becomes the failure message.
                    Assert.True(a.Height > 0 && b.Top > a.Bottom, style.ToString());

                    using (Bitmap picture = BarTestHost.Picture(sideBar))
                    {
                        // The selected (checked) button is painted unlike a resting one.
                        Point pa = new Point(a.Right - 10, a.Top + a.Height / 2);
                        // Both sample points sit 10 pixels in from their button's right edge at
                        // half its height, so they differ only in which button they fall on.
                        Point pb = new Point(b.Right - 10, b.Top + b.Height / 2);
                        Assert.NotEqual(picture.GetPixel(pa.X, pa.Y), picture.GetPixel(pb.X, pb.Y));
                    }
                }
            }
        }

        [Fact]
        public void ClickingAnItemRaisesItsClickAndShowsItsPanel()
        {
            using (Form form = new Form())
            {
                MouseSideBar sideBar = BarTestHost.CreateSideBar(form, "A", "B", "C");
                BarTestHost.Show(form);
                SideBarItem b = sideBar.Items[1];
                int clicks = 0;
                SideBarItem selected = null;
                // The item's own Click event and the bar's ItemSelected event must each fire once
                // for a single click.
                b.Click += (s, e) => clicks++;
                sideBar.ItemSelected += (s, e) => selected = e.Item;

                // Click sends a press and a release at the button's centre.
                sideBar.Click(sideBar.CentreOf(b));

                Assert.Equal(1, clicks);
                Assert.Same(b, selected);
                Assert.Same(b, sideBar.SelectedItem);
                // Only the selected item's panel is visible; item A's is hidden.
                Assert.True(b.InternalPanel.Visible);
                Assert.False(sideBar.Items[0].InternalPanel.Visible);
            }
        }

        [Fact]
        public void TheHeaderButtonCollapsesAndExpandsTheBar()
        {
            using (Form form = new Form())
            {
                MouseSideBar sideBar = BarTestHost.CreateSideBar(form, "A", "B");
                BarTestHost.Show(form);
                int collapsed = 0, expanded = 0;
                sideBar.BarCollapsed += (s, e) => collapsed++;
                sideBar.BarExpanded += (s, e) => expanded++;

                // The button's bounds are read again before each click, since collapsing changes
                // the bar's layout.
                Rectangle button = sideBar.Element<SideBarCollapseExpandButton>().Bounds;
                sideBar.Click(new Point(button.Left + 5, button.Top + 5));
                Assert.True(sideBar.Collapsed);
                // Collapsed, the bar is under 60 pixels wide and hides the item panels.
                Assert.True(sideBar.Width < 60);
                Assert.False(sideBar.Items[0].InternalPanel.Visible);

                button = sideBar.Element<SideBarCollapseExpandButton>().Bounds;
                sideBar.Click(new Point(button.Left + 5, button.Top + 5));
                Assert.False(sideBar.Collapsed);
                // Expanding returns the bar to DefaultWidth, and each event has fired once.
                Assert.Equal(SideBar.DefaultWidth, sideBar.Width);
                Assert.True(sideBar.Items[0].InternalPanel.Visible);
                Assert.Equal(1, collapsed);
                Assert.Equal(1, expanded);
            }
        }

        [Fact]
        public void DraggingTheGripDownMovesAButtonToTheFooter()
        {
            using (Form form = new Form())
            {
                MouseSideBar sideBar = BarTestHost.CreateSideBar(form, "A", "B", "C");
                BarTestHost.Show(form);
                // The drag starts at the middle of the grip's top edge.
                Rectangle grip = sideBar.SizeBarBounds;
                Point top = new Point(grip.Left + grip.Width / 2, grip.Top);

                // Dragging down by one button height plus one pixel moves one button from the
                // stack to the footer.
                sideBar.Drag(top, new Point(top.X, top.Y + sideBar.SideBarButtonHeight + 1));

                Assert.Equal(2, sideBar.ActualNumberOfStackButtons);
                Assert.Equal(1, sideBar.NumberOfVisibleFooterButtons);
                // The moved item is the last one, C, now drawn as a footer button.
                Assert.IsType<SideBarFooterButton>(sideBar.Items[2].GraphicsItems[0]);
            }
        }

        [Fact]
        public void DraggingAButtonAboveTheFirstReordersTheItems()
        {
            using (Form form = new Form())
            {
                MouseSideBar sideBar = BarTestHost.CreateSideBar(form, "A", "B", "C");
                BarTestHost.Show(form);
                Rectangle first = sideBar.GetItemBounds(sideBar.Items[0]);

                // C is dragged from its centre to 2 pixels below the top of A's button, which
                // drops it before A.
                sideBar.Drag(sideBar.CentreOf(sideBar.Items[2]), new Point(first.Left + 20, first.Top + 2));

                Assert.Equal(new[] { "C", "A", "B" }, sideBar.Items.Cast<SideBarItem>().Select(i => i.Name).ToArray());
                // Index is renumbered to follow the new order.
                Assert.Equal(new[] { 0, 1, 2 }, sideBar.Items.Cast<SideBarItem>().Select(i => i.Index).ToArray());
                Assert.True(sideBar.GetItemBounds(sideBar.Items["C"]).Top < sideBar.GetItemBounds(sideBar.Items["A"]).Top);
            }
        }

        [Fact]
        public void TheOptionsDialogHidesAnUncheckedItem()
        {
            using (Form form = new Form())
            {
                MouseSideBar sideBar = BarTestHost.CreateSideBar(form, "A", "B", "C");
                BarTestHost.Show(form);
                // Configure does not return until its dialog closes, so this timer, running on the
                // same message loop, finds the dialog, unchecks the second entry (B) and presses
                // OK.
                Timer timer = new Timer { Interval = 200 };
                timer.Tick += (s, e) =>
                {
                    Form dialog = Application.OpenForms.OfType<SideBarConfigurationDialog>().FirstOrDefault();
                    // Ticks that come before the dialog is open do nothing.
                    if (dialog == null) return;
                    timer.Stop();
                    ((CheckedListBox)dialog.Controls["checkedListBoxItems"]).SetItemChecked(1, false);
                    ((Button)dialog.Controls["buttonOk"]).PerformClick();
                };
                timer.Start();

                sideBar.Configure();
                timer.Dispose();

                // The unchecked item stays in Items but is hidden, and VisibleItems and the stack
                // skip it.
                Assert.False(sideBar.Items["B"].Visible);
                Assert.Equal(new[] { "A", "C" }, sideBar.VisibleItems.Select(i => i.Name).ToArray());
                Assert.Equal(2, sideBar.ActualNumberOfStackButtons);
            }
        }

        /// <summary>
        /// A separate form type, since the saved layout file is named after the form's full type
        /// name.
        /// </summary>
        private class LayoutForm : Form
        {
        }

        [Fact]
        public void TheLayoutIsSavedWhenTheFormClosesAndReadBackWhenItLoads()
        {
            // The path is the application data folder, a fixed subfolder, then the form type's
            // full name and the sidebar's name.
            string file = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + @"\DorteRix\Controls\Bars\" + typeof(LayoutForm).FullName + ".sideBarTest.xml";
            // A file left from an earlier run is removed so the first form starts from the default
            // layout.
            File.Delete(file);
            try
            {
                LayoutForm first = new LayoutForm();
                MouseSideBar sideBar = BarTestHost.CreateSideBar(first, "A", "B", "C");
                sideBar.PersistConfiguration = true;
                BarTestHost.Show(first);
                // Reorders the items to C, A, B and hides B; closing the form must save that
                // layout.
                sideBar.Items["C"].Index = 0;
                sideBar.Items["A"].Index = 1;
                sideBar.Items["B"].Index = 2;
                sideBar.Items["B"].Visible = false;
                first.Close();
                // The saved XML holds each item's Name.
                Assert.Contains("<Name>C</Name>", File.ReadAllText(file));

                using (LayoutForm second = new LayoutForm())
                {
                    sideBar = BarTestHost.CreateSideBar(second, "A", "B", "C");
                    sideBar.PersistConfiguration = true;
                    BarTestHost.Show(second);

                    // A new form of the same type reads the layout when it is shown, so the order
                    // and the hidden B come back.
                    Assert.Equal(new[] { "C", "A", "B" }, sideBar.Items.Cast<SideBarItem>().Select(i => i.Name).ToArray());
                    Assert.False(sideBar.Items["B"].Visible);
                    Assert.Equal(new[] { "C", "A" }, sideBar.VisibleItems.Select(i => i.Name).ToArray());
                }

                // A layout saved by another version of the program is ignored.
                string version = typeof(LayoutForm).Assembly.GetName().Version.ToString();
                // Changing the saved Version element to another value makes the sidebar ignore the
                // file, so all three items show in their first order.
                File.WriteAllText(file, File.ReadAllText(file).Replace("<Version>" + version + "</Version>", "<Version>9.9.9.9</Version>"));
                using (LayoutForm third = new LayoutForm())
                {
                    sideBar = BarTestHost.CreateSideBar(third, "A", "B", "C");
                    sideBar.PersistConfiguration = true;
                    BarTestHost.Show(third);
                    Assert.Equal(new[] { "A", "B", "C" }, sideBar.VisibleItems.Select(i => i.Name).ToArray());
                }
            }
            finally
            {
                // Runs even when an assertion fails, so the file cannot affect later runs.
                File.Delete(file);
            }
        }
    }
}
