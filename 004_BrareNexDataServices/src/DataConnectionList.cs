using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Linq;
using BrareNex.Common.Extensions;
using BrareNex.DataServices.ConnectionTypes;
using BrareNex.Libraries;

namespace BrareNex.DataServices
{
    /// <summary>
    /// The named SQL servers that SQL tasks pick by name. The file is plain DataSet XML, one row
    /// per name, with each connection kept as its one-string form encrypted with the key, so a
    /// wrong key loads the names with empty connections.
    /// </summary>
    public class DataConnectionList
    {
        private readonly string Key;
        private readonly Dictionary<string, dbConnectionBase> Items = new Dictionary<string, dbConnectionBase>(StringComparer.OrdinalIgnoreCase);

        public DataConnectionList(string Key)
        {
            this.Key = Key;
        }

        public DataConnectionList(string Filename, string Key) : this(Key)
        {
            var ds = new DataSet();
            ds.ReadXml(Filename);
            if (!ds.Tables.Contains("Server")) return;
            foreach (DataRow Row in ds.Tables["Server"].Rows)
                Items[Row["Name"].ToString()] = dbConnectionBase.NewFromOneString(Row["Connection"].ToString().FromTripleDes(Key, ""), "\r\n");
        }

        public void SaveTo(string Filename)
        {
            var ds = new DataSet("DataConnections");
            var Tbl = ds.Tables.Add("Server");
            Tbl.Columns.Add("Name", typeof(string));
            Tbl.Columns.Add("Connection", typeof(string));
            foreach (var Item in Items)
                Tbl.Rows.Add(Item.Key, Item.Value.ToOneString("\r\n").ToTripleDes(Key));
            ds.WriteXml(Filename);
        }

        public List<string> Names() => Items.Keys.OrderBy(n => n).ToList();

        /// <summary>
        /// The stored connection, or an empty SQL Server connection for a name not in the list.
        /// </summary>
        public dbConnectionBase Get(string ConnectionName)
        {
            return Items.TryGetValue(ConnectionName ?? "", out var cn) ? cn : new SqlServer();
        }

        /// <summary>
        /// The named server's connection pointed at DatabaseName.
        /// </summary>
        public dbConnectionBase Get(string ConnectionName, string DatabaseName)
        {
            var cn = Get(ConnectionName);
            if (cn.IsEmpty) return new SqlServer();
            var csb = new SqlConnectionStringBuilder(cn.ConnectionString) { InitialCatalog = DatabaseName };
            return new SqlServer(csb.ConnectionString, cn.DataSource);
        }

        public void Set(string ConnectionName, dbConnectionBase Connection)
        {
            Items[ConnectionName] = Connection;
        }

        public bool Remove(string ConnectionName) => Items.Remove(ConnectionName);
    }
}
