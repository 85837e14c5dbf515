/*
 * Shows a drop-down editor in the property grid for choosing a FadeDirection and returns the
 * choice once the drop-down closes.
 */
using System;
using System.Drawing.Design;
using System.ComponentModel;

namespace DorteRix.Controls.Bars
{
    internal class FadeDirectionTypeEditor : UITypeEditor
    {

        public FadeDirectionTypeEditor()
        {
        }

        public override object EditValue(ITypeDescriptorContext context, IServiceProvider provider, object value)
        {
            System.Windows.Forms.Design.IWindowsFormsEditorService edSvc = (System.Windows.Forms.Design.IWindowsFormsEditorService)provider.GetService(typeof(System.Windows.Forms.Design.IWindowsFormsEditorService));
            
            // N is used when there is no current value.
            FadeDirection selectedAlignment = FadeDirection.N;
            if (value != null)
            {
                selectedAlignment = (FadeDirection)value;
            }

            FadeDirectionTypeEditorControl editorControl = new FadeDirectionTypeEditorControl(edSvc, selectedAlignment);
            // DropDownControl blocks until the drop-down closes, so the control's FadeDirection is
            // read only after the user has finished.
            edSvc.DropDownControl(editorControl);
            return editorControl.FadeDirection;
        }

        public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext context)
        {
            return UITypeEditorEditStyle.DropDown;
        }

    }
}
