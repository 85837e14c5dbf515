/*
 * Records which old ID became which new ID, optionally scoped by a parent ID, in a private
 * in-memory DataTable, and looks those links up from either end. Add appends one row per link, and
 * nothing rejects duplicates. GetFromOld and GetFromNew filter with DataTable.Select and wrap only
 * the first returned row in an Item. When nothing matches they return either a blank Item, whose
 * three IDs are -1, or null.
 */
using BrareNex.Common.Extensions;
using System;
using System.Data;
using System.Linq;

namespace BrareNex.Common.Data {
    public class CopiedItems {

        #region Core Properties and Functions

        private DataTable tblLinks { get; set; } = new DataTable("Links");

        #endregion


        #region Constructors

        public CopiedItems() {
            tblLinks.Columns.Add("ParentID", typeof(Int64));
            tblLinks.Columns.Add("OldID", typeof(Int64));
            tblLinks.Columns.Add("NewID", typeof(Int64));
        }

        #endregion


        #region Copy / Find Functions ( from original )

        /// <summary>
        /// ParentID defaults to -1, the same value an Item uses for "no parent". Values go in the
        /// column order set up by the constructor: ParentID, OldID, NewID.
        /// </summary>
        public void Add(Int64 OldID, Int64 NewID, Int64 ParentID = -1) { tblLinks.Rows.Add(new object[] { ParentID, OldID, NewID }); }

        public class Item {
            
            public Int64 ParentID { get; set; } = -1;

            public Int64 OldID { get; set; } = -1;

            public Int64 NewID { get; set; } = -1;

            #region Constructors

            public Item() { }

            /// <summary>
            /// A column holding DBNull leaves that property at its -1 default instead of throwing
            /// on conversion.
            /// </summary>
            public Item(DataRow Row) {
                if (!Convert.IsDBNull(Row["ParentID"])) { ParentID = Convert.ToInt64(Row["ParentID"]); }
                if (!Convert.IsDBNull(Row["OldID"])) { OldID = Convert.ToInt64(Row["OldID"]); }
                if (!Convert.IsDBNull(Row["NewID"])) { NewID = Convert.ToInt64(Row["NewID"]); }
            }

            #endregion

        }

        /// <summary>
        /// A null ParentID means the parent is not checked. For example, OldID 5 with ParentID 2
        /// builds the filter "OldID = 5 AND (ParentID = 2)".
        /// </summary>
        public Item GetFromOld(Int64 OldID, Int64? ParentID = null, bool ReturnBlankIfNone = true) {
            string where = $"OldID = {OldID}";
            if (ParentID.HasValue) { where += $" AND (ParentID = {ParentID.Value})"; }

            DataRow[] rows = tblLinks.Select(where);

            if (rows.Length > 0) {
                return new Item(rows[0]);
            } else if (ReturnBlankIfNone) {
                return new Item();
            } else {
                return null;
            }
        }

        public Item GetFromNew(Int64 NewID, bool ReturnBlankIfNone = true) {
            DataRow[] rows = tblLinks.Select($"NewID = {NewID}");

            if (rows.Length > 0) {
                return new Item(rows[0]);
            } else if (ReturnBlankIfNone) {
                return new Item();
            } else {
                return null;
            }
        }

        #endregion


    }

}
