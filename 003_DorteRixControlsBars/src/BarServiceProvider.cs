/*
 * Service provider that answers requests for the Windows Forms editor service with itself and
 * passes every other request to the wrapped provider, so a type editor can open modal dialogs
 * outside the property grid. Drop-down requests are accepted and do nothing.
 */
namespace DorteRix.Controls.Bars
{
    using System;
    using System.CodeDom.Compiler;
    using System.Windows.Forms;
    using System.Windows.Forms.Design;

    internal class BarServiceProvider : IServiceProvider, IWindowsFormsEditorService
    {
        private IServiceProvider pCommandPanelDesigner;

        public BarServiceProvider(IServiceProvider commandPanelDesigner)
        {
            this.pCommandPanelDesigner = commandPanelDesigner;
        }

        public void CloseDropDown()
        {
        }

        public void DropDownControl(Control control)
        {
        }

        public object GetService(System.Type type)
        {
            if (type == typeof(IWindowsFormsEditorService))
            {
                return this;
            }
            return this.pCommandPanelDesigner.GetService(type);
        }

        public System.Windows.Forms.DialogResult ShowDialog(System.Windows.Forms.Form dialog)
        {
            // Returns the dialog's result unchanged, so the calling editor sees whether the user
            // confirmed or cancelled.
            return dialog.ShowDialog();
        }
    }
}
