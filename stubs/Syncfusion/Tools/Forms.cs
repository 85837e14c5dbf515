// Stand-in for Syncfusion Windows Forms (Syncfusion.Windows.Forms, .Grid and Syncfusion.Drawing): the types this project calls.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Syncfusion.Drawing
{
    public enum GradientStyle { None, Vertical, Horizontal, PathRectangle }

    public class BrushInfo
    {
        public BrushInfo(Color color) { BackColor = color; ForeColor = color; }
        public BrushInfo(GradientStyle style, Color foreColor, Color backColor) { GradientStyle = style; ForeColor = foreColor; BackColor = backColor; }
        public GradientStyle GradientStyle { get; }
        public Color ForeColor { get; }
        public Color BackColor { get; }
    }
}

namespace Syncfusion.Windows.Forms.Grid
{
    public enum GridBorderStyle { None, Solid, Dotted }
}

namespace Syncfusion.Windows.Forms
{
    public enum VisualStyle { Default, Office2007, Office2010, Metro }
    public enum ButtonAppearance { Classic, Office2007, Office2010, Metro }
    public enum Office2007Theme { Blue, Silver, Black, Managed }
    public enum Office2007ColorScheme { Blue, Silver, Black, Managed }
    public enum PopupCloseType { Done, Canceled, Deactivated }

    /// <summary>A panel shown as a drop-down at a screen point until HidePopup or a click elsewhere closes it.</summary>
    public class PopupControlContainer : Panel
    {
        ToolStripDropDown drop; bool closingByCode;
        public PopupControlContainer() { }
        public PopupControlContainer(IContainer container) { container?.Add(this); }
        public event CancelEventHandler BeforePopup, BeforeCloseUp;
        public PopupCloseType LastCloseType { get; private set; }

        public void ShowPopup(Point screenLocation)
        {
            var e = new CancelEventArgs(); BeforePopup?.Invoke(this, e); if (e.Cancel) return;
            if (drop == null)
            {
                drop = new ToolStripDropDown { AutoSize = true, Padding = Padding.Empty };
                var host = new ToolStripControlHost(this) { Margin = Padding.Empty, Padding = Padding.Empty, AutoSize = false, Size = Size };
                drop.Items.Add(host);
                drop.Closing += (s, a) =>
                {
                    if (closingByCode) return;
                    var c = new CancelEventArgs(); BeforeCloseUp?.Invoke(this, c);
                    if (c.Cancel) a.Cancel = true; else LastCloseType = PopupCloseType.Deactivated;
                };
            }
            Location = Point.Empty; Visible = true;
            drop.Show(screenLocation);
        }

        public void HidePopup(PopupCloseType closeType)
        {
            if (drop == null || !drop.Visible) return;
            var e = new CancelEventArgs(); BeforeCloseUp?.Invoke(this, e); if (e.Cancel) return;
            LastCloseType = closeType; closingByCode = true;
            try { drop.Close(); } finally { closingByCode = false; }
        }
    }
}
