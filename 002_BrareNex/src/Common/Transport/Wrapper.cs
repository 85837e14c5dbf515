using System;
using System.Collections.Generic;
using System.Data;
using BrareNex.Libraries.TransportObjects;

namespace BrareNex.Common.Transport
{
    /// <summary>
    /// Wraps an item, an optional parent item and the lookup tables that the edit screen's
    /// drop-downs need.
    /// </summary>
    [Serializable]
    public class Wrapper<T> : ITransportableObject
    {
        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        private T _EntityObj = default(T);
        /// <summary>Populated Data Item.</summary>
        public T EntityObj { get => _EntityObj; set => _EntityObj = value; }

        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        private T _ParentEntityObj = default(T);
        /// <summary>Populated ParentData Item.</summary>
        public T ParentEntityObj { get => _ParentEntityObj; set => _ParentEntityObj = value; }

        /// <summary>List of DataTables containing the DataSource for various DropDown Lists(LookUp Tables/Filters). Column names are not necessarily the same as the corresponding object property name.</summary>
        public DataSet LookupData { get; set; } = null;
        /// <summary>
        /// The parent has the same type T as the item.
        /// </summary>
        public Wrapper(T Obj = default, T ParentObj = default) { EntityObj = Obj; ParentEntityObj = ParentObj; }

        public Compressed<Wrapper<T>> Compress(bool Compress = true) { return new Compressed<Wrapper<T>>(this, Compress); }
    }
}
