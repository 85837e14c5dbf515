/*
 * Runs SQL text from an inline statement or a file against a SQL Server connection, optionally
 * inside one transaction. ExecuteTask opens the connection and starts the transaction if
 * requested. It then loads and splits the text into scripts according to SplitOn and runs each
 * with ExecuteNonQuery on one shared command, committing at the end. On failure it attempts a
 * rollback, and in every case the finally block closes the connection.
 */
using BrareNex;
using BrareNex.Common.Extensions;
using BrareNex.Libraries;
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.IO;
using System.Linq;
using System.Text;

namespace BrareNex.ActionWidgets
{
    [Serializable]
    /// <summary>
    /// Task Widget that is capable of executing an sql query against a database.
    /// </summary>
    public class ExecuteSql : ActionWidget
    {
        public dbConnectionBase Connection { get; set; } = new dbConnectionBase(DataSourceTypeEnum.SqlServer, "", "");
        public string SqlStatement { get; set; } = "";
        public string SqlFile { get; set; } = "";
        public SplitOnEnum SplitOn { get; set; } = SplitOnEnum.Whole;
        public bool UseTransaction { get; set; } = false;
        public ExecuteSql() { }

        public override bool IsValid()
        {
            // Valid only for a SqlServer connection with a connection string and either a
            // statement or a file that exists when validation runs.
            return Connection != null && Connection.ConnectionType == DataSourceTypeEnum.SqlServer && !Connection.ConnectionString.IsEmpty() && (!SqlStatement.IsEmpty() || (!SqlFile.IsEmpty() && System.IO.File.Exists(SqlFile)));
        }

        public override string LogDataItem()
        {
            return Name;
        }

        protected override bool ProgressHandled
        {
            get
            {
                return true;
            }
        }

        protected override Result ExecuteTask()
        {
            SqlConnection conn = null;
            SqlTransaction tran = null;
            try
            {
                Progress(0, "Connecting to Database", TaskStatusEnum.Starting);
                // The cast assumes the SqlServer provider, which IsValid requires.
                conn = (SqlConnection)Connection.AsSqlServer().CreateConnection();
                conn.Open();

                if (UseTransaction)
                {
                    tran = conn.BeginTransaction();
                }

                Progress(1, "Loading Scripts", TaskStatusEnum.Executing);
                List<string> Scripts = new List<string>();
                string Sql = SqlStatement;
                string[] Split = null;

                if (!SqlFile.IsEmpty())
                {
                    // A non-empty SqlFile takes precedence over SqlStatement, and the file is read
                    // at execution time, not at validation.
                    Sql = System.IO.File.ReadAllText(SqlFile);
                }

                // Splitting on both line endings handles Windows and Unix files;
                // RemoveEmptyEntries drops only truly empty lines, so blank lines never reach the
                // branches below.
                Split = Sql.Split(new string[] { "\r\n", "\n" }, StringSplitOptions.RemoveEmptyEntries);
                if (SplitOn == SplitOnEnum.Whole)
                {
                    // Whole mode removes standalone GO lines, case-insensitive, and rejoins the
                    // rest into a single batch.
                    Scripts.Add(Split.Where(item => item.ToLower().Trim() != "go").ToString("\r\n"));
                } else if (SplitOn == SplitOnEnum.Lines)
                {
                    Scripts.AddRange(Split.Where(item => item.ToLower().Trim() != "go"));
                } else
                {
                    StringBuilder CurrentScript = new StringBuilder("");
                    for (int i = 0; i < Split.Length; i++)
                    {
                        // In Go mode, lines starting with "--" are dropped entirely, so
                        // comment-only batches never reach the server.
                        if (Split[i].IsEmpty() || Split[i].Trim().StartsWith("--"))
                            continue;

                        if (Split[i].Trim().ToUpper() == "GO")
                        {
                            // A GO with nothing buffered since the last separator produces no
                            // empty script.
                            if (CurrentScript.Length > 2)
                            {
                                Scripts.Add(CurrentScript.ToString());
                                CurrentScript.Clear();
                            }
                        } else
                        {
                            CurrentScript.AppendLine(Split[i]);
                        }
                    }

                    // Text after the last GO, or a file with no GO at all, is flushed as the final
                    // script.
                    if (CurrentScript.Length > 2)
                    {
                        Scripts.Add(CurrentScript.ToString());
                        CurrentScript.Clear();
                    }
                }

                // The command is bound to tran, which stays null without UseTransaction, so the
                // same command works in both modes.
                SqlCommand cmd = new SqlCommand("", conn, tran);
                cmd.CommandTimeout = this.Timeout;
                // Progress uses 3 + Scripts.Count slots; with 2 scripts it reports 40 here, then
                // 60 and 80 per script, then 100.
                Progress((2 * 100 / (3 + Scripts.Count)), "Executing Scripts", TaskStatusEnum.Executing);
                for (int i = 0; i < Scripts.Count; i++)
                {
                    Progress((i + 3) * 100 / (3 + Scripts.Count), string.Format("Executing Script {0}", i + 1), TaskStatusEnum.Executing);
                    cmd.CommandText = Scripts[i];
                    cmd.ExecuteNonQuery();
                }

                if (UseTransaction)
                {
                    tran.Commit();
                    // Clearing tran after the commit keeps the catch from trying to roll back a
                    // transaction that is already committed.
                    tran = null;
                }

                Progress(100, "All Scripts Executed", TaskStatusEnum.Success);
                return new Result(this, TaskStatusEnum.Success, 100, "All Scripts Executed");
            }
            catch (Exception ex)
            {
                if (tran != null)
                {
                    try
                    {
                        tran.Rollback();
                    }
                    catch (Exception)
                    {
                        // The server may have rolled back already; the original error is reported below.
                    }
                }

                tran = null;
                Progress(100, ex.Message, TaskStatusEnum.Failed_Error);
                return new Result(this, ex, 100);
            }
            finally
            {
                // Runs on success and failure alike, so the connection is closed even when a
                // script throws.
                if (conn != null && conn.State == ConnectionState.Open)
                {
                    conn.Close();
                }

                conn = null;
            }
        }

        /// <summary>
        /// Enumerates the different "Split Types" available
        /// </summary>
        public enum SplitOnEnum : byte
        {
            /// <summary>
            /// Executes the entire Sql against the server as one statement
            /// </summary>
            Whole = 0,

            /// <summary>
            /// Executes the entire Sql against the server switching lines when it finds a line "GO" without quotes.
            /// </summary>
            Go = 1,

            /// <summary>
            /// Executes the entire Sql against the server as one statement per line.
            /// </summary>
            Lines = 2
        }
    }
}
