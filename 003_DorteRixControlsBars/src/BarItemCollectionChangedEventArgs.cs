/*
 * Carries the kind of change made to a bar's item collection and, optionally, the name of the
 * property involved; it only holds data, read through two getters.
 */
namespace DorteRix.Controls.Bars
{
    using System.CodeDom.Compiler;

    internal class BarItemCollectionChangedEventArgs
    {
        private TypeOfChange pChange;
        private string pProperty;

        /// <summary>
        /// Property defaults to an empty string rather than null, so listeners can compare it
        /// without a null check.
        /// </summary>
        public BarItemCollectionChangedEventArgs(TypeOfChange change)
            : this(change, "")
        {
        }

        public BarItemCollectionChangedEventArgs(TypeOfChange change, string property)
        {
            this.pChange = change;
            this.pProperty = property;
        }

        public BarItemCollectionChangedEventArgs.TypeOfChange Change
        {
            get
            {
                return this.pChange;
            }
        }

        public string Property
        {
            get
            {
                return this.pProperty;
            }
        }

        internal enum TypeOfChange
        {
            Add,
            Modify,
            Delete,
            /// <summary>
            /// Kept separate from Delete, so a listener can tell one removal from emptying the
            /// whole collection.
            /// </summary>
            Cleared
        }
    }
}
