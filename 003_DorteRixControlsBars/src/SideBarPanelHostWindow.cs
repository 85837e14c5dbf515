/*
 * Pops up a borderless window beside a SideBar to show one of its panels. The constructor moves
 * the panel from the side bar into this window and sizes the window to the panel plus a 5 pixel
 * margin. OnPaint draws a tinted background with frames around the window and around the panel.
 * Losing activation or pressing Escape runs DetachHostedPanel, which returns the hidden panel to
 * the side bar, and then closes the window.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

namespace DorteRix.Controls.Bars
{
    public class SideBarPanelHostWindow : System.Windows.Forms.Form
    {
        /// <summary>
        /// Gap in pixels between the window edge and the hosted panel on every side.
        /// </summary>
        private const int pMargin = 5;
        private System.Windows.Forms.Panel pHostedPanel;
        private SideBar pSideBar;
        private System.ComponentModel.IContainer components = null;

        internal SideBarPanelHostWindow(SideBar sideBar, System.Windows.Forms.Panel hostedPanel)
        {
            this.InitializeComponent();
            this.pHostedPanel = hostedPanel;
            this.pSideBar = sideBar;

            // UserPaint with AllPaintingInWmPaint makes OnPaint draw everything, without a
            // separate background erase.
            this.SetStyle(System.Windows.Forms.ControlStyles.UserPaint, true);
            this.SetStyle(System.Windows.Forms.ControlStyles.AllPaintingInWmPaint, true);

            System.Drawing.Point screenPoint = System.Drawing.Point.Empty;
            // For a right-docked bar the window opens to the left: with ExpandedWidth 200 the
            // window is 208 wide and starts at Padding.Left - 208 in side bar coordinates, so its
            // right edge meets Padding.Left. Otherwise it starts at the bar's inner right edge.
            if (sideBar.Dock != System.Windows.Forms.DockStyle.Right)
            {
                screenPoint =
                    sideBar.PointToScreen(
                        new System.Drawing.Point(sideBar.Width - sideBar.Padding.Right,
                                                 sideBar.PanelBounds.Top));
            }
            else
            {
                screenPoint =
                    sideBar.PointToScreen(
                        new System.Drawing.Point(sideBar.Padding.Left - (sideBar.ExpandedWidth - 2) - 10,
                                                 sideBar.PanelBounds.Top));
            }

            // These coordinates take effect because InitializeComponent sets StartPosition to
            // Manual; the top sits one pixel above the panel area.
            this.Left = screenPoint.X;
            this.Top = screenPoint.Y - 1;
            // Width and height are the panel size plus a margin on each side, e.g. ExpandedWidth
            // 200 gives a 198 pixel panel inside a 208 pixel window.
            this.Width = SideBarPanelHostWindow.pMargin + sideBar.ExpandedWidth - 2 + SideBarPanelHostWindow.pMargin;
            this.Height = SideBarPanelHostWindow.pMargin + sideBar.PanelBounds.Height + SideBarPanelHostWindow.pMargin;
            this.BackColor = sideBar.Color;

            // A WinForms control has one parent, so adding the panel here takes it out of the side
            // bar's controls; it is then shown at the margin offset.
            this.Controls.Add(this.pHostedPanel);
            this.pHostedPanel.Visible = true;
            this.pHostedPanel.Left = pMargin;
            this.pHostedPanel.Top = pMargin;
            this.pHostedPanel.Width = sideBar.ExpandedWidth - 2;
            this.pHostedPanel.Height = sideBar.PanelBounds.Height;
        }

        /// <summary>
        /// Reverses the move made in the constructor, hiding the panel and putting it back into the
        /// side bar's controls.
        /// </summary>
        internal void DetachHostedPanel()
        {
            this.Controls.Remove(this.pHostedPanel);
            this.pHostedPanel.Visible = false;
            this.pSideBar.Controls.Add(this.pHostedPanel);
        }

        protected override void Dispose(bool disposing)
        {
            try
            {
                if (disposing)
                {
                    if (this.components != null)
                    {
                        this.components.Dispose();
                    }
                }
                base.Dispose(disposing);
            }
            catch (Exception ex)
            {
                ExceptionHandler.Process(ex);
            }
        }

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.SuspendLayout();
            // 
            // SideBarPanelHostWindow
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(342, 313);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None;
            this.Name = "SideBarPanelHostWindow";
            this.ShowInTaskbar = false;
            this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show;
            this.StartPosition = System.Windows.Forms.FormStartPosition.Manual;
            this.Text = "SideBarPanelHostWindow";
            this.ResumeLayout(false);
        }

        protected override void OnDeactivate(System.EventArgs e)
        {
            try
            {
                base.OnDeactivate(e);
                // Detaching must come before Close, since closing a modeless form disposes it
                // together with its child controls, and the panel would be disposed with it.
                this.DetachHostedPanel();
                this.Close();
            }
            catch (Exception ex)
            {
                ExceptionHandler.Process(ex);
            }
        }

        protected override void OnPaint(System.Windows.Forms.PaintEventArgs e)
        {
            try
            {
                base.OnPaint(e);

                System.Drawing.Rectangle bounds = new System.Drawing.Rectangle(0, 0, this.Width, this.Height);

                // Both blend factors are 0.6, so the fill is a flat 60% mix from white toward the
                // bar colour; a bar colour of (0,0,200) gives about (102,102,222).
                System.Drawing.Drawing2D.LinearGradientBrush brush =
                    new System.Drawing.Drawing2D.LinearGradientBrush(bounds,
                                                                     System.Drawing.Color.White,
                                                                     pSideBar.Color,
                                                                     90f);

                Blend blend = new Blend();

                float[] pos = {0.0f, 1.0f};
                blend.Positions = pos;

                float[] fact = {0.6f, 0.6f};
                blend.Factors = fact;

                brush.Blend = blend;

                e.Graphics.FillRectangle(brush, bounds);

                System.Drawing.Pen pen =
                    new System.Drawing.Pen(System.Drawing.Color.FromArgb(100, 0, 0, 0), 1);

                // DrawRectangle covers width plus one pixels, so Width - 1 and Height - 1 keep the
                // outer frame inside the window. The second frame lies one pixel outside the panel
                // on all four sides.
                e.Graphics.DrawRectangle(pen, 0, 0, this.Width - 1, this.Height - 1);
                e.Graphics.DrawRectangle(pen,
                                         new System.Drawing.Rectangle(this.pHostedPanel.Left - 1,
                                                                      this.pHostedPanel.Top - 1,
                                                                      this.pHostedPanel.Width + 1,
                                                                      this.pHostedPanel.Height + 1));

                pen.Dispose();
                brush.Dispose();
            }
            catch (Exception ex)
            {
                ExceptionHandler.Process(ex);
            }
        }

        protected override bool ProcessDialogKey(System.Windows.Forms.Keys keyData)
        {
            // Stays false if handling throws, so the key then counts as unhandled.
            bool retValue = false;
            try
            {
                // Escape is consumed by returning true, after the same detach-then-close order as
                // deactivation.
                if (keyData == System.Windows.Forms.Keys.Escape)
                {
                    this.DetachHostedPanel();
                    this.Close();
                    retValue = true;
                }
                else
                {
                    retValue = base.ProcessDialogKey(keyData);
                }
            }
            catch (Exception ex)
            {
                ExceptionHandler.Process(ex);
            }

            return retValue;
        }
    }
}
