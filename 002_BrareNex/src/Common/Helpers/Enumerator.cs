using System.Collections;
using System.Collections.Generic;

namespace BrareNex.Common.Helpers
{
    /// <summary>
    /// Walks a collection by index through Count and the indexer, so changes to the collection
    /// during enumeration are not detected.
    /// </summary>
    public class Enumerator<T> : IEnumerator<T>
    {
        protected ICollectionBase<T> Collection = null;
        protected int _Index = -1;
        protected T _Current;

        /// <summary>
        /// Without a parent, MoveNext throws NullReferenceException.
        /// </summary>
        public Enumerator()
        {
        }

        public Enumerator(ICollectionBase<T> Parent)
        {
            Collection = Parent;
        }

        #region IEnumerator<T> Members

        /// <summary>
        ///     Gets the element at the current position of the enumerator.
        /// </summary>
        public T Current => _Current;

        object IEnumerator.Current => _Current;

        /// <summary>
        ///     Performs application-defined tasks associated with freeing,
        ///     releasing, or resetting unmanaged resources.
        /// </summary>
        public void Dispose()
        {
            // After Dispose, MoveNext throws because the collection reference is cleared; Reset
            // does not restore it.
            Collection = null;
            _Current = default(T);
            _Index = -1;
        }

        /// <summary>
        ///     Advances the enumerator to the next element of the collection.
        /// </summary>
        public bool MoveNext()
        {
            // The index keeps climbing on each call past the end, but the check still returns
            // false.
            if (++_Index >= Collection.Count)
            {
                return false;
            }

            _Current = Collection[_Index];

            return true;
        }

        /// <summary>
        ///     Sets the enumerator to its initial position, which is before
        ///     the first element in the collection.
        /// </summary>
        public void Reset()
        {
            _Current = default(T);
            _Index = -1;
        }

        #endregion
    }
}
