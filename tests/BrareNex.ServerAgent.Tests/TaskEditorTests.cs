/*
 * Checks TaskEditor against eight task kinds: each task is opened in its page and confirmed with
 * btnOk_Click, and the editor's DataObj must be a new object whose settings text equals the
 * original's. Settings builds that text by reflection; since && binds tighter than ||, it keeps
 * writable properties not declared on ActionWidget, except Connection, plus Name, Timeout and
 * ContinueOnFail wherever declared, sorted by name with string lists joined by semicolons. The
 * second test opens tasks that lack required fields and expects the page to refuse them, keep the
 * same object in DataObj and put its message in a.Errors.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using BrareNex.Libraries;
using BrareNex.Tasks;
using BrareNex.Tasks.TaskWidgets;
using Xunit;

namespace BrareNex.ServerAgent.Tests
{
    public class TaskEditorTests
    {
        /// <summary>The settings of a task that its page edits, as text.</summary>
        static string Settings(IActionTask Task) => string.Join("\n", Task.GetType().GetProperties()
            .Where(p => p.DeclaringType != typeof(BrareNex.ActionWidgets.ActionWidget) && p.CanWrite && p.Name != "Connection" || p.Name == "Name" || p.Name == "Timeout" || p.Name == "ContinueOnFail")
            .OrderBy(p => p.Name)
            .Select(p => p.Name + "=" + (p.GetValue(Task) is IEnumerable<string> l ? string.Join(";", l) : p.GetValue(Task))));

        [Fact]
        public void EveryTaskTypeOpensInItsPageAndComesBackUnchanged()
        {
            using (var a = new Agent())
            using (var Sql = new BrareNex.Tasks.Tests.SqlStandIn(a.Work))
            {
                var Ctx = new AgentContext();
                // The SQL pages list the named server's databases when they open, so the server runs.
                Ctx.DataConnections.Set("Local", new dbConnectionBase(DataSourceTypeEnum.SqlServer, Sql.ConnectionString("master")));
                // Fields are set to distinct values, so a field a page drops or mixes up shows in
                // the comparison.
                var Tasks = new IActionTask[]
                {
                    new SqlBackup() { ConnectionName = "Local", DatabaseName = "Sales", TargetFilename = "/b/[yyyy].bak", QuickBackupFilename = "/b/q.bak", Method = BrareNex.ActionWidgets.SqlBackup.MethodEnum.ExecScript, Compress = true },
                    new ExecuteSql() { ConnectionName = "Local", DatabaseName = "Sales", SqlStatement = "DELETE FROM Log", SqlFile = "", SplitOn = BrareNex.ActionWidgets.ExecuteSql.SplitOnEnum.Lines, UseTransaction = true },
                    new ExecuteFile() { Filename = "/bin/sh", Parameter = "-c true", WaitUntilComplete = true },
                    new DownloadFile() { Source = BrareNex.ActionWidgets.DownloadFile.SourceEnum.Ftp_Server, Url = "ftp://127.0.0.1", FtpFilename = "/a.txt", Username = "u", Password = "p", TargetFilename = "/d/[dd].txt", EnableSsl = true },
                    new FtpUpload() { Url = "ftp://127.0.0.1", TargetFilename = "/in", Username = "u", Password = "p", Files = { "/d/*.txt", "/e/f.csv" }, SearchSubFolders = true, IgnoreErrors = true, PassiveMode = true, EnableSsl = true },
                    new CompressToZip() { TargetFilename = "/z/[MMM].zip", Password = "pw", Comments = "c", Files = { "/d/*.txt" }, OverwriteZip = false },
                    new ExtractZip() { ZipFilename = "/z/a.zip", FileToExtract = "a.txt", Password = "pw", TargetFilename = "/d/a.txt" },
                    new DeleteFiles() { Files = { "/d/*.tmp", "/e/x.log" } },
                };
                foreach (var Task in Tasks)
                {
                    // The common fields are set in the loop, e.g. the ExecuteFile task is named
                    // Job plus its TypeName, with a timeout of 90.
                    Task.Name = "Job " + Task.TypeName;
                    Task.Timeout = 90;
                    Task.ContinueOnFail = true;
                    using (var ed = new TaskEditor(Ctx, Task))
                    {
                        ed.Show();
                        Agent.Call(ed, "btnOk_Click", null, EventArgs.Empty);
                        // A new object in DataObj shows the page built a task from its controls,
                        // and Settings then compares every edited field as text.
                        Assert.NotSame(Task, ed.DataObj);
                        Assert.Equal(Settings(Task), Settings(ed.DataObj));
                    }
                }
                // Errors from all eight pages collect in a.Errors, so any message from any page
                // fails here.
                Assert.Equal("", a.Errors);
            }
        }

        [Fact]
        public void IncompletePagesAreRefusedWithTheirMessage()
        {
            using (var a = new Agent())
            {
                var Ctx = new AgentContext();
                // Each task lacks something its page needs: a program that does not exist, an
                // extract with only the zip name, and a backup without a connection.
                foreach (var Task in new IActionTask[] { new ExecuteFile() { Filename = "/no/such/program" }, new ExtractZip() { ZipFilename = "/z/a.zip" }, new SqlBackup() { TargetFilename = "/b/a.bak" } })
                {
                    Task.Name = "Incomplete";
                    using (var ed = new TaskEditor(Ctx, Task))
                    {
                        ed.Show();
                        Agent.Call(ed, "btnOk_Click", null, EventArgs.Empty);
                        // A refused page leaves DataObj as the task passed in.
                        Assert.Same(Task, ed.DataObj);
                    }
                }
                // Each of the three messages is matched as a substring of the collected errors.
                Assert.Contains("Program file could not be found", a.Errors);
                Assert.Contains("You must specify all the file-related field values", a.Errors);
                Assert.Contains("Invalid Database Connection", a.Errors);
            }
        }
    }
}
