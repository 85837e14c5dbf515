/*
 * Describes a request for one item by ID, parent and user. It adds flags for which extras to
 * fetch, free-form options, a local cache list and named lookup-table requests. AddLookupRequest
 * builds and registers each lookup, and Compress wraps the whole request for transport.
 */
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Net.Security;
using BrareNex.Common.Extensions;
using BrareNex.Common.Collections;
using System.Collections.Specialized;
namespace BrareNex.Common.Transport
{
    [Serializable]
    public class ItemRequest
    {
        public long ID { get; set; } = -1;
        public long ParentID { get; set; } = -1;
        public int LoggedInUserID { get; set; } = -1;

        public bool RetrieveLookups { get; set; } = true;
        public bool RetrieveRelated { get; set; } = true;
        public bool UseCompression { get; set; } = true;
        public NameValueCollection Options { get; set; } = new NameValueCollection();

        public List<Object<DateTime>> LocalCache { get; set; } = new List<Object<DateTime>>();

        public KeyedCollection<string, LookupRequest> LookupRequests { get; set; } = new KeyedCollection<string, LookupRequest>();
        public ItemRequest(long ItemID = -1, long ParentID = -1, int UserID = -1) { ID = ItemID; this.ParentID = ParentID; LoggedInUserID = UserID; }

        /// <summary>
        /// Each call adds one new LookupRequest to LookupRequests and returns it so the caller can
        /// adjust it further. Filter, sort and fields default to "-1" as their unset marker.
        /// </summary>
        public LookupRequest AddLookupRequest(int TableNo, string Filter = "-1", string Sort = "-1", string Fields = "-1", bool AllowCache = true, string Name = "")
        {
            LookupRequest NewLookup = new LookupRequest() { TableNo = TableNo, Filter = Filter, SortOrder = Sort, Fields = Fields, AllowCache = AllowCache };
            NewLookup.Name = Name;
            LookupRequests.Add(NewLookup);
            return NewLookup;
        }

        /// <summary>
        /// With the default true the request is compressed; passing false keeps it uncompressed but
        /// still wrapped in Compressed.
        /// </summary>
        public Compressed<ItemRequest> Compress(bool Compress = true) { return new Compressed<ItemRequest>(this, Compress); }
    }
}
