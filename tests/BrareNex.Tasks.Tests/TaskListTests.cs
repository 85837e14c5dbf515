/*
 * Covers TaskList storage and execution through AgentContext. One test saves a list holding each
 * of the eight step types to a .tl file in the work folder and loads it back. Passwords and user
 * names are kept out of the raw text under the agent's SaveKey. Other tests demand a run on a
 * stored list and let a second AgentContext over the same folder pick it up through Populate,
 * CheckTasks and ExecuteDueTasks, or they run a list whose first step is not configured. Outcomes
 * are read by building a TaskList from the saved file, so they show what was written back to disk.
 */
using System;
using System.IO;
using System.Linq;
using TaskStatusEnum = BrareNex.ActionWidgets.TaskStatusEnum;
using dbConnectionBase = BrareNex.Libraries.dbConnectionBase;
using DataSourceTypeEnum = BrareNex.Libraries.DataSourceTypeEnum;
using BrareNex.Tasks.TaskWidgets;
using Xunit;

namespace BrareNex.Tasks.Tests
{
    public class TaskListTests : IDisposable
    {
        readonly Env env = new Env();
        public void Dispose() => env.Dispose();

        [Fact]
        public void ListWithEveryStepTypeSavesAndLoadsBackWithSecretsEncrypted()
        {
            var list = new TaskList(env.Context) { Name = "Nightly" };
            // A weekly Tuesday schedule starting at 02:30, checked field by field after loading.
            list.Schedule.Interval = IntervalEnum.Tuesday;
            list.Schedule.dtmStartOn = new DateTime(2024, 1, 2, 2, 30, 0);
            // IDs 0 to 7 follow list order, and the loaded positions are checked against that
            // order.
            list.Tasks.Add(new CompressToZip { ID = 0, Name = "Zip", Files = { "/data/a.txt", "/data/*.log" }, Password = "zip-pw", TargetFilename = "/bak/[yyyy].zip", OverwriteZip = false, Comments = "Nightly zip" });
            list.Tasks.Add(new DeleteFiles { ID = 1, Name = "Clean", Files = { "/data/*.tmp" } });
            list.Tasks.Add(new DownloadFile { ID = 2, Name = "Get", Source = BrareNex.ActionWidgets.DownloadFile.SourceEnum.Ftp_Server, Url = "ftp://host", Username = "dl-user", Password = "dl-pw", FtpFilename = "in.csv", TargetFilename = "/data/in.csv", EnableSsl = true });
            list.Tasks.Add(new ExecuteFile { ID = 3, Name = "Run", Filename = "/bin/true", Parameter = "-x [yyyy]", WaitUntilComplete = true, Timeout = 5, ContinueOnFail = true });
            // The connection string carries a password, which must not appear in the file either.
            list.Tasks.Add(new ExecuteSql { ID = 4, Name = "Sql", Connection = new dbConnectionBase(DataSourceTypeEnum.SqlServer, "Data Source=db;Password=sql-pw", ""), SqlStatement = "SELECT 1", SplitOn = BrareNex.ActionWidgets.ExecuteSql.SplitOnEnum.Go, UseTransaction = true });
            list.Tasks.Add(new ExtractZip { ID = 5, Name = "Unzip", ZipFilename = "/bak/a.zip", Password = "unzip-pw", FileToExtract = "a.txt", TargetFilename = "/data/a2.txt" });
            list.Tasks.Add(new FtpUpload { ID = 6, Name = "Send", Url = "ftp://host", Username = "up-user", Password = "up-pw", TargetFilename = "/in", Files = { "/data/*.csv" }, SearchSubFolders = true, IgnoreErrors = true, PassiveMode = true, EnableSsl = true });
            list.Tasks.Add(new SqlBackup { ID = 7, Name = "Backup", ConnectionName = "Main", DatabaseName = "Sales", TargetFilename = "/bak/s.bak", QuickBackupFilename = "/bak/q.bak", Method = BrareNex.ActionWidgets.SqlBackup.MethodEnum.ExecScript, Compress = true });

            // The file is named after the list, so Nightly gives Nightly.tl in the work folder.
            env.Context.SaveTasklist(list);

            string xml = File.ReadAllText(Path.Combine(env.Folder, "Nightly.tl"));
            // Every password and both FTP user names must be absent from the raw text, yet the
            // loaded values equal the originals, so they are stored in a reversible form.
            foreach (var secret in new[] { "zip-pw", "dl-user", "dl-pw", "sql-pw", "unzip-pw", "up-user", "up-pw" })
                Assert.DoesNotContain(secret, xml);

            // Single also asserts that the folder holds exactly this one list.
            var loaded = env.Context.Tasklists.Single();
            Assert.Equal("Nightly", loaded.Name);
            Assert.Equal(IntervalEnum.Tuesday, loaded.Schedule.Interval);
            Assert.Equal(new DateTime(2024, 1, 2, 2, 30, 0), loaded.Schedule.dtmStartOn);
            // Types and order survive the round trip, and TypeName gives each step's class name.
            Assert.Equal(new[] { "CompressToZip", "DeleteFiles", "DownloadFile", "ExecuteFile", "ExecuteSql", "ExtractZip", "FtpUpload", "SqlBackup" },
                Enumerable.Range(0, 8).Select(i => loaded.Tasks[i].TypeName));

            var zip = (CompressToZip)loaded.Tasks[0];
            Assert.Equal(new[] { "/data/a.txt", "/data/*.log" }, zip.Files);
            // Tuples compare several fields in one assertion.
            Assert.Equal(("zip-pw", "/bak/[yyyy].zip", false, "Nightly zip"), (zip.Password, zip.TargetFilename, zip.OverwriteZip, zip.Comments));
            Assert.Equal("/data/*.tmp", ((DeleteFiles)loaded.Tasks[1]).Files.Single());
            var dl = (DownloadFile)loaded.Tasks[2];
            Assert.Equal((BrareNex.ActionWidgets.DownloadFile.SourceEnum.Ftp_Server, "ftp://host", "dl-user", "dl-pw", "in.csv", "/data/in.csv", true),
                (dl.Source, dl.Url, dl.Username, dl.Password, dl.FtpFilename, dl.TargetFilename, dl.EnableSsl));
            var ex = (ExecuteFile)loaded.Tasks[3];
            Assert.Equal(("/bin/true", "-x [yyyy]", true, 5, true), (ex.Filename, ex.Parameter, ex.WaitUntilComplete, ex.Timeout, ex.ContinueOnFail));
            var sql = (ExecuteSql)loaded.Tasks[4];
            // The connection comes back with its string decrypted and its type kept.
            Assert.Equal(("Data Source=db;Password=sql-pw", DataSourceTypeEnum.SqlServer, "SELECT 1", BrareNex.ActionWidgets.ExecuteSql.SplitOnEnum.Go, true),
                (sql.Connection.ConnectionString, sql.Connection.ConnectionType, sql.SqlStatement, sql.SplitOn, sql.UseTransaction));
            var unzip = (ExtractZip)loaded.Tasks[5];
            Assert.Equal(("/bak/a.zip", "unzip-pw", "a.txt", "/data/a2.txt"), (unzip.ZipFilename, unzip.Password, unzip.FileToExtract, unzip.TargetFilename));
            var up = (FtpUpload)loaded.Tasks[6];
            Assert.Equal(("ftp://host", "up-user", "up-pw", "/in", "/data/*.csv", true, true, true, true),
                (up.Url, up.Username, up.Password, up.TargetFilename, up.Files.Single(), up.SearchSubFolders, up.IgnoreErrors, up.PassiveMode, up.EnableSsl));
            var bak = (SqlBackup)loaded.Tasks[7];
            Assert.Equal(("Main", "Sales", "/bak/s.bak", "/bak/q.bak", BrareNex.ActionWidgets.SqlBackup.MethodEnum.ExecScript, true),
                (bak.ConnectionName, bak.DatabaseName, bak.TargetFilename, bak.QuickBackupFilename, bak.Method, bak.Compress));

            // Another agent key cannot read the secrets back.
            var other = new AgentContext() { WorkFolder = env.Folder, SaveKey = "Other-Key" };
            // Loading with a different key still succeeds; only the secrets come out different.
            var foreign = other.ListTasklists().Single();
            Assert.NotEqual("zip-pw", ((CompressToZip)foreign.Tasks[0]).Password);
            Assert.NotEqual("up-pw", ((FtpUpload)foreign.Tasks[6]).Password);
        }

