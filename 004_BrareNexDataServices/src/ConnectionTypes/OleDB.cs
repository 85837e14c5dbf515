/*
 * Describes a general OLE DB connection. ConnectionString holds a full OLE DB string, and
 * DataSource holds a table name or a query, read through SqlSelect. ToString labels the connection
 * with its provider and data source. GetProvider hands the object to the OleDB data source, and
 * the ConnectionType setter always stores OleDB.
 */
using System;
using BrareNex.Libraries;
using System.Data.OleDb;

namespace BrareNex.DataServices.ConnectionTypes
{
    [Serializable]
    public class OleDB : dbConnectionBase
    {

        //==================================================================
        //internal properties to keep descriminator clean
        //==================================================================
        new const BrareNex.Libraries.DataSourceTypeEnum BaseType = DataSourceTypeEnum.OleDB;

        //datasource type enum
        public override BrareNex.Libraries.DataSourceTypeEnum ConnectionType
        {
            get => base.ConnectionType;
            set => base.ConnectionType = DataSourceTypeEnum.OleDB;
        }

        protected override bool IsStrongTyped => true;

        public override DataSourceBase GetProvider()
        {
            return new BrareNex.DataServices.DataSources.OleDB(this);
        }

        protected override string ConnectionTypeText => "OLE DB";

        public override string ToString()
        {
            // Parses the stored string each time. The label adds " - Provider" and ".DataSource"
            // only when they are present, giving for example OLE DB - SomeProvider.sales.
            var csb = new System.Data.OleDb.OleDbConnectionStringBuilder(ConnectionString);
            var s = ConnectionTypeText;
            if (csb.Provider != "")
            {
                s = $"{s} - {csb.Provider}";
            }
            if (csb.DataSource != "")
            {
                s = $"{s}.{csb.DataSource}";
            }
            return s;
        }

        public string SqlSelect
        {
            get {
                // Text starting with select or exec, ignoring case and leading spaces, is used as
                // is; a table name such as Orders becomes SELECT * FROM Orders.
                if (DataSource.ToLower().Trim().StartsWith("select") || DataSource.ToLower().Trim().StartsWith("exec"))
                {
                    return DataSource;
                } else
                {
                    return "SELECT * FROM " + DataSource;
                }
            }
            set => DataSource = value;
        }
        //
        //==================================================================
        //Constructor Functions
        //==================================================================
        public OleDB(string ConnectionString = "", string RecordSource = "") : base(DataSourceTypeEnum.OleDB,ConnectionString,RecordSource)
        {
        }

        /// <summary>
        /// Copies the connection string and record source from any connection type, so another
        /// connection can be converted to OLE DB.
        /// </summary>
        public OleDB(BrareNex.Libraries.dbConnectionBase Source) : this(Source.ConnectionString, Source.DataSource)
        {
        }
    }
}
