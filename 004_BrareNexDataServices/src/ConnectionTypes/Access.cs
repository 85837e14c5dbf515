/*
 * Describes an Access database connection. A plain file path is wrapped into an OLE DB connection
 * string that always names the ACE 12.0 provider. The record source kept in DataSource is turned
 * into a SELECT statement by SqlSelect. GetProvider hands the object to the OleDB data source,
 * which does the reading.
 */
using System;
using System.Linq;
using BrareNex.Libraries;
using System.Data.OleDb;


namespace BrareNex.DataServices.ConnectionTypes
{
    [Serializable]
    public class Access : dbConnectionBase
    {

        //==================================================================
        //internal properties to keep descriminator clean
        //==================================================================
        new const BrareNex.Libraries.DataSourceTypeEnum BaseType = DataSourceTypeEnum.Access;

        //datasource type enum
        public override BrareNex.Libraries.DataSourceTypeEnum ConnectionType
        {
            get => base.ConnectionType;
            // The incoming value is discarded and Access is stored instead, so a deserialized or
            // assigned object cannot change its type.
            set => base.ConnectionType = DataSourceTypeEnum.Access;
        }

        protected override bool IsStrongTyped => true;

        public override DataSourceBase GetProvider()
        {
            return new BrareNex.DataServices.DataSources.OleDB(this);
        }

        protected override string ConnectionTypeText => "Access Database";

        //
        //==================================================================
        //Serializable Class properties
        //==================================================================
        public string Filename
        {
            get
            {
                // Reads the path back by parsing ConnectionString, so a connection string that was
                // set directly still yields its Data Source part.
                var oText = new System.Data.OleDb.OleDbConnectionStringBuilder(ConnectionString);
                return oText.DataSource;
            }
            set
            {
                // A fresh builder replaces the whole connection string, so setting Filename drops
                // any other keys that were stored, such as a password.
                var oText = new System.Data.OleDb.OleDbConnectionStringBuilder();
                oText.Provider = "Microsoft.ACE.OLEDB.12.0";
                oText.DataSource = value;
                oText.PersistSecurityInfo = true;
                ConnectionString = oText.ConnectionString;
            }
        }

        public string SqlSelect
        {
            get
            {
                // Text that already starts with select or exec is passed through untouched; case
                // and leading spaces are ignored for this test. Anything else is taken as a table
                // name, so Orders gives SELECT * FROM Orders.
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
        public Access(string ConnectionString = "", string RecordSource = "") : base(DataSourceTypeEnum.Access, ConnectionString, RecordSource)
        {
            // An argument with no '=' is treated as a bare path and rewritten through Filename,
            // replacing what the base constructor stored. This includes the default empty string.
            if (!(ConnectionString ?? "").Contains("="))
            {
                Filename = ConnectionString;
            }
        }

        /// <summary>
        /// Copies the connection string and record source from any connection type, so another
        /// connection can be converted to Access.
        /// </summary>
        public Access(BrareNex.Libraries.dbConnectionBase Source) : this(Source.ConnectionString, Source.DataSource)
        {
        }

    }
}