        [Fact]
        public void DemandedListRunsThroughTheAgentAndLogsItsProgress()
        {
            env.Write("a.tmp", "a");
            env.Write("b.tmp", "b");
            // Two .tmp files for the delete step and keep.txt for the zip step.
            string keep = env.Write("keep.txt", "k");
            var list = new TaskList(env.Context) { Name = "Cleanup" };
            list.Tasks.Add(new DeleteFiles { ID = 0, Name = "Delete temp", Files = { env.Path_("*.tmp") } });
            list.Tasks.Add(new CompressToZip { ID = 1, Name = "Zip rest", Files = { keep }, TargetFilename = env.Path_("rest.zip") });
            env.Context.SaveTasklist(list);
            // The demand is set on the instance loaded from the context, not on list.
            env.Context.Tasklists.Single().DemandExecute();

            // A second agent (the service) picks the demand up from the file.
            var agent = new AgentContext() { WorkFolder = env.Folder, SaveKey = "Test-Key", Log = env.Context.Log };
            // Populate loads the lists from WorkFolder. The same SaveKey lets the secrets decrypt,
            // and the shared Log sends progress to env.LogFile.
            agent.Populate();
            // A pending demand makes CheckTasks report work; after the run it reports none.
            Assert.True(agent.CheckTasks());
            agent.ExecuteDueTasks();

            Assert.Empty(Directory.GetFiles(env.Folder, "*.tmp"));
            Assert.True(File.Exists(env.Path_("rest.zip")));
            // Reloaded from the file to show that the run wrote its state back.
            var saved = new TaskList(env.Context, env.Path_("Cleanup.tl"));
            Assert.StartsWith("Completed on ", saved.Status);
            // Both run flags are cleared once the list completes.
            Assert.False(saved.RunNow || saved.IsRunning);
            Assert.NotNull(saved.Schedule.dtmLastExecuted);
            // LastStatus is the result word, a colon, two spaces and then the message.
            Assert.Equal("Success:  Files Deleted", saved.Tasks[0].LastStatus);
            Assert.StartsWith("Success:  Compressed to ", saved.Tasks[1].LastStatus);

            string log = File.ReadAllText(env.LogFile);
            Assert.Contains("Starting TaskList...", log);
            // Log lines name the step as list / step.
            Assert.Contains("Cleanup / Delete temp", log);
            Assert.Contains("Deleting File [" + env.Path_("a.tmp") + "]", log);
            Assert.Contains("Adding File " + keep, log);
            Assert.Contains("TaskList Completed", log);
            Assert.False(agent.CheckTasks());
        }

