using System;
using BrareNex.Libraries;

namespace BrareNex.DataServices.ConnectionTypes
{
    /// <summary>
    /// ConnectionString is a SQL Server connection string. DataSource holds the query or command
    /// text that the provider runs.
    /// </summary>
    [Serializable]
    public class SqlServer : dbConnectionBase
    {
        public override BrareNex.Libraries.DataSourceTypeEnum ConnectionType
        {
            get => base.ConnectionType;
            // The setter ignores the value given, so the type always stays SqlServer.
            set => base.ConnectionType = DataSourceTypeEnum.SqlServer;
        }

        protected override bool IsStrongTyped => true;

        public override DataSourceBase GetProvider()
        {
            return new BrareNex.DataServices.DataSources.SQLServer(this);
        }

        protected override string ConnectionTypeText => "SQL Server";

        public SqlServer(string ConnectionString = "", string SqlSelect = "") : base(DataSourceTypeEnum.SqlServer, ConnectionString, SqlSelect)
        {
        }

        public SqlServer(BrareNex.Libraries.dbConnectionBase Source) : this(Source.ConnectionString, Source.DataSource)
        {
        }
    }
}
