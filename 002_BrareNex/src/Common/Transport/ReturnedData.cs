using System;
using System.Data;
using BrareNex.Libraries.TransportObjects;

namespace BrareNex.Common.Transport
{
    /// <summary>
    /// Server reply carrying one item, its source table and any error.
    /// </summary>
    [Serializable]
    public class ReturnedData<T>
    {
        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        private T _EntityObj = default(T);
        /// <summary>Populated Data Item.</summary>
        public T EntityObj { get => _EntityObj; set => _EntityObj = value; }
        public long ID { get; set; } = -1;
        public bool IsNew { get; set; } = false;
        /// <summary>Populated DataTable containing a the requested item. Column names are not necessarily the same as the corresponding object property name.</summary>
        public DataTable DataTable { get; set; } = null;
        /// <summary>Detailed information about an error that may have occurred on the server while processing this request.</summary>
        public ErrorInfo Exception { get; set; } = null;

        public ReturnedData() { }
        /// <summary>
        /// ID is taken from the first column of the first row. A table that is empty or whose first
        /// cell is not convertible leaves ID at -1, because the conversion error is swallowed.
        /// </summary>
        public ReturnedData(T Item, DataTable Tbl) {
            EntityObj = Item;
            DataTable = Tbl;
            try
            {
                if (Tbl != null && Tbl.Rows.Count > 0 && Tbl.Columns.Count > 0)
                {
                    ID = Convert.ToInt64(Tbl.Rows[0][0]);
                }
            }
            catch (Exception)
            {

            }
        }

        /// <summary>
        /// The explicit id always overrides the one read from the table.
        /// </summary>
        public ReturnedData(long id, bool isNew, T Item, DataTable Tbl = null) : this(Item, Tbl)
        {
            ID = id;
            IsNew = isNew;
        }
        public Compressed<ReturnedData<T>> Compress(bool Compress = true) { return new Compressed<ReturnedData<T>>(this, Compress); }
    }
}