        [Fact]
        public void DemandedSingleTaskRunsWithItsCustomTarget()
        {
            string src = env.Write("src.txt", "content");
            var list = new TaskList(env.Context) { Name = "One" };
            // If this first step ran it would delete src, which is checked below.
            list.Tasks.Add(new DeleteFiles { ID = 0, Name = "Never", Files = { src } });
            list.Tasks.Add(new CompressToZip { ID = 1, Name = "Zip", Files = { src }, TargetFilename = env.Path_("saved.zip") });
            env.Context.SaveTasklist(list);
            var stored = env.Context.Tasklists.Single();
            // Only the given step is demanded, and custom.zip overrides its target for this run.
            stored.DemandExecute(stored.Tasks[1], env.Path_("custom.zip"));

            var agent = new AgentContext() { WorkFolder = env.Folder, SaveKey = "Test-Key", Log = env.Context.Log };
            agent.Populate();
            Assert.True(agent.CheckTasks());
            agent.ExecuteDueTasks();

            Assert.True(File.Exists(env.Path_("custom.zip")));
            // The stored target is not written.
            Assert.False(File.Exists(env.Path_("saved.zip")));
            Assert.True(File.Exists(src));
            var saved = new TaskList(env.Context, env.Path_("One.tl"));
            var zip = (CompressToZip)saved.Tasks[1];
            // The override does not replace the saved TargetFilename, and CustomParameter is reset
            // to empty afterwards.
            Assert.Equal(env.Path_("saved.zip"), zip.TargetFilename);
            Assert.Equal("Success:  Compressed to " + env.Path_("custom.zip"), zip.LastStatus);
            Assert.False(zip.RunNow);
            Assert.Equal("", zip.CustomParameter);
            // The step that was not demanded keeps its initial status.
            Assert.Equal("Never Executed", saved.Tasks[0].LastStatus);
            Assert.Contains("One / Zip", File.ReadAllText(env.LogFile));
        }

        [Fact]
        public void StepNotFullyConfiguredFailsAndStopsTheList()
        {
            // DeleteFiles with no Files fails with the not-configured message.
            var bad = new DeleteFiles { ID = 0, Name = "Nothing to delete" };
            var r = env.Run(bad);
            Assert.Equal(TaskStatusEnum.Failed_Error, r.Status);
            Assert.Equal("Task not fully configured.", r.Message);

            string after = env.Write("after.tmp", "x");
            var list = new TaskList(env.Context) { Name = "Broken" };
            list.Tasks.Add(new DeleteFiles { ID = 0, Name = "Empty" });
            list.Tasks.Add(new DeleteFiles { ID = 1, Name = "Next", Files = { after } });
            env.Context.SaveTasklist(list);
            // Execute runs the stored list in this process, with no second agent.
            env.Context.Tasklists.Single().Execute();
            var saved = new TaskList(env.Context, env.Path_("Broken.tl"));
            // The list stops at the failed first step, so after.tmp is never deleted.
            Assert.StartsWith("Aborted due to task error - ", saved.Status);
            Assert.True(File.Exists(after));

            // Continue on fail lets the next step run.
            saved.Tasks[0].ContinueOnFail = true;
            // saved was read from the file. With ContinueOnFail set on the first step, the second
            // step runs and deletes after.tmp, and the list completes.
            saved.Execute();
            Assert.StartsWith("Completed on ", saved.Status);
            Assert.False(File.Exists(after));
        }
    }
}
