/*
 * Serves lookup tables for lists of LookupRequest objects and keeps copies in a provider chosen by
 * TargetEnum. GetLookups first stamps each request with the refresh time of its cached copy
 * through CheckRequest. It calls the server through CallGetLookups only when some request has no
 * cached copy or a call is forced, and stores the returned tables that allow caching through
 * UpdateCache. Each request is then answered from the fresh tables, or else from the provider. A
 * server delegate must be set, through a constructor or a property, before a server call is
 * needed, or CallGetLookups throws.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using BrareNex.Common.Data;
using BrareNex.Common.Extensions;
using BrareNex.Common.Helpers;
using BrareNex.Common.ManagerForms;
using BrareNex.Common.Transport;
using BrareNex.Libraries;
using BrareNex.Libraries.TransportObjects;

namespace BrareNex.Common.Caching
{
    public class Cache
    {
        public delegate Compressed<DataSet> GetCompressedLookupsDelegate(Compressed<ItemRequest> cReq);

        public delegate DataSet GetLookupsDelegate(ItemRequest Req);

        /// <summary>
        /// Name of the ExtendedProperties entry that every table the server sends back must carry.
        /// UpdateCache calls ToString on it and uses the text as the table's key, so a table
        /// without this entry cannot be keyed.
        /// </summary>
        internal const string cnstTableKey = "LookupRequest";

        public CacheProviderBase Provider { get; } = null;
        public GetLookupsDelegate Proxy_GetLookups { get; set; } = null;
        public GetCompressedLookupsDelegate Server_GetLookups { get; set; } = null;

        /// <summary>
        /// Memory and Disk each pick their own provider; any other value gives the base provider,
        /// whose storage hooks do nothing. A null Storage lets DiskCache keep its own default, and
        /// DiskCache also empties its folder when it is built. Any failure is rethrown with a
        /// prefixed message, with the original kept as the inner exception.
        /// </summary>
        public Cache(TargetEnum Target, AppDataStorage Storage = null)
        {
            try
            {
                if (Target == TargetEnum.Memory)
                {
                    Provider = new MemoryCache();
                }
                else if (Target == TargetEnum.Disk)
                {
                    Provider = new DiskCache(Storage);
                }
                else
                {
                    Provider = new CacheProviderBase();
                }
            }
            catch (Exception Ex)
            {
                throw new Exception("Error Loading Cache Provider: " + Ex.Message, Ex);
            }
        }

        /// <summary>
        /// Chains to the first constructor so the provider exists before the delegate is stored.
        /// </summary>
        public Cache(TargetEnum Target, GetCompressedLookupsDelegate GetLookupsFunc,
            AppDataStorage Storage = null) : this(Target, Storage)
        {
            Server_GetLookups = GetLookupsFunc;
        }

        public Cache(TargetEnum Target, GetLookupsDelegate GetLookupsFunc, AppDataStorage Storage = null)
            : this(Target, Storage)
        {
            Proxy_GetLookups = GetLookupsFunc;
        }

        public void CheckRequest(ItemRequest Req)
        {
            if (Req.LookupRequests != null) CheckRequest(Req.LookupRequests);
        }

        /// <summary>
        /// Sets each request's dtmRefreshed from the provider's in-memory key list, or to null when
        /// the key is absent. GetLookups counts these nulls to decide whether the server must be
        /// called.
        /// </summary>
        public void CheckRequest(IEnumerable<LookupRequest> Req)
        {
            for (var I = 0; I < Req.Count(); I++)
            {
                var Cached = Provider.GetKey(Req.ElementAt(I).KeyForCache);
                if (Cached != null)
                    Req.ElementAt(I).dtmRefreshed = Cached.dtmRefreshed;
                else
                    Req.ElementAt(I).dtmRefreshed = null;
            }
        }

        /// <summary>
        /// Builds a request and copies in the refresh time of any cached copy; the time stays null
        /// when nothing is cached.
        /// </summary>
        public LookupRequest NewLookupRequest(int TableNo, string Filter = "-1", string SortOrder = "-1",
            string Fields = "-1", bool AllowCache = true)
        {
            var Req = new LookupRequest
            {
                TableNo = TableNo,
                Filter = Filter,
                SortOrder = SortOrder,
                Fields = Fields,
                AllowCache = AllowCache
            };
            Req.dtmRefreshed = Provider.GetKey(Req.KeyForCache)?.dtmRefreshed;
            return Req;
        }

        /// <summary>
        /// Works like the table-number overload but names the table instead, with TableNo set to
        /// -1.
        /// </summary>
        public LookupRequest NewLookupRequest(string TableName, string Filter = "-1", string SortOrder = "-1",
            string Fields = "-1", bool AllowCache = true)
        {
            var Req = new LookupRequest
            {
                CustomTableName = TableName,
                TableNo = -1,
                Filter = Filter,
                SortOrder = SortOrder,
                Fields = Fields,
                AllowCache = AllowCache
            };
            Req.dtmRefreshed = Provider.GetKey(Req.KeyForCache)?.dtmRefreshed;
            return Req;
        }

        /// <summary>
        /// Keys every returned table by its cnstTableKey entry. It then stores in the provider only
        /// the requests that allow caching and whose KeyForItem matches a returned table. Every
        /// returned table is handed back, so tables with AllowCache off still reach the caller.
        /// </summary>
        private KeyedCollection<string, Object<DataTable>> UpdateCache(
            IEnumerable<LookupRequest> Req, DataSet dsLookupData)
        {
            var Results = new KeyedCollection<string, Object<DataTable>>();

            for (var I = 0; I < dsLookupData.Tables.Count; I++)
                Results.Add(new Object<DataTable>(dsLookupData.Tables[I].ExtendedProperties[cnstTableKey].ToString(),
                    dsLookupData.Tables[I]));

            for (var I = 0; I < Req.Count(); I++)
            {
                var RequestObj = Req.ElementAt(I);
                if (!RequestObj.AllowCache || !Results.Contains(RequestObj.KeyForItem)) continue;

                Provider.Add(RequestObj, Results[RequestObj.KeyForItem].Value1);
            }

            return Results;
        }

        /// <summary>
        /// Lists each cached key with its refresh time and skips keys that have no time.
        /// </summary>
        public Object<DateTime>[] CacheSummary()
        {
            return Provider.ListKeys().Where(item => item.dtmRefreshed.HasValue)
                .Select(item => new Object<DateTime>(item.KeyForCache, item.dtmRefreshed.Value)).ToArray();
        }

        public Results GetLookups(ItemRequest Req, bool ForceCallToServer = false)
        {
            return GetLookups(Req.LookupRequests, ForceCallToServer);
        }

        public Results GetLookups(IEnumerable<LookupRequest> Req, bool ForceCallToServer = false)
        {
            // ListKeys also runs RefreshKeys, so a disk provider rebuilds its key list from the
            // files before CheckRequest reads it.
            var Available = Provider.ListKeys();
            CheckRequest(Req);

            DataSet dsLookupsFromServer = null;
            // Example: with three requests of which two are cached, Count is 1, so the server is
            // called and is sent all three requests.
            var Count = Req.Count(f => !f.dtmRefreshed.HasValue);
            if (ForceCallToServer || Count > 0)
            {
                var WrapperObj = new GetLookupsDelegate(CallGetLookups);

                var LookupReq = new ItemRequest(-1, -1, -1);
                LookupReq.LookupRequests.AddRange(Req, false);

                // The call runs on a pool thread while this thread keeps pumping Windows Forms
                // messages. EndInvoke then returns the DataSet, or rethrows whatever
                // CallGetLookups threw.
                var Response = WrapperObj.BeginInvoke(LookupReq, null, null);
                while (!Response.IsCompleted) System.Windows.Forms.Application.DoEvents();

                dsLookupsFromServer = WrapperObj.EndInvoke(Response);
            }

            return GetLookups(Req, dsLookupsFromServer);
        }

        /// <summary>
        /// A null DataSet counts as empty, so every answer then comes from the provider. A request
        /// whose KeyForItem is already in Results is skipped, so the first request with that key
        /// wins. Each request must be found either in ds or in the provider.
        /// </summary>
        public Results GetLookups(IEnumerable<LookupRequest> Req, DataSet ds)
        {
            var Results = new Results();
            if (ds == null) ds = new DataSet();

            var MyNewData = UpdateCache(Req, ds);

            for (var I = 0; I < Req.Count(); I++)
            {
                var RequestObj = Req.ElementAt(I);
                DataTable tbl = null;

                if (Results.Contains(RequestObj.KeyForItem)) continue;

                if (MyNewData.Contains(RequestObj.KeyForItem))
                    tbl = MyNewData[RequestObj.KeyForItem].Value1;
                else
                    tbl = Provider.Get(RequestObj).LookupData;

                Results.Add(RequestObj, tbl);
            }

            return Results;
        }

        public Results GetLookups(ItemRequest Req, DataSet ds)
        {
            return GetLookups(Req.LookupRequests, ds);
        }

        public Results GetLookups(ItemRequest Req, ITransportableObject EntityObj)
        {
            return GetLookups(Req.LookupRequests, EntityObj.LookupData);
        }

        /// <summary>
        /// Wraps one request and returns the table of the single result.
        /// </summary>
        public DataTable GetLookup(LookupRequest Req, bool ForceCallToServer = false)
        {
            return GetLookups(new[] { Req }, ForceCallToServer)[0].LookupData;
        }

        /// <summary>
        /// Keeps only lookup fields whose filter type is Standard_Checkbox and makes one request
        /// per field from its table number and filter. The requests are answered from
        /// dsLatestLookups or the cache without a server call, and the matching tables are cached
        /// along the way. The method returns copies of the tables renamed to the field names; a
        /// later field whose name is already present is dropped.
        /// </summary>
        public DataSet GetLookups(IEnumerable<FilterField> FilterFields, DataSet dsLatestLookups)
        {
            var Fields = FilterFields.Where(item =>
                item.IsLookup && item.FilterType == FilterTypeEnum.Standard_Checkbox).ToList();
            var Requests = Fields.Select(item => new LookupRequest
            {
                TableNo = item.LookupTableNo,
                Filter = item.LookupFilter
            }).ToList();

            var Results = GetLookups(Requests, dsLatestLookups);
            var MyFilters = new DataSet("FilterLookups");
            for (var I = 0; I < Fields.Count; I++)
            {
                var Tbl = Results[Requests[I].KeyForCache].LookupData.Copy();
                Tbl.TableName = Fields[I].FieldName;
                if (!MyFilters.Tables.Contains(Tbl.TableName)) MyFilters.Tables.Add(Tbl);
            }

            return MyFilters;
        }

        [Obsolete("Use GetLookups(BrareNex.Common.Transport.ItemRequest, ITransportableObject).ToQueue() instead.")]
        public Queue<DataTable> GetLookups_AsQueue(RequestObjectBase Req, bool ForceCallToServer = false)
        {
            // The cast throws InvalidCastException when Req is not an ItemRequest.
            return GetLookups((ItemRequest)Req, ForceCallToServer).ToQueue();
        }

        [Obsolete(
            "Use GetLookups(BrareNex.Common.Transport.ItemRequest, ITransportableObject).ToQueue() instead.")]
        public Queue<DataTable> GetLookups_AsQueue(RequestObjectBase Req, ITransportableObject EntityObj)
        {
            return GetLookups((ItemRequest)Req, EntityObj).ToQueue();
        }

        [Obsolete(
            "Use GetLookups(BrareNex.Common.Transport.ItemRequest, ITransportableObject).ToDataSet() instead.")]
        public DataSet GetLookups_AsDataset(RequestObjectBase Req, ITransportableObject EntityObj)
        {
            return GetLookups((ItemRequest)Req, EntityObj).ToDataSet();
        }

        /// <summary>
        /// Prefers the compressed server delegate and unpacks its reply with Get. It falls back to
        /// the plain proxy delegate, and throws when neither delegate is set.
        /// </summary>
        protected DataSet CallGetLookups(ItemRequest Req)
        {
            if (Server_GetLookups != null)
                return Server_GetLookups(Req.Compress(true)).Get();
            if (Proxy_GetLookups != null)
                return Proxy_GetLookups(Req);
            throw new Exception("Could not retrieve lookups because caching isn't properly configured.");
        }
    }
}
