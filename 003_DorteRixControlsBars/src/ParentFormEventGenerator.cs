using System;
using System.Collections.Generic;
using System.Windows.Forms;

namespace DorteRix.Controls.Bars
{
    /// <summary>
    /// Passes the Load and FormClosing events of the form that a control ends up on to the
    /// control. The control may get its parents, and its form, only after this is built, so every
    /// parent up the chain is watched until a form appears. A form that is already showing when
    /// it is found counts as loaded, and load is raised at once.
    /// </summary>
    internal class ParentFormEventGenerator
    {
        private Control pControl;
        private EventHandler pLoad;
        private FormClosingEventHandler pClosing;
        private Form pForm;
        private List<Control> pWatchedControls = new List<Control>();

        public ParentFormEventGenerator(Control control, EventHandler load, FormClosingEventHandler closing)
        {
            pControl = control;
            pLoad = load;
            pClosing = closing;
            WatchParentChain();
        }

        /// <summary>
        /// The form currently hooked, or null while the control is on none.
        /// </summary>
        public Form Form
        {
            get { return pForm; }
        }

        private void WatchParentChain()
        {
            foreach (Control control in pWatchedControls)
            {
                control.ParentChanged -= OnParentChanged;
            }
            pWatchedControls.Clear();

            for (Control control = pControl; control != null; control = control.Parent)
            {
                control.ParentChanged += OnParentChanged;
                pWatchedControls.Add(control);
            }

            AttachForm(pControl.FindForm());
        }

        private void AttachForm(Form form)
        {
            if (form == pForm)
                return;

            if (pForm != null)
            {
                pForm.Load -= pLoad;
                pForm.FormClosing -= pClosing;
            }

            pForm = form;

            if (pForm != null)
            {
                pForm.Load += pLoad;
                pForm.FormClosing += pClosing;
                if (pForm.Visible)
                {
                    pLoad(pForm, EventArgs.Empty);
                }
            }
        }

        private void OnParentChanged(object sender, EventArgs e)
        {
            WatchParentChain();
        }
    }
}
