/*
 * Extension methods that pass IRecord objects to Record for table conversion and loading, and that
 * save a set of records one by one with shared parent field values.
 */
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Data;
using System.Linq;
using BrareNex.DataServices.Database;
using BrareNex.Libraries;
using BrareNex.Libraries.ServerObjects;

// ReSharper disable once CheckNamespace

namespace BrareNex.DataServices.Extensions
{
    public static class DataRecordExt
    {
        public static DataTable ToDataTable(this IEnumerable<IRecord> DataObj, string TableName = "") { return Record.ObjectsToTable(DataObj, TableName); }
        public static DataTable ToDataTable(this IRecord DataObj, string TableName = "") { return Record.ObjectToTable(DataObj, TableName); }
        public static void LoadFrom(this IRecord item, DataRow Row) { Record.Populate(Row, item, false); }
        /// <summary>
        /// Each item is wrapped in a Record and saved with its own UpdateDatabase call, so rows are
        /// written in enumeration order.
        /// </summary>
        public static void UpdateDatabase(this IEnumerable<IRecord> DataObj, DatabaseTable Info, IEnumerable<DataFieldBase> ParentFields, SqlContext ctx) {
            for (var j = 0; j < DataObj.Count(); j++)
            {
                var Row = new Record(DataObj.ElementAt(j), false);

                if (ParentFields != null && ParentFields.Count() > 0)
                {
                    for (var i = 0; i < ParentFields.Count(); i++)
                    {
                        var Fld = ParentFields.ElementAt(i);
                        // A parent field overwrites the value of a field with the same name;
                        // otherwise the parent field object itself is appended, so every row gets
                        // that same instance.
                        if (Row.Fields.Contains(Fld.FieldName)) Row.Fields[Fld.FieldName].Value = Fld.Value;
                        else ((Collection<DataFieldBase>)Row.Fields).Add(Fld);
                    }
                }

                Row.UpdateDatabase(Info, ctx);
            }
        }
    }
}
