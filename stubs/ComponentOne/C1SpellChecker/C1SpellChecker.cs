// Stand-in for ComponentOne C1SpellChecker (C1.Win.C1SpellChecker): a spelling engine is not rebuilt; this keeps the on/off state of active checking per control.
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;

namespace C1.Win.C1SpellChecker
{
    public class C1SpellChecker : Component, ISupportInitialize
    {
        readonly HashSet<Control> active = new HashSet<Control>();
        public C1SpellChecker() { }
        public C1SpellChecker(IContainer container) { container?.Add(this); }
        public void BeginInit() { }
        public void EndInit() { }
        public bool SetActiveSpellChecking(Control control, bool value) { if (value) active.Add(control); else active.Remove(control); return true; }
        public bool SetActiveSpellChecking(Control control, object editorInstance, bool value) => SetActiveSpellChecking(control, value);
        public bool GetActiveSpellChecking(Control control) => active.Contains(control);
    }
}
