/*
 * Drives a CollapsingGroupPanel on a real form and checks what it paints, how it collapses and
 * expands, and how its brush and pen definitions convert. MousePanel exposes the protected mouse
 * handlers. ClickHeaderButton finds the header button by the cursor it shows instead of by fixed
 * coordinates. CreatePanel sets every property between BeginInit and EndInit, adds a text box with
 * footer text, and shows the form, so each test starts from a painted panel. The pixel checks read
 * single points and so depend on the colours, sizes and watermark position chosen in CreatePanel.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.ComponentModel.Design.Serialization;
using System.Diagnostics;
using System.Drawing;
using System.Windows.Forms;
using DorteRix.Controls.Bars;
using Xunit;

namespace DorteRix.Controls.Bars.Tests
{
    public class CollapsingGroupPanelTests
    {
        private class MousePanel : CollapsingGroupPanel
        {
            public void Enter() { OnMouseEnter(EventArgs.Empty); }

            /// <summary>
            /// Clicks the header button, found where the panel shows the hand cursor.
            /// </summary>
            public void ClickHeaderButton()
            {
                // The search covers the top 40 rows of the rightmost 40 columns, and the first
                // point that shows the hand cursor is clicked.
                for (int y = 0; y < 40; y++)
                    for (int x = Width - 40; x < Width; x++)
                    {
                        OnMouseMove(new MouseEventArgs(MouseButtons.None, 0, x, y, 0));
                        if (Cursor == Cursors.Hand)
                        {
                            OnMouseClick(new MouseEventArgs(MouseButtons.Left, 1, x, y, 0));
                            return;
                        }
                    }
                // Reached only when no point in that area shows the hand cursor.
                throw new InvalidOperationException("No header button");
            }
        }

        private static MousePanel CreatePanel(Form form)
        {
            // Set up as the shared controls' wizard result box does: a header brush of style None.
            MousePanel panel = new MousePanel();
            ((ISupportInitialize)panel).BeginInit();
            // These settings fall between BeginInit and EndInit, through ISupportInitialize, as
            // designer-generated code sets them.
            panel.Location = new Point(10, 10);
            panel.Size = new Size(300, 200);
            panel.BorderWidth = 2;
            panel.HeaderText = "Header";
            panel.FooterText = "Footer";
            // The header brush has style None, yet its Color is red and its HotColor lime; the
            // tests expect red at rest and lime after the hover fade.
            panel.HeaderBrush = new BrushDefinition(BrushStyle.None, Color.Red, 255, Color.Empty, 255, FadeDirection.Up, Color.Lime, 255, Color.Empty, 255);
            panel.BodyBrush = new BrushDefinition(BrushStyle.Solid, Color.Yellow, 255, Color.Empty, 255, FadeDirection.BottomLeft, Color.Empty, 255, Color.Empty, 255);
            panel.BorderPen = new PenDefinition(Color.Blue, 255);
            panel.Watermark = BarTestHost.Swatch(Color.Green);
            // The watermark's far edge sits 68 pixels from the right (300 - 232) and 48 from the
            // bottom (200 - 152).
            panel.WatermarkBounds = new Rectangle(200, 120, 32, 32);
            panel.Controls.Add(new TextBox { Location = new Point(20, 60), Width = 100 });
            panel.SetTextOnFooter(panel.Controls[0], "Type here");
            ((ISupportInitialize)panel).EndInit();
            form.ClientSize = new Size(500, 400);
            form.Controls.Add(panel);
            BarTestHost.Show(form);
            return panel;
        }

        [Fact]
        public void ThePanelPaintsItsBrushesPensAndWatermarkAndCollapsesToItsHeader()
        {
            using (Form form = new Form())
            {
                MousePanel panel = CreatePanel(form);
                Control box = panel.Controls[0];
                using (Bitmap picture = BarTestHost.Picture(panel))
                {
                    // (150, 4) lies in the header, (100, 100) in the body, (216, 136) inside the
                    // 32-pixel watermark at (200, 120), and (1, 100) in the 2-pixel left border.
                    Assert.Equal(Color.Red.ToArgb(), picture.GetPixel(150, 4).ToArgb());
                    Assert.Equal(Color.Yellow.ToArgb(), picture.GetPixel(100, 100).ToArgb());
                    Assert.Equal(Color.Green.ToArgb(), picture.GetPixel(216, 136).ToArgb());
                    Assert.Equal(Color.Blue.ToArgb(), picture.GetPixel(1, 100).ToArgb());
                }

                panel.ClickHeaderButton();
                Assert.True(panel.Collapsed);
                // Collapsed, the height equals CollapsedHeight and is under 40, the child box is
                // hidden, and the header still paints red.
                Assert.Equal(panel.CollapsedHeight, panel.Height);
                Assert.True(panel.Height < 40);
                Assert.False(box.Visible);
                using (Bitmap picture = BarTestHost.Picture(panel))
                    Assert.Equal(Color.Red.ToArgb(), picture.GetPixel(150, 4).ToArgb());

                panel.ClickHeaderButton();
                Assert.False(panel.Collapsed);
                // Expanding restores the full 300 by 200 size and shows the child again, and the
                // watermark has not moved.
                Assert.Equal(new Size(300, 200), panel.Size);
                Assert.True(box.Visible);
                Assert.Equal(new Rectangle(200, 120, 32, 32), panel.WatermarkBounds);

                // The watermark keeps its distance to the nearer (right and bottom) edges.
                panel.Size = new Size(400, 250);
                // Growing by 100 across and 50 down moves the watermark by the same amounts, from
                // (200, 120) to (300, 170), keeping its 68 and 48 pixel gaps.
                Assert.Equal(new Rectangle(300, 170, 32, 32), panel.WatermarkBounds);
            }
        }

        [Fact]
        public void TheMouseOverThePanelFadesTheHeaderToItsHotColour()
        {
            using (Form form = new Form())
            {
                MousePanel panel = CreatePanel(form);
                // After the mouse enters, the loop pumps messages for 1.5 seconds so the header
                // fade can run to its end.
                panel.Enter();
                Stopwatch watch = Stopwatch.StartNew();
                while (watch.ElapsedMilliseconds < 1500)
                    Application.DoEvents();

                using (Bitmap picture = BarTestHost.Picture(panel))
                    Assert.Equal(Color.Lime.ToArgb(), picture.GetPixel(150, 4).ToArgb());
            }
        }

        [Fact]
        public void BrushAndPenDefinitionsConvertToTheirConstructorAndBack()
        {
            BrushDefinition brush = new BrushDefinition(BrushStyle.Vista, Color.Red, 200, Color.Blue, 100, FadeDirection.SE, Color.Green, 150, Color.White, 50);
            TypeConverter converter = TypeDescriptor.GetConverter(brush);
            // The converter turns a brush into an empty string rather than a description.
            Assert.Equal("", converter.ConvertToString(brush));

            // Both the InstanceDescriptor path, used by designer serialization, and CreateInstance
            // from a dictionary keyed by property name must rebuild an equal brush.
            InstanceDescriptor descriptor = (InstanceDescriptor)converter.ConvertTo(brush, typeof(InstanceDescriptor));
            BrushDefinition copy = (BrushDefinition)converter.ConvertFrom(descriptor);
            IDictionary values = new Hashtable();
            foreach (PropertyDescriptor property in TypeDescriptor.GetProperties(brush))
                values[property.Name] = property.GetValue(brush);
            BrushDefinition created = (BrushDefinition)converter.CreateInstance(null, values);
            foreach (BrushDefinition other in new[] { copy, created })
            {
                // All ten constructor values are compared, in constructor order.
                Assert.Equal(new object[] { brush.BrushStyle, brush.Color, brush.ColorOpacity, brush.FadeColor, brush.FadeColorOpacity, brush.FadeDirection, brush.HotColor, brush.HotColorOpacity, brush.HotFadeColor, brush.HotFadeColorOpacity },
                             new object[] { other.BrushStyle, other.Color, other.ColorOpacity, other.FadeColor, other.FadeColorOpacity, other.FadeDirection, other.HotColor, other.HotColorOpacity, other.HotFadeColor, other.HotFadeColorOpacity });
            }

            PenDefinition pen = new PenDefinition(Color.Olive, 128);
            converter = TypeDescriptor.GetConverter(pen);
            PenDefinition penCopy = (PenDefinition)converter.ConvertFrom(converter.ConvertTo(pen, typeof(InstanceDescriptor)));
            // A pen is rebuilt from its Color and Opacity alone.
            PenDefinition penCreated = (PenDefinition)converter.CreateInstance(null, new Hashtable { { "Color", Color.Olive }, { "Opacity", 128 } });
            Assert.Equal(Color.Olive, penCopy.Color);
            Assert.Equal(128, penCopy.Opacity);
            Assert.Equal(Color.Olive, penCreated.Color);
            Assert.Equal(128, penCreated.Opacity);
        }
    }
}
