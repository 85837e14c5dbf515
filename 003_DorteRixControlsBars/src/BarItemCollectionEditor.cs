/*
 * Runs the standard collection editor over a bar's items inside one designer transaction, so the
 * whole edit is committed or cancelled as a unit. EditValue suspends the bar's layout, opens the
 * transaction and lets the base editor show its dialog. On acceptance it renumbers each item's
 * Index to its position. CancelChanges sets a flag that skips the renumbering and turns the commit
 * into a cancel. New items come from BarItemFactory while the bar is marked as adding.
 */
namespace DorteRix.Controls.Bars
{
    using System;
    using System.Collections;
    using System.CodeDom.Compiler;
    using System.ComponentModel;
    using System.ComponentModel.Design;

    internal class BarItemCollectionEditor : CollectionEditor
    {
        /// <summary>
        /// Set only when the dialog's changes are discarded; EditValue clears it at the start of
        /// each edit.
        /// </summary>
        private bool pCancelled;

        public BarItemCollectionEditor(System.Type type) : 
                base(type)
        {
        }

        protected override void CancelChanges()
        {
            base.CancelChanges();
            this.pCancelled = true;
        }

        protected override object CreateInstance(System.Type itemType)
        {
            object item;
            Bar instance = base.Context.Instance as Bar;

            try
            {
                // The bar is marked as adding only while the item is created, and the finally
                // block resets it, so a failed create does not leave the bar stuck in that state.
                instance.CurrentBarItemOperation = Bar.BarItemOperation.Adding;
                item = BarItemFactory.CreateItem(base.Context.Instance as Bar, itemType);
            }
            finally
            {
                instance.CurrentBarItemOperation = Bar.BarItemOperation.Idle;
            }
            return item;
        }

        public override object EditValue(ITypeDescriptorContext context, IServiceProvider provider, object value)
        {
            object obj;
            Bar instance = context.Instance as Bar;
            DesignerTransaction transaction = null;
            try
            {
                IDesignerHost service = (IDesignerHost) provider.GetService(typeof(IDesignerHost));
                instance.SuspendLayout();
                // Cleared before the dialog opens, so a cancel from an earlier edit with this
                // editor does not carry over.
                this.pCancelled = false;
                transaction = service.CreateTransaction("Edit Items of " + instance.Name);
                object obj2 = base.EditValue(context, provider, value);
                if (!this.pCancelled)
                {
                    this.UpdateIndexes(obj2 as CollectionBase);
                }
                obj = obj2;
            }
            finally
            {
                // Layout resumes, with an immediate relayout, whether the edit succeeded or threw.
                instance.ResumeLayout(true);
                if (transaction != null)
                {
                    if (!this.pCancelled)
                    {
                        transaction.Commit();
                    }
                    else
                    {
                        transaction.Cancel();
                    }
                }
            }
            return obj;
        }

        private void UpdateIndexes(CollectionBase items)
        {
            // Each Index is written through its property descriptor, so the designer's change
            // notifications fire. For example, three items in list order get 0, 1 and 2.
            int index = 0;
            foreach (BarItem item in items)
            {
                PropertyDescriptor descriptor = TypeDescriptor.GetProperties(item).Find("Index", false);
                int index2 = index;
                index = index2 + 1;
                descriptor.SetValue(item, index2);
            }
        }
    }
}
