/*
 * Builds and runs SQL Server SELECT commands from list and lookup requests against a DatabaseTable
 * definition. BuildCommand assembles the SELECT text from the request's field list, filter and
 * sort, falls back to the table's defaults, and attaches the request's parameters. ListAll and the
 * other read methods pass their command to SQLRead to get a DataTable.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Linq;
using System.Text;
using BrareNex.Common.Data;
using BrareNex.Common.Extensions;
using BrareNex.Common.Transport;
using BrareNex.Libraries;
using BrareNex.Libraries.TransportObjects;
using BrareNex.Libraries.ServerObjects;
using DataListRequest = BrareNex.Common.Data.DataListRequest;

// ReSharper disable once CheckNamespace

namespace BrareNex.DataServices.Extensions
{
    public static class DbActionsExt
    {
        public static DataTable GetLookupTable(this SqlConnection Source, LookupRequest Req, DatabaseTable TableInfo)
        {
            var cmd = new SqlCommand(Req.ToInlineSQL(TableInfo), Source);
            return cmd.SQLRead("");
        }

        public static DataTable ToDataTable(this DataListRequest Req, DatabaseTable dt, SqlConnection cn, SqlTransaction trans = null, string TableObjName = "Data")
        {
            var cmd = Req.ToSqlCommand(dt, cn, trans);

            return cmd.SQLRead(TableObjName);
        }
        
        public static DataTable ListAll(this SqlConnection Source, DatabaseTable TableInfo, BrareNex.Libraries.TransportObjects.DataListRequest Filter)
        {
            var cmd = Filter.BuildCommand(TableInfo, Source);
            return cmd.SQLRead("");
        }

        public static SqlCommand BuildCommand(this BrareNex.Libraries.TransportObjects.DataListRequest Source, DatabaseTable TableInfo, SqlConnection cn, SqlTransaction trans = null)
        {
            // "-1" marks a value as not supplied, so the table's defaults are used; an empty
            // string means no filter or no sort.
            var TmpSort = "-1";
            var TmpFilter = "-1";
            var strSelectFields = "*";
            var TmpFieldList = new List<string>();

            if (Source != null)
            {
                TmpFilter = Source.FilterString;        //Get filter if available
                TmpSort = Source.SortOrder;             //Get Sort string if available

                // A single "*" entry counts as no field list.
                if (Source.FieldList.Count > 0 && (Source.FieldList.Count > 1 || Source.FieldList[0].Trim() != "*"))    //Check if a field list is available
                {
                    TmpFieldList.AddRange(Source.FieldList.Select(item => item.ToLower().Trim()));
                    // Required select fields are added unless the IgnoreRequiredFields option is 1
                    // or more; names are lower-cased and trimmed so duplicates are skipped.
                    // Example: FieldList ["Name"] and RequiredSelectFields ["Id","name"] give
                    // "name, id".
                    if (!Source.Options.Contains("IgnoreRequiredFields") || Source.Options["IgnoreRequiredFields"].Value.ToInt() < 1)
                        TmpFieldList.AddRange(TableInfo.RequiredSelectFields.Where(item => !TmpFieldList.Contains(item.ToLower().Trim())).Select(item => item.ToLower().Trim()));
                    
                    strSelectFields = TmpFieldList.ToString(", ");
                }
            }

            if (TmpFilter == "-1") TmpFilter = TableInfo.DefaultFilter;       //Get filter from table definition
            if (TmpSort == "-1") TmpSort = TableInfo.DefaultSort;             //Get default sort from table definition

            var strSQL = new StringBuilder();
            strSQL.AppendFormat("SELECT {1} FROM {0}", TableInfo.ToString(Source != null ? Source.GetFrom : 0), strSelectFields);        //Query table

            
            // With both filters the clause is "WHERE f AND r"; with only one, joining the two
            // strings leaves just the non-empty one after WHERE, e.g. "WHERE Active=1".
            if (TableInfo.RequiredFilter != "" && TmpFilter != "") strSQL.AppendFormat(" WHERE {0} AND {1}", TmpFilter, TableInfo.RequiredFilter);    // Add filter query
            else if (TmpFilter != "" || TableInfo.RequiredFilter != "") strSQL.AppendFormat(" WHERE {0}{1}", TmpFilter, TableInfo.RequiredFilter);    //Add filter query

            if (TmpSort != "") strSQL.AppendFormat(" ORDER BY {0}", TmpSort);       //Add sort query

            var cmd = cn.CreateCommand();
            cmd.Transaction = trans;
            cmd.CommandText = strSQL.ToString();
            cmd.CommandType = CommandType.Text;

            // Parameters come only from the request; the table definition adds none.
            if (Source != null && Source.Parameters.Count > 0) cmd.Parameters.AddFieldRange(Source.Parameters);

            return cmd;
        }

    }
}
