/*
 * Decides which of the requested lookup tables a client needs and returns them together in one
 * DataSet. GetLookups reads each cached table's last update time from the updates table and skips
 * tables the client refreshed after that time. It adds a timestamp row for tables seen for the
 * first time, then runs the remaining tables' SQL as one semicolon-joined batch. The result tables
 * are matched to the requests by position and tagged with the request key and field names. The
 * static helpers build the requests from lookup filters and copy client cache times into them, and
 * GetLookups then compares those times.
 */
using BrareNex.Common;
using BrareNex.Common.Data;
using BrareNex.Common.Extensions;
using BrareNex.Common.ManagerForms;
using BrareNex.Common.Transport;
using BrareNex.DataServices.Caching;
using BrareNex.DataServices.Database;
using BrareNex.Libraries;
using BrareNex.Libraries.ServerObjects;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Linq;
using System.Text;

namespace BrareNex.DataServices.Caching
{
    /// <summary>
    /// Serves batches of lookup tables from the server.
    /// </summary>
    public class ServerHandler
    {

        #region Constructors

        public ServerHandler()
        {

        }

        #endregion

        #region Fields

        /// <summary>
        /// Extended property key under which each returned table carries the KeyForItem of the
        /// request it answers.
        /// </summary>
        public const string cnstTableKey = "LookupRequest";

        public delegate DatabaseTable GetTableDelegate(int TableNo);

        #endregion

        #region Properties

        /// <summary>
        /// Resolves a table number to its table definition. It is null until set and must be
        /// assigned before GetLookups adds any table, because AddTable calls it without a check.
        /// </summary>
        public GetTableDelegate GetTable { get; set; } = null;

        /// <summary>
        /// Table holding TableNo and dtmUpdated rows for cached tables; its name is placed straight
        /// into the SQL text.
        /// </summary>
        public string UpdatesTableName { get; set; } = "metaTableUpdates";

        #endregion

        #region Methods

        /// <summary>
        /// Retrieves a batch of lookup objects from the server, and provides them as a DataSet.
        /// </summary>
        public DataSet GetLookups(IEnumerable<LookupRequest> Req, SqlConnection cn, SqlTransaction trans = null)
        {
            return GetLookups(Req, new SqlContext(cn, trans));
        }

        public DataSet GetLookups(IEnumerable<LookupRequest> Req, SqlContext ctx)
        {

            // A null or empty request list yields an empty DataSet named Lookups without touching
            // the database.
            if (Req == null || Req.Count() == 0) return new DataSet("Lookups");
            List<Object<string, DatabaseTable>> Tables;
            StringBuilder sb;

            Tables = new List<Object<string, DatabaseTable>>();
            sb = new StringBuilder();

            Action<LookupRequest, int> AddTable = delegate (LookupRequest Item, int Idx)
            {
                // The result name uses the request index, not the count of added tables, so
                // skipped requests leave gaps; for example, requests 0 and 2 give Tbl0 and Tbl2.
                Object<string, DatabaseTable> obj = new Object<string, DatabaseTable>(string.Format("Tbl{0}", Idx), Item.KeyForItem, null);
                if (sb.Length > 0) sb.Append(";");
                obj.Value2 = GetTable(Item.TableNo);
                sb.Append(Item.ToInlineSQL(obj.Value2));
                Tables.Add(obj);
            };
            // Check the current timestamps from the server.

            SqlCommand cmd = ctx.CreateCommand($"SELECT * FROM {UpdatesTableName} WHERE TableNo IN ");
            // Builds a list such as (5,12) from the table numbers; duplicate numbers are passed
            // through as they are.
            cmd.CommandText += "(" + string.Join(",", Req.Select(item => item.TableNo.ToString())) + ")";
            DataTable dt = cmd.SQLRead("");
            // One parameterised insert is reused for each table that has no timestamp row yet.
            cmd = ctx.CreateCommand($"INSERT INTO {UpdatesTableName} (TableNo, dtmUpdated) VALUES (@TableNo, GETDATE())", new SqlParameter("@TableNo", SqlDbType.Int));


            // Add the requests to the list
            int i = 0;
            while (i < Req.Count())
            {
                LookupRequest item = Req.ElementAt(i);
                // Requests that opt out of caching, or that have TableNo -1, are always sent.
                if (!item.AllowCache || item.TableNo == -1)
                {
                    AddTable(item, i);
                }
                else
                {
                    DataRow[] foundRow = dt.Select($"TableNo = {item.TableNo}");
                    // The table is sent unless a timestamp row exists, the client gave a refresh
                    // time, and the update is older than that time. For example, a table updated
                    // at 10:00 and refreshed at 11:00 is skipped, while one refreshed at 09:00 is
                    // sent.
                    bool AddItem = true;
                    // If it doesn't exist, then add it to the cache
                    if (foundRow.Length > 0 && item.dtmRefreshed.HasValue) AddItem = (Convert.ToDateTime(foundRow[0]["dtmUpdated"]) >= item.dtmRefreshed.Value);
                    if (AddItem)
                    {
                        AddTable(item, i);
                        // Recording the first request gives later requests a timestamp to compare
                        // against.
                        if (foundRow.Length == 0)
                        {
                            cmd.Parameters["@TableNo"].Value = item.TableNo;
                            cmd.ExecuteNonQuery();
                        }
                    }
                }
                i += 1;
            }

            cmd = ctx.CreateCommand(sb.ToString());
            DataSet ds = new DataSet("Lookups");
            // The batch runs only when something was added; otherwise the empty DataSet is
            // returned.
            if (Tables.Count > 0) ds = cmd.SQLReadDS(Tables.Select(item => item.Key).ToArray(), "SQLRead_Results");

            // Result tables are matched to Tables by position, so the batch must return exactly
            // one result set per added request, in the same order.
            for (int j = 0; j < Tables.Count; j++)
            {
                var tbl = ds.Tables[j];
                var item = Tables[j];
                tbl.ExtendedProperties.Add(cnstTableKey, item.Value1);
                tbl.ExtendedProperties.Add("fldPK", item.Value2.fldPK.FieldName);
                tbl.ExtendedProperties.Add("fldDescription", item.Value2.fldDescription.FieldName);
                tbl.ExtendedProperties.Add("fldText", item.Value2.fldDescription.FieldName);
            }

            return ds;
        }

