using System.Windows.Forms;

namespace DorteRix.Controls.Bars
{
    /// <summary>
    /// A property value that keeps a reference to the control owning it; StyleManager attaches a
    /// restored value to its control again.
    /// </summary>
    internal interface IChildProperty
    {
        void AttachParent(Control parent);
    }
}
