/*
 * Describes a SQL script file target. The file path is kept in ConnectionString and the table name
 * in DataSource. GetProvider hands the object to the SQLInsert data source. The ConnectionType
 * setter always stores SqlScript, whatever value it receives.
 */
using System;
using System.Security;
using BrareNex.Libraries;


namespace BrareNex.DataServices.ConnectionTypes
{
    [Serializable]
    public class SqlScript : dbConnectionBase
    {

        //==================================================================
        //internal properties to keep descriminator clean
        //==================================================================
        new const BrareNex.Libraries.DataSourceTypeEnum BaseType = DataSourceTypeEnum.SqlScript;

        //datasource type enum
        public override BrareNex.Libraries.DataSourceTypeEnum ConnectionType
        {
            get => base.ConnectionType;
            set => base.ConnectionType = DataSourceTypeEnum.SqlScript;
        }

        protected override bool IsStrongTyped => true;

        public override DataSourceBase GetProvider()
        {
            // Unlike the other connection types here, this returns the SQLInsert data source
            // rather than one named after the type.
            return new BrareNex.DataServices.DataSources.SQLInsert(this);
        }

        protected override string ConnectionTypeText => "SQL Script File";

        //
        //==================================================================
        //class properties
        //==================================================================
        public string Filename
        {
            get => ConnectionString;
            set => ConnectionString = value;
        }

        /// <summary>
        /// Tablename shares its storage with DataSource, so setting either changes both.
        /// </summary>
        public string Tablename
        {
            get => DataSource;
            set => DataSource = value;
        }
        //
        //==================================================================
        //Constructor Functions
        //==================================================================
        public SqlScript(string Filename = "", string Tablename = "") : base(DataSourceTypeEnum.SqlScript, Filename, Tablename)
        {
        }

        /// <summary>
        /// Takes the file path and table name from any other connection type.
        /// </summary>
        public SqlScript(BrareNex.Libraries.dbConnectionBase Source) : this(Source.ConnectionString, Source.DataSource)
        {
        }
    }
}