        public DataSet GetLookups(ItemRequest Req, SqlContext ctx)
        {
            return GetLookups(Req.LookupRequests, ctx);
        }

        /// <summary>
        /// Retrieves a batch of lookup objects from the server, and provides them as a DataSet.
        /// </summary>
        public DataSet GetLookups(ItemRequest Req, SqlConnection cn, SqlTransaction trans = null)
        {
            return GetLookups(Req.LookupRequests, cn, trans);
        }

        /// <summary>
        /// Builds the lookup requests from the lookup filters
        /// </summary>
        public static KeyedCollection<string, LookupRequest> BuildLookupRequests(IEnumerable<FilterField> Filters, Object<DateTime>[] CacheSummary = null)
        {
            // Only column-pair filters marked as lookups produce requests.
            List<FilterField> FKFields = Filters.Where(item => item.FilterType == FilterTypeEnum.ColumnPair && item.IsLookup).ToList();
            KeyedCollection<string, LookupRequest> dLookReqs = new KeyedCollection<string, LookupRequest>();
            KeyedCollection<string, Object<DateTime>> dCacheSum = new KeyedCollection<string, Object<DateTime>>();
            if (CacheSummary != null)
            {
                dCacheSum.AddRange(CacheSummary);
            }
            for (int i = 0; i < FKFields.Count; i++)
            {
                LookupRequest req = new LookupRequest()
                {
                    TableNo = FKFields[i].LookupTableNo,
                    Filter = FKFields[i].LookupFilter
                };
                // A missing cache entry leaves dtmRefreshed null, which makes GetLookups send the
                // table.
                req.dtmRefreshed = dCacheSum.Get(req.KeyForItem, null)?.Value1;
                // Requests are de-duplicated by KeyForItem, and the first filter for a key wins.
                if (!dLookReqs.Contains(req.KeyForItem))
                    dLookReqs.Add(req);
            }
            return dLookReqs;
        }

        /// <summary>
        /// Updates the collection of lookup requests to reflect times cached on the client.
        /// </summary>
        public static void UpdateLookupTimestampsFromCache(IEnumerable<LookupRequest> LookReqs, Object<DateTime>[] CacheSummary)
        {
            KeyedCollection<string, Object<DateTime>> dCacheSum = new KeyedCollection<string, Object<DateTime>>();
            if (CacheSummary != null)
                dCacheSum.AddRange(CacheSummary);
            for (int i = 0; i < LookReqs.Count(); i++)
            {
                LookupRequest req = LookReqs.ElementAt(i);
                // Each request's refresh time is overwritten, and it becomes null when the cache
                // summary has no entry under the request's KeyForCache.
                req.dtmRefreshed = dCacheSum.Get(req.KeyForCache, null)?.Value1;
            }
        }
        #endregion
    }
    }
