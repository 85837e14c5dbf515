using System;
using System.Collections.Generic;
using System.Data;
using BrareNex.Common.Extensions;
using BrareNex.Common.Data;
using BrareNex.Libraries;
using BrareNex.Libraries.ServerObjects;

namespace BrareNex.Common.Transport
{
    /// <summary>
    /// [This class is implicitly an API resource]
    /// <para>+ Retrieve records from tables in either the tenant or system databases (default is tenant)
    /// <br/>+ Related functions: <see cref="DatabaseTable.GetRecords(string, string, string, bool)" /></para>
    /// </summary>
    [Serializable]
    public class LookupRequest :
        IIndexableObject<string>,
        IEqualityComparer<LookupRequest>
    {
        /// <summary>
        /// <c>Type</c> = <c><see cref="int">int</see></c> | <c>Default</c> = <c>-1</c>
        /// <para>The number assigned to the table in the tenant database whose records are to be retrieved</para>
        /// </summary>
        public int TableNo { get; set; } = -1;

        /// <summary>
        /// <c>Type</c> = <c><see cref="string">string</see></c> | <c>Default</c> = <c></c>
        /// <para>The name of the table to retrieve records from.  This name must be a unique value from one <see cref="DatabaseTable.TableName" /> to the next (this name may be the same as table names in the system database).  Used in place of/instead of <see cref="TableNo" /></para>
        /// </summary>
        public string CustomTableName { get; set; } = "";

        /// <summary>
        /// <c>Type</c> = <c><see cref="string">string</see></c> | <c>Default</c> = <c>[-1]</c>
        /// <para>The where clause used for the sql query when retrieving tenant records</para>
        /// </summary>
        public string Filter { get; set; } = "-1";

        /// <summary>
        /// <c>Type</c> = <c><see cref="string">string</see></c> | <c>Default</c> = <c>[-1]</c>
        /// <para>The fields to sort the results by</para>
        /// </summary>
        public string SortOrder { get; set; } = "-1";

        /// <summary>
        /// <c>Type</c> = <c><see cref="string">string</see></c> | <c>Default</c> = <c>[-1]</c>
        /// <para>The columns to retrieve records from</para>
        /// </summary>
        public string Fields { get; set; } = "-1";
        
        /// <summary>
        /// <c>Type</c> = <c><see cref="DateTime">DateTime</see></c> | <c>Default</c> = <c>null</c>
        /// </summary>
        public DateTime? dtmRefreshed
        {
            get => refreshed;
            set => refreshed = value;
        }

        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        private DateTime? refreshed = null;

        /// <summary>
        /// <c>Type</c> = <c><see cref="bool">bool</see></c> | <c>Default</c> = <c>true</c>
        /// <para>Setting this value to false will prevent this item from being cached (default is true)</para>
        /// </summary>
        public bool AllowCache { get; set; } = true;

        /// <summary>
        /// <c>Type</c> = <c><see cref="string">string</see></c> | <c>Default</c> = <c></c>
        /// <para>The unique name to use for this item when storing it in cache.  If left blank (empty string), the item will be temporary in regards to the cache.  Any retrieve result larger than an internal threshold will be cached regardless</para>
        /// </summary>
        public string Name { get; set; } = "";

        /// <summary>
        /// <c>Type</c> = <c><see cref="short">short</see></c> | <c>Default</c> = <c>-1</c>
        /// <para>The database to retrieve the data from <br/>- -1 = find and retrieve from either tenant or system at its discretion (recommend this unless performance isn't up to par ^_^) <br/>- 0 = retrieve data from the tenant database <br/>- 1+ = retrieve from the primary BrareNex system database  (possible future expansion)</para>
        /// </summary>
        public short GetFrom { get; set; } = -1;

        /// <summary>
        /// Converts back into an sql <c>FROM ___ WHERE ___ ORDER BY ___</c>
        /// </summary>
        /// <param name="dt">The table definition if the information isn't in definitions (cannot lookup the real name of the table from definitions)</param>
        public string ToInlineSQL(DatabaseTable dt)
        {
            string selfields = Fields;
            if (dt == null)
            {
                dt = new DatabaseTable()
                {
                    TableName = CustomTableName
                };
                if (selfields == "-1")
                    selfields = "*";
            }
            
            DataListRequest request = new DataListRequest(Filter, SortOrder, selfields)
            {
                GetFrom = GetFrom
            };
            
            
            return request.ToInlineSQL(dt);
        }

        /// <summary>
        /// <c>Type</c> = <c><see cref="string">string</see></c>
        /// <para>Retrieves either the name of the lookup item or a long key representing the lookup</para>
        /// </summary>
        public string KeyForItem
        {
            get
            {
                if (IsCached || Name.IsEmpty())
                    return KeyForCache;
                return Name;
            }
        }

        /// <summary>
        /// <c>Type</c> = <c><see cref="string">string</see></c>
        /// <para>A created key based on all of the user-determined values: <br/><c>[TableNo](GetFrom)/[CustomTableName].(Filter),SortOrder->Fields</c></para>
        /// </summary>
        public string KeyForCache => $"[{TableNo}]({GetFrom})/[{CustomTableName}].({Filter}),{SortOrder}->{Fields}".ToLower();
        
        /// <summary>
        /// <c>Type</c> = <c><see cref="DataTable">DataTable</see></c>
        /// <para>The data table from processing this request relative to the connection it was ran from</para>
        /// </summary>
        public DataTable LookupData { get; set; } = null;

        public override string ToString()
        {
            string name = !Name.IsEmpty() ? $"{Name}:  {Fields}" : Fields;
            return $"{name} FROM {TableNo.ToString().OnReplaceWith("-1", CustomTableName)} WHERE ({Filter}) ORDER BY {SortOrder}";
        }

        public bool Equals(LookupRequest x, LookupRequest y)
        {
            return x?.KeyForItem == y?.KeyForItem;
        }

        public int GetHashCode(LookupRequest obj)
        {
            return obj.KeyForItem.GetHashCode();
        }

        public static bool operator ==(LookupRequest x, LookupRequest y)
        {
            return x?.KeyForCache == y?.KeyForCache;
        }

        public static bool operator !=(LookupRequest x, LookupRequest y)
        {
            return !(x == y);
        }

        public override bool Equals(object obj)
        {
            if (obj != null && typeof(LookupRequest).IsAssignableFrom(obj.GetType()))
                return Equals(this, (LookupRequest) obj);
            
            return false;
        }

        public override int GetHashCode()
        {
            return KeyForItem.GetHashCode();
        }

        // internal 
        internal bool IsCached { get; set; } = false;
        internal string CacheFile { get; set; } = "";

        /// <param name="ForCache">Determines a few small differences for copying to/for cache</param>
        internal LookupRequest Copy(bool ForCache = false, DataTable tblLookup = null)
        {
            LookupRequest req = new LookupRequest()
            {
                TableNo = TableNo,
                Filter = Filter,
                SortOrder = SortOrder,
                CustomTableName = CustomTableName,
                Fields = Fields,
                Name = Name,
                dtmRefreshed = dtmRefreshed,
                AllowCache = AllowCache,
                GetFrom = GetFrom
            };
            req.IsCached = ForCache;
            if (!ForCache)
                req.CacheFile = "";

            if (tblLookup != null)
            {
                req.LookupData = tblLookup.Copy();
                req.LookupData.TableName = KeyForItem;
            }

            return req;
        }
    }
}
