/*
 * Runs ExecuteSql and SqlBackup steps through Env against a SqlStandIn database, and writes to a
 * table directly with LogWriter. xUnit builds a new instance for every test, so each test has its
 * own Env folder with its own data under it. The constructor registers the connection name Main on
 * master. Step uses that name plus DatabaseName Sales, while some cases pass their own Connection
 * to Sales instead. Results come back from env.Run as a status and message, and side effects are
 * read with sql.Scalar or from the log file.
 */
using System;
using System.IO;
using BrareNex.Tasks.TaskWidgets;
using Xunit;
using TaskStatusEnum = BrareNex.ActionWidgets.TaskStatusEnum;
using SplitOn = BrareNex.ActionWidgets.ExecuteSql.SplitOnEnum;
using Method = BrareNex.ActionWidgets.SqlBackup.MethodEnum;

namespace BrareNex.Tasks.Tests
{
    public class SqlStepTests : IDisposable
    {
        readonly Env env = new Env();
        readonly SqlStandIn sql;

        public SqlStepTests()
        {
            sql = new SqlStandIn(env.Path_("sqldata"));
            // The agent's named server, as the connection dialog stores it.
            env.Context.DataConnections.Set("Main", new BrareNex.DataServices.ConnectionTypes.SqlServer(sql.ConnectionString("master"), ""));
        }

        /// <summary>
        /// The data server is disposed first because its files sit under the Env's folder.
        /// </summary>
        public void Dispose()
        {
            sql.Dispose();
            env.Dispose();
        }

        ExecuteSql Step(SplitOn split, string statement) => new ExecuteSql { ConnectionName = "Main", DatabaseName = "Sales", SplitOn = split, SqlStatement = statement };

        [Fact]
        public void ExecuteSqlRunsWholeGoAndLineScripts()
        {
            // The People table made here is what the file run and the line run below insert into.
            var whole = Step(SplitOn.Whole, "CREATE TABLE People (ID int, Name varchar(50))\r\nGO\r\nINSERT INTO People VALUES (1, 'Ann')\r\nINSERT INTO People VALUES (2, 'Bob')\r\n");
            var r = env.Run(whole);
            Assert.True(TaskStatusEnum.Success == r.Status, r.Message);
            Assert.Equal("All Scripts Executed", r.Message);

            // The file holds a comment line, a blank line and a lowercase go; the update only
            // finds Cy if the insert before it ran.
            string file = env.Write("script.sql", "-- add Cy\r\nINSERT INTO People VALUES (3, 'Cy')\r\nGO\r\n\r\nUPDATE People SET Name = 'Di' WHERE ID = 3\r\ngo\r\n");
            var go = new ExecuteSql { Connection = new BrareNex.DataServices.ConnectionTypes.SqlServer(sql.ConnectionString("Sales"), ""), SplitOn = SplitOn.Go, SqlFile = file };
            r = env.Run(go);
            Assert.True(TaskStatusEnum.Success == r.Status, r.Message);
            Assert.Equal("Di", sql.Scalar("Sales", "SELECT Name FROM People WHERE ID = 3"));

            // Ann, Bob and Cy plus Ed and Flo make the count of 5, so the lines on both sides of
            // the GO ran.
            r = env.Run(Step(SplitOn.Lines, "INSERT INTO People VALUES (4, 'Ed')\r\nGO\r\nINSERT INTO People VALUES (5, 'Flo')"));
            Assert.True(TaskStatusEnum.Success == r.Status, r.Message);
            Assert.Equal(5L, Convert.ToInt64(sql.Scalar("Sales", "SELECT COUNT(*) FROM People")));
            // The log numbers each script, so a second one shows that the text was split.
            Assert.Contains("Executing Script 2", File.ReadAllText(env.LogFile));
        }

        [Fact]
        public void TypedStatementsWithLineFeedsAreSplitAtGoAndByLine()
        {
            // The task editor's text box gives LF line ends under Mono; a GO that reached the server would fail.
            Assert.Equal(TaskStatusEnum.Success, env.Run(Step(SplitOn.Whole, "CREATE TABLE Parts (Name varchar(20))")).Status);
            const string typed = "INSERT INTO Parts VALUES ('sprocket')\nGO\nINSERT INTO Parts VALUES ('cog')";

            var r = env.Run(Step(SplitOn.Go, typed));
            Assert.True(TaskStatusEnum.Success == r.Status, r.Message);
            Assert.Contains("Executing Script 2", File.ReadAllText(env.LogFile));
            // Running the same text again by line inserts each row once more, so each name counts
            // 2: one row from the Go run and one from this run.
            r = env.Run(Step(SplitOn.Lines, typed));
            Assert.True(TaskStatusEnum.Success == r.Status, r.Message);
            Assert.Equal(2L, Convert.ToInt64(sql.Scalar("Sales", "SELECT COUNT(*) FROM Parts WHERE Name = 'cog'")));
            Assert.Equal(2L, Convert.ToInt64(sql.Scalar("Sales", "SELECT COUNT(*) FROM Parts WHERE Name = 'sprocket'")));
        }

