/*
 * Backs up the database named as the initial catalog of the connection string to a file, either
 * through an SMO Backup object or through a BACKUP DATABASE command, as Method selects.
 * ExecuteTask fills the date tags, reports progress at 0, at 1, at each SMO 10% step and at 100,
 * and turns any exception into a failed Result instead of throwing it. The finally block closes
 * the connection if it is open.
 */
using BrareNex;
using BrareNex.Common.Extensions;
using BrareNex.Libraries;
using Microsoft.SqlServer.Management.Common;
using Microsoft.SqlServer.Management.Smo;
using System;
using System.Data;
using System.Data.SqlClient;

namespace BrareNex.ActionWidgets
{
    /// <summary>
    /// Action Widget that backs the database of its connection up into a .bak file on the SQL server.
    /// </summary>
    [Serializable]
    public class SqlBackup : ActionWidget
    {
        /// <summary>
        /// How the backup is made: through SQL Server Management Objects or a BACKUP DATABASE command.
        /// </summary>
        public enum MethodEnum : byte
        {
            SmoObjects = 0,
            ExecScript = 1
        }

        protected override bool ProgressHandled => true;

        /// <summary>
        /// The default has empty strings, so IsValid fails until a connection string is set.
        /// </summary>
        public dbConnectionBase Connection { get; set; } = new dbConnectionBase(DataSourceTypeEnum.SqlServer, "", "");
        /// <summary>
        /// The backup file, a path on the SQL server's machine; date tags are filled at run time.
        /// </summary>
        public string TargetFilename { get; set; } = "";
        public MethodEnum Method { get; set; } = MethodEnum.SmoObjects;
        /// <summary>
        /// SQL Server backup compression (not in SQL Express editions).
        /// </summary>
        public bool Compress { get; set; } = false;
        public SqlBackup() { }

        public override bool IsValid()
        {
            // The database name is not checked here; it comes from the connection string at run
            // time.
            return Connection != null && Connection.ConnectionType == DataSourceTypeEnum.SqlServer && !Connection.ConnectionString.IsEmpty() && !TargetFilename.IsEmpty();
        }

        protected override Result ExecuteTask()
        {
            SqlConnection conn = null;
            try
            {
                // Tags are resolved before connecting, so every progress message shows the final
                // path.
                string strTarget = ProcessTags(TargetFilename);
                Progress(0, "Connecting to Database", TaskStatusEnum.Starting);
                conn = (SqlConnection)Connection.AsSqlServer().CreateConnection();
                // An empty initial catalog is passed on as it is, and the resulting failure lands
                // in the catch.
                string strDatabase = new SqlConnectionStringBuilder(conn.ConnectionString).InitialCatalog;

                Progress(1, $"Backing up [{strDatabase}] to {strTarget}", TaskStatusEnum.Executing);
                if (Method == MethodEnum.SmoObjects)
                {
                    // Initialize = true overwrites the backup sets already in the file, like WITH
                    // INIT. The Default compression option leaves compression to the server
                    // setting.
                    Backup bk = new Backup()
                    {
                        Action = BackupActionType.Database,
                        Database = strDatabase,
                        Initialize = true,
                        CompressionOption = Compress ? BackupCompressionOptions.On : BackupCompressionOptions.Default,
                        PercentCompleteNotification = 10
                    };
                    bk.Devices.AddDevice(strTarget, DeviceType.File);
                    // With notification every 10%, this reports 10, 20 and so on up to 100.
                    bk.PercentComplete += (s, e) => Progress(e.Percent, $"{e.Percent}% backed up", TaskStatusEnum.Executing);
                    // No timeout is set on this path; only the script path uses Timeout.
                    bk.SqlBackup(new Server(new ServerConnection(conn)));
                }
                else
                {
                    // A SqlCommand needs an open connection, so it is opened here.
                    conn.Open();
                    // Brackets in the name are doubled, so "a]b" becomes [a]]b], and the path
                    // travels as a parameter.
                    SqlCommand cmd = new SqlCommand("BACKUP DATABASE [" + strDatabase.Replace("]", "]]") + "] TO DISK = @Filename WITH INIT" + (Compress ? ", COMPRESSION" : ""), conn);
                    cmd.CommandTimeout = this.Timeout;
                    cmd.Parameters.AddWithValue("@Filename", strTarget);
                    cmd.ExecuteNonQuery();
                }

                Progress(100, "Backed up to " + strTarget, TaskStatusEnum.Success);
                return new Result(this, TaskStatusEnum.Success, 100, "Backed up to " + strTarget);
            }
            catch (Exception ex)
            {
                // Both the status and the Result carry the exception, so the caller gets a failure
                // instead of an exception.
                Progress(100, ex.Message, TaskStatusEnum.Failed_Error);
                return new Result(this, ex, 100);
            }
            finally
            {
                // The connection is closed only if it is still open, because the failure may have
                // come before it opened.
                if (conn != null && conn.State == ConnectionState.Open) conn.Close();
            }
        }
    }
}
