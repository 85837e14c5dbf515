using System.Data.SqlClient;

namespace BrareNex.DataServices.Database
{
    /// <summary>
    /// An open SQL Server connection and the transaction, if any, that every command made here
    /// runs in.
    /// </summary>
    public class SqlContext
    {
        public SqlConnection Connection { get; }
        public SqlTransaction Transaction { get; }

        public SqlContext(SqlConnection cn, SqlTransaction trans = null)
        {
            Connection = cn;
            Transaction = trans;
        }

        public SqlCommand CreateCommand(string Sql, params SqlParameter[] Params)
        {
            var cmd = new SqlCommand(Sql, Connection, Transaction);
            cmd.Parameters.AddRange(Params);
            return cmd;
        }
    }
}