        [Fact]
        public void LogWriterWritesItsLinesToASqlTable()
        {
            Assert.Equal(TaskStatusEnum.Success, env.Run(Step(SplitOn.Whole, "CREATE TABLE AgentLog (dtmLog datetime, Result varchar(20), Message varchar(200), DataRecord varchar(100))")).Status);
            // The log target is a SQL table reached by connection string, with no step or Env
            // involved.
            var log = new BrareNex.Common.LogWriter() { LogTarget = BrareNex.Common.LogWriter.LogTargetEnum.SQL_Server, SqlConnectionString = sql.ConnectionString("Sales"), SqlTableName = "AgentLog" };
            log.Write(BrareNex.Common.LogWriter.LogResultEnum.Error, "Nightly", "Disk full");
            // Write's second argument lands in DataRecord and its third in Message, and dtmLog is
            // filled.
            Assert.Equal("Error|Disk full|Nightly", sql.Scalar("Sales", "SELECT Result || '|' || Message || '|' || DataRecord FROM AgentLog WHERE dtmLog IS NOT NULL"));
        }

        [Fact]
        public void ExecuteSqlRollsBackItsTransactionOnError()
        {
            Assert.Equal(TaskStatusEnum.Success, env.Run(Step(SplitOn.Whole, "CREATE TABLE T (ID int)")).Status);
            // The first line succeeds and the second names a table that does not exist.
            string script = "INSERT INTO T VALUES (1)\r\nINSERT INTO Missing VALUES (2)";

            var tran = Step(SplitOn.Lines, script);
            tran.UseTransaction = true;
            var failed = env.Run(tran);
            Assert.Equal(TaskStatusEnum.Failed_Error, failed.Status);
            // The database's own message comes back through the step's error path.
            Assert.Contains("no such table: Missing", failed.Message + failed.Exception?.Message + tran.LastStatus);
            // With the transaction, the first insert is rolled back and 0 rows remain.
            Assert.Equal(0L, Convert.ToInt64(sql.Scalar("Sales", "SELECT COUNT(*) FROM T")));

            // Without it, the step still fails but the first insert stays, leaving 1 row.
            Assert.Equal(TaskStatusEnum.Failed_Error, env.Run(Step(SplitOn.Lines, script)).Status);
            Assert.Equal(1L, Convert.ToInt64(sql.Scalar("Sales", "SELECT COUNT(*) FROM T")));
        }

        [Fact]
        public void SqlBackupWritesTheDatabaseWithEitherMethod()
        {
            Assert.Equal(TaskStatusEnum.Success, env.Run(Step(SplitOn.Whole, "CREATE TABLE T (ID int)")).Status);
            // The folder must exist beforehand; the last case shows that a missing folder makes
            // the step fail.
            Directory.CreateDirectory(env.Path_("bak"));

            // [yyyy] in the target becomes the current four-digit year, which is rebuilt below
            // from DateTime.Now.
            var smo = new SqlBackup { ConnectionName = "Main", DatabaseName = "Sales", TargetFilename = env.Path_("bak", "sales_[yyyy].bak"), Method = Method.SmoObjects };
            var r = env.Run(smo);
            string target = env.Path_("bak", "sales_" + DateTime.Now.Year + ".bak");
            Assert.True(TaskStatusEnum.Success == r.Status, r.Message);
            Assert.Equal("Backed up to " + target, r.Message);
            Assert.True(new FileInfo(target).Length > 0);

            var script = new SqlBackup { Connection = new BrareNex.DataServices.ConnectionTypes.SqlServer(sql.ConnectionString("Sales"), ""), TargetFilename = env.Path_("bak", "never.bak"), QuickBackupFilename = env.Path_("bak", "quick.bak"), Method = Method.ExecScript, Compress = true };
            r = env.Run(script, scheduled: false);  // a manual run without a target goes to the quick backup file
            Assert.True(TaskStatusEnum.Success == r.Status, r.Message);
            // never.bak is set as the target but is not written on this manual run.
            Assert.False(File.Exists(env.Path_("bak", "never.bak")));
            // Because Compress is set, the quick file's first two bytes are checked against the
            // compressed-format marker.
            byte[] head = new byte[2];
            using (var f = File.OpenRead(env.Path_("bak", "quick.bak"))) f.Read(head, 0, 2);
            Assert.Equal(new byte[] { 0x1f, 0x8b }, head);   // compressed

            // A scheduled run uses TargetFilename, and a target inside a folder that does not
            // exist makes the step fail.
            script.TargetFilename = env.Path_("nofolder", "x.bak");
            Assert.Equal(TaskStatusEnum.Failed_Error, env.Run(script).Status);
        }
    }
}
