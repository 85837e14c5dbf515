/*
 * Loads an XML file, whose path is the connection string, into a DataSet and keeps only the tables
 * named in DataSource.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using BrareNex.Libraries;

// ReSharper disable once CheckNamespace

namespace BrareNex.DataServices.DataSources
{
    public class XML : DataSourceBase
    {
        public XML(dbConnectionBase cnSrc) : base(cnSrc) { }

        public override string FileFilter { get; } = "XML Files|*.xml|All Files|*.*";

        public override DataTable GetDataTable(dbConnectionBase Source)
        {
            return GetDataSet(Source).Tables[0];
        }

        public override DataSet GetDataSet(dbConnectionBase Source)
        {
            var Src = new DataSet();

            Src.ReadXml(Source.ConnectionString);

            var Ds = new DataSet(Src.DataSetName);
            // DataSource is a semicolon-separated, case-insensitive list, so "Orders;Items" gives
            // ["orders","items"]; an empty list keeps every table.
            var TablesToSelect = Source.DataSource.ToLower().Split(new[] { ';' }, StringSplitOptions.RemoveEmptyEntries);
            for (var i = 0; i <= Src.Tables.Count - 1; i++)
            {
                if (TablesToSelect.Length > 0 && !TablesToSelect.Contains(Src.Tables[i].TableName.ToLower())) continue;
                // Copy is needed because a DataTable that already belongs to Src cannot be added
                // to a second DataSet.
                Ds.Tables.Add(Src.Tables[i].Copy());
            }

            return Ds;
        }
        public override List<string> ListDataSources(dbConnectionBase Source)
        {
            var Ds = new DataSet();
            // Only the schema is read, which is enough to list the table names.
            Ds.ReadXmlSchema(Source.ConnectionString);
            
            var Tables = new List<string>();
            for (var i = 0; i <= Ds.Tables.Count - 1; i++)
            {
                Tables.Add(Ds.Tables[i].TableName);
            }
            
            return Tables;
        }
    }
}
