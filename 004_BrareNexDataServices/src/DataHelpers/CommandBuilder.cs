/*
 * Collects SQL statements, their parameters and table names, then either builds one ADO.NET
 * command from them or runs them. Add trims each statement and can stamp an index into both the
 * text and its parameter names. AddTable returns the position of each table name.
 * UpdateCommandObject joins the statements with semicolons and formats in the table names; the
 * three To*Command methods use it, and so does Execute unless it runs statements one by one. All
 * state sits in the public lists, which Clear empties together.
 */
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.Data.Odbc;
using System.Data.OleDb;
using System.Data.SqlClient;
using System.Linq;
using System.Text;
using BrareNex.DataServices.Extensions;
using BrareNex.Libraries;
using BrareNex.Libraries.ServerObjects;

namespace BrareNex.DataServices.DataHelpers
{

    public class CommandBuilder
    {
        public List<string> Statements { get; set; } = new List<string>();
        public List<DataFieldBase> Parameters { get; set; } = new List<DataFieldBase>();
        public List<string> Tablenames { get; set; } = new List<string>();
        /// <summary>
        /// Seconds; copied to CommandTimeout of every command this class fills.
        /// </summary>
        public int Timeout { get; set; } = 120;

        public CommandBuilder() { }
        public CommandBuilder(params string[] Tablenames) { AddTables(Tablenames); }
        
        public void Clear()
        {
            Statements.Clear();
            Parameters.Clear();
            Tablenames.Clear();
        }

        /// <summary>
        /// Shortcut without indexing: an empty IndexTag leaves both the statement text and the
        /// parameter names unchanged.
        /// </summary>
        public void Add(string Statement, DataFieldBase[] Params) { Add(Statement, "", -1, Params); }
        public void Add(string Statement, string IndexTag, int Index, DataFieldBase[] Params)
        {
            var TmpIdx = "";

            Statement = Statement.Trim();
            // Only one leading and one trailing semicolon are removed, so the later join does not
            // leave empty statements between separators.
            if (Statement.StartsWith(";")) Statement = Statement.Substring(1);
            if (Statement.EndsWith(";")) Statement = Statement.Substring(0, Statement.Length - 1);

            // Example: "UPDATE {0} SET Qty=@Qty#" with IndexTag "#" and Index 3 becomes "UPDATE
            // {0} SET Qty=@Qty3", and a parameter named "@Qty" becomes "@Qty3"; giving each
            // repetition of a statement its own Index keeps the parameter names apart.
            if (IndexTag.Trim() != "" && Index >= 0)
            {
                TmpIdx = Index.ToString().Trim();
                Statement = Statement.Replace(IndexTag, TmpIdx);
            }
            Statements.Add(Statement);

            if (Params == null || Params.Length == 0) return;
            for (var j = 0; j <= Params.Length - 1; j++)
            {
                // The suffix is applied to the object returned by Clone, not to the caller's array
                // element.
                var NewParam = (DataFieldBase)Params[j].Clone();
                NewParam.FieldName = NewParam.FieldName + TmpIdx;
                Parameters.Add(NewParam);
            }
        }
        public int AddTable(string TableName)
        {
            Tablenames.Add(TableName);
            // The returned position is the j in the "{j}" placeholder that Execute's one-by-one
            // path replaces with this name.
            return Tablenames.Count - 1;
        }
        public int AddTable(DatabaseTable Table, short SrcIdx = 0) { return AddTable(Table.ToString(SrcIdx)); }
        public void AddTables(params string[] Tables) { Tablenames.AddRange(Tables); }
        public void AddTables(short SrcIdx, params DatabaseTable[] Tables)
        {
            for (var i = 0; i <= Tables.Length - 1; i++)
            {
                AddTable(Tables[i], SrcIdx);
            }
        }

        public SqlCommand ToSqlCommand(SqlConnection cn = null, SqlTransaction trans = null)
        {
            var cmd = new SqlCommand("", cn, trans);
            UpdateCommandObject(cmd);
            return cmd;
        }
        public OleDbCommand ToOleDbCommand(OleDbConnection cn = null, OleDbTransaction trans = null)
        {
            var cmd = new OleDbCommand("", cn, trans);
            UpdateCommandObject(cmd);
            return cmd;
        }
        public OdbcCommand ToOdbcCommand(OdbcConnection cn = null, OdbcTransaction trans = null)
        {
            var cmd = new OdbcCommand("", cn, trans);
            UpdateCommandObject(cmd);
            return cmd;
        }
        /// <summary>
        /// Without ClearParamsFirst, parameters already on cmd stay and this builder's parameters
        /// are appended after them. Statements ["A","B"] become the text "A;B".
        /// </summary>
        public void UpdateCommandObject(DbCommand cmd, bool ClearParamsFirst = false)
        {
            if (ClearParamsFirst) cmd.Parameters.Clear();
            cmd.CommandType = CommandType.Text;
            cmd.CommandTimeout = Timeout;
            var strSQL = new StringBuilder();
            for (var i = 0; i <= Statements.Count - 1; i++)
            {
                if (i > 0) strSQL.Append(";");
                strSQL.Append(Statements[i]);
            }

            // Table names go through CommonMod_Text.FormatStr only when some were added; otherwise
            // the joined text is used as is.
            if (Tablenames.Count > 0) cmd.CommandText = CommonMod_Text.FormatStr(strSQL.ToString(), Tablenames.ToArray());
            else cmd.CommandText = strSQL.ToString();

            cmd.Parameters.AddFieldRange(Parameters);
        }

        public void Execute(DbConnection cn, DbTransaction trans = null, bool OneByOne = false)
        {
            var cmd = cn.CreateCommand();
            cmd.Transaction = trans;
            cmd.CommandTimeout = Timeout;
            // In batch mode the whole joined text and every parameter go out in a single
            // ExecuteNonQuery.
            if (!OneByOne)
            {
                UpdateCommandObject(cmd);
                cmd.ExecuteNonQuery();
                return;
            }

            for (var i = 0; i <= Statements.Count - 1; i++)
            {
                cmd.Parameters.Clear();
                cmd.CommandText = Statements[i];

                // Example: with table names ["dbo.A","dbo.B"], "DELETE FROM {1}" becomes "DELETE
                // FROM dbo.B"; the loop stops early once no braces remain.
                for (var j = 0; j <= Tablenames.Count - 1; j++)
                {
                    if (!cmd.CommandText.Contains("{") && !cmd.CommandText.Contains("}")) break;
                    cmd.CommandText = cmd.CommandText.Replace("{" + j.ToString().Trim() + "}", Tablenames[j]);
                }

                // Parameters were cleared above, so a parameter is attached only when its
                // FieldName occurs somewhere in this statement's text.
                cmd.Parameters.AddFieldRange(Parameters.Where(item => cmd.CommandText.Contains(item.FieldName)));
                cmd.ExecuteNonQuery();
            }
        }
    }
}
