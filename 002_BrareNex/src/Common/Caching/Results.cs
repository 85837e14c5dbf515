/*
 * Collection of answered lookup requests, each holding its table, with conversions to a DataSet, a
 * queue or a list.
 */
using System.Collections.Generic;
using System.Data;
using System.Linq;
using BrareNex.Common.Collections;
using BrareNex.Common.Transport;

namespace BrareNex.Common.Caching
{
    public class Results : KeyedCollection<string, LookupRequest>
    {
        public void Add(LookupRequest Req, DataTable Tbl)
        {
            Add(Req.Copy(false, Tbl));
        }

        /// <summary>
        /// Each table is added as a copy, since a table may belong to only one DataSet.
        /// </summary>
        public DataSet ToDataSet()
        {
            var ds = new DataSet("Lookups");
            for (var I = 0; I < Count; I++)
            {
                var tbl = this[I].LookupData.Copy();
                // Example: with two tables named Items, the second one's name is cleared and the
                // DataSet assigns it a generated name, which avoids a duplicate-name error.
                if (ds.Tables.Contains(tbl.TableName)) tbl.TableName = string.Empty;
                ds.Tables.Add(tbl);
            }
            return ds;
        }

        public Queue<DataTable> ToQueue()
        {
            var q = new Queue<DataTable>();
            // Unlike ToDataSet, the queue and the list hold the tables themselves, in collection
            // order.
            for (var I = 0; I < Count; I++) q.Enqueue(this[I].LookupData);
            return q;
        }

        public List<DataTable> ToList()
        {
            return this.Select(item => item.LookupData).ToList();
        }
    }
}
