/*
 * Describes an ODBC connection. ConnectionString is a full ODBC string, and DataSource is either a
 * table name or a query, read through SqlSelect. ToString builds a display label from the driver
 * and DSN found in that string. GetProvider hands the object to the ODBC data source, and
 * ConnectionType always stays ODBC.
 */
using System;
using System.Data.Odbc;
using BrareNex.Libraries;

namespace BrareNex.DataServices.ConnectionTypes
{
    [Serializable]
    public class ODBC : dbConnectionBase
    {
        //==================================================================
        //internal properties to keep descriminator clean
        //==================================================================
        new const BrareNex.Libraries.DataSourceTypeEnum BaseType = DataSourceTypeEnum.ODBC;

        //datasource type enum
        public override BrareNex.Libraries.DataSourceTypeEnum ConnectionType
        {
            get => base.ConnectionType;
            set => base.ConnectionType = DataSourceTypeEnum.ODBC;
        }

        protected override bool IsStrongTyped => true;

        public override DataSourceBase GetProvider()
        {
            return new BrareNex.DataServices.DataSources.ODBC(this);
        }
 
        public override string ToString()
        {
            // Parses the stored string on each call. The label starts with the inherited
            // ConnectionTypeText and adds " - Driver" and ".Dsn" only when they are present, so a
            // DSN of Sales alone gives <text>.Sales.
            var oText = new OdbcConnectionStringBuilder(ConnectionString);
            var s = ConnectionTypeText;
            if (oText.Driver != "")
            {
                s = $"{s} - {oText.Driver}";
            }
            if (oText.Dsn!= "")
            {
                s = $"{s}.{oText.Dsn}";
            }
            return s;
        }

        public string SqlSelect
        {
            get
            {
                // A select or exec statement is returned as stored, while a bare name such as
                // Customers becomes SELECT * FROM Customers.
                if (DataSource.ToLower().Trim().StartsWith("select") || DataSource.ToLower().Trim().StartsWith("exec"))
                {
                    return DataSource;
                }
                else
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
        public ODBC(string ConnectionString = "", string RecordSource = "") : base(DataSourceTypeEnum.ODBC, ConnectionString, RecordSource)
        {
        }

        /// <summary>
        /// Copies the connection string and record source from any connection type.
        /// </summary>
        public ODBC(BrareNex.Libraries.dbConnectionBase Source) : this(Source.ConnectionString, Source.DataSource)
        {
        }

        //
    }
}
