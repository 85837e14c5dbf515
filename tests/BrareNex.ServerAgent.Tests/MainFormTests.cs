/*
 * Drives the agent's main window through its click handlers and checks what each action leaves on
 * disk and in the window's context. Every test calls Show before any handler so the form's setup
 * has run, and all but the first also open an Agent. Dialogs a handler opens are filled through
 * Agent.Answer, which is given the action that opens the dialog and a callback that sets its
 * inputs and confirms it. Assertions often re-read saved files through a new TaskList or
 * AgentContext, so they check what was persisted and not only what the form holds in memory.
 */
using System;
using System.IO;
using File = System.IO.File;
using System.Linq;
using System.Windows.Forms;
using BrareNex.Libraries;
using BrareNex.SharedControls;
using BrareNex.Tasks;
using BrareNex.Tasks.TaskWidgets;
using DevComponents.DotNetBar;
using DevComponents.DotNetBar.Controls;
using Xunit;

namespace BrareNex.ServerAgent.Tests
{
    public class MainFormTests
    {
        [Fact]
        public void OpensOnAFreshFolderAndCreatesTheConfig()
        {
            // Deleting the config first makes the form start as on a fresh folder; File.Delete
            // does not throw when the file is already absent.
            File.Delete(Agent.ConfigFile);
            using (var f = new MainForm())
            {
                f.Show();
                Assert.True(File.Exists(Agent.ConfigFile));
                // The default work folder is a Tasks folder beside the config file: for a config
                // at D/C, the work folder is D/Tasks.
                Assert.Equal(Path.Combine(Path.GetDirectoryName(Agent.ConfigFile), "Tasks"), f.Context.WorkFolder);
                Assert.True(Directory.Exists(f.Context.WorkFolder));
                Assert.Empty(f.Context.Tasklists);
            }
            // Removes the config the form created so it does not carry over into other tests.
            File.Delete(Agent.ConfigFile);
        }

        [Fact]
        public void TaskListIsMadeWithItsScheduleRefusedWithoutNameAndDeleted()
        {
            using (var a = new Agent())
            using (var f = new MainForm())
            {
                f.Show();
                Agent.Answer<Form>(() => f.NewList_Click(null, null), d =>
                {
                    // The dialog's inputs are used by position: 0 is the name, 1 the interval
                    // combo box and 2 the time picker, so the casts below fail if that order
                    // changes.
                    var i = Agent.Inputs(d);
                    i[0].Text = "Nightly/Backup";
                    ((ComboBox)i[1]).SelectedItem = IntervalEnum.Tuesday;
                    ((DateTimePicker)i[2]).Value = new DateTime(2026, 12, 15, 2, 30, 0);
                    Agent.Ok(d);
                }, "Task List");
                // The name loses the characters a file name can't hold.
                Assert.True(File.Exists(Path.Combine(a.Work, "NightlyBackup.tl")));
                // The schedule text keeps only the weekday and the hour and minute of the picker
                // value, so the year, month and day set above do not appear.
                Assert.Equal("Tuesday @ 02:30", f.Context.Tasklists.Single().Schedule.ToString());

                // A name of a single space is refused like an empty one, and the refusal is read
                // back from a.Errors.
                Agent.Answer<Form>(() => f.EditList_Click(null, null), d => { Agent.Inputs(d)[0].Text = " "; Agent.Ok(d); }, "Task List");
                Assert.Contains("You must specify a name for the task list", a.Errors);

                // Deleting removes both the .tl file and the list's entry in the context, as the
                // two assertions check.
                f.DeleteList_Click(null, null);
                Assert.Empty(Directory.GetFiles(a.Work, "*.tl"));
                Assert.Empty(f.Context.Tasklists);
            }
        }

        /// <summary>
        /// Fills a TaskEditor as a user would: NewTask_Click is called with the biNewDeleteFiles
        /// item as sender, which chooses the kind of task, then the name and file boxes are set and
        /// btnOk_Click is invoked.
        /// </summary>
        static void NewDeleteTask(TaskEditor ed, string Name, string Files)
        {
            Agent.Call(ed, "NewTask_Click", Agent.Get<ButtonItem>(ed, "biNewDeleteFiles"), EventArgs.Empty);
            Agent.Get<PRTextbox>(ed, "txtTaskName").Text = Name;
            Agent.Get<PRTextbox>(ed, "txtDel_Files").Text = Files;
            Agent.Call(ed, "btnOk_Click", null, EventArgs.Empty);
        }

        [Fact]
        public void TasksAreAddedWithUniqueIdsEditedInPlaceAndRemoved()
        {
            using (var a = new Agent())
            using (var f = new MainForm())
            {
                f.Show();
                // The list is saved straight through the context, and ShowTasklists shows it by
                // name so the add, edit and remove handlers below act on it.
                f.Context.SaveTasklist(new TaskList(f.Context) { Name = "Files" });
                f.ShowTasklists("Files");
                Agent.Answer<TaskEditor>(() => f.AddTask_Click(null, null), ed => NewDeleteTask(ed, "First", "/tmp/a.tmp"));
                Agent.Answer<TaskEditor>(() => f.AddTask_Click(null, null), ed => NewDeleteTask(ed, "Second", "/tmp/b.tmp"));
                // Checks the main window is enabled again once the editor has closed.
                Assert.True(f.Enabled);
                // Reloading from Files.tl shows the tasks were saved, and their IDs run from 0 in
                // the order they were added, giving 0:First and 1:Second.
                var List = new TaskList(f.Context, Path.Combine(a.Work, "Files.tl"));
                Assert.Equal("", a.Errors);
                Assert.Equal(new[] { "0:First", "1:Second" }, List.Tasks.Select(t => t.ID + ":" + t.Name));

                // An empty name is refused and the dialog stays open until cancelled.
                Agent.Answer<TaskEditor>(() => f.AddTask_Click(null, null), ed =>
                {
                    // With an empty name btnOk_Click leaves the editor open, so the callback
                    // closes it itself by setting DialogResult to Cancel.
                    NewDeleteTask(ed, "", "/tmp/c.tmp");
                    Assert.True(ed.Visible);
                    ed.DialogResult = DialogResult.Cancel;
                });
                Assert.Contains("You must specify a name for the task", a.Errors);

                // EditTask_Click works on the selected row, so the editor opens with the first
                // task's name.
                Agent.Get<ListView>(f, "lvTasks").Items[0].Selected = true;
                Agent.Answer<TaskEditor>(() => f.EditTask_Click(null, null), ed =>
                {
                    Assert.Equal("First", Agent.Get<PRTextbox>(ed, "txtTaskName").Text);
                    Agent.Get<PRTextbox>(ed, "txtTaskName").Text = "Renamed";
                    Agent.Call(ed, "btnOk_Click", null, EventArgs.Empty);
                });
                // Removes the second row, Second; the reload below shows Renamed kept with ID 0
                // and its file pattern unchanged by the rename.
                Agent.Get<ListView>(f, "lvTasks").Items[1].Selected = true;
                f.RemoveTask_Click(null, null);
                List = new TaskList(f.Context, Path.Combine(a.Work, "Files.tl"));
                Assert.Equal(new[] { "0:Renamed" }, List.Tasks.Select(t => t.ID + ":" + t.Name));
                Assert.Equal("/tmp/a.tmp", ((DeleteFiles)List.Tasks[0]).Files.Single());
            }
        }

        [Fact]
        public void ListAndSingleTaskRunInTheWindowsProcess()
        {
            // With UseWindowsService false the run happens in this process, and the form's refresh
            // timer is what reports its progress.
            using (var a = new Agent(UseWindowsService: false))
            using (var f = new MainForm())
            {
                f.Show();
                string Tmp = Path.Combine(a.Work, "old.tmp");
                File.WriteAllText(Tmp, "x");
                var List = new TaskList(f.Context) { Name = "Clean" };
                // The pattern points into the work folder, so the run deletes old.tmp there.
                List.Tasks.Add(new DeleteFiles() { ID = 0, Name = "Temp files", Files = { Path.Combine(a.Work, "*.tmp") } });
                f.Context.SaveTasklist(List);
                f.ShowTasklists("Clean");

                // The run is not finished when RunList_Click returns; the test fires the refresh
                // timer by hand until the list's status starts with Completed on.
                f.RunList_Click(null, null);
                Agent.WaitFor(() => { f.RefreshTimer_Tick(null, null); return f.Context.Tasklists[0].Status.StartsWith("Completed on"); });
                Assert.False(File.Exists(Tmp));
                // The CSV log in the work folder records the completed list.
                Assert.Contains("TaskList Completed", File.ReadAllText(Path.Combine(a.Work, "PRAgent.log")));

                // Recreating the file gives the single-task run something to delete, and showing
                // the list again refreshes the rows before one is selected.
                File.WriteAllText(Tmp, "x");
                f.ShowTasklists("Clean");
                Agent.Get<ListView>(f, "lvTasks").Items[0].Selected = true;
                f.RunTask_Click(null, null);
                // Waits until the file is gone and the context is no longer busy executing.
                Agent.WaitFor(() => { f.RefreshTimer_Tick(null, null); return !File.Exists(Tmp) && !f.Context.BusyExecuting; });
                // One more tick after the wait makes the list view pick up the task's final
                // status.
                f.RefreshTimer_Tick(null, null);
                Assert.StartsWith("Success", f.Context.Tasklists[0].Tasks[0].StatusText());
                // Column 2 of the task's row shows the same status text as StatusText.
                Assert.StartsWith("Success", Agent.Get<ListView>(f, "lvTasks").Items[0].SubItems[2].Text);
            }
        }

        [Fact]
        public void SettingsAreSavedWithThePasswordEncryptedAndReadBack()
        {
            using (var a = new Agent(UseWindowsService: true))
            using (var f = new MainForm())
            {
                f.Show();
                // Inputs 3 to 7 are the log size, the Windows service check box, and the user
                // name, password and domain of the account the lists run as, in that order.
                Agent.Answer<Form>(() => f.Settings_Click(null, null), d =>
                {
                    var i = Agent.Inputs(d);
                    ((NumericUpDown)i[3]).Value = 300;
                    ((CheckBox)i[4]).Checked = false;
                    i[5].Text = "agent";
                    i[6].Text = "S3cret!";
                    i[7].Text = "CORP";
                    Agent.Ok(d);
                }, "Settings");
                // The config file does not hold the password as plain text.
                Assert.DoesNotContain("S3cret!", File.ReadAllText(Agent.ConfigFile));
                // A new AgentContext reads the config from disk, so each assertion checks the
                // saved value, including the unchecked service box and the password read back in
                // plain form.
                var Ctx = new AgentContext();
                Assert.Equal(a.Work, Ctx.WorkFolder);
                Assert.Equal(300, Ctx.Log.MaxFileSize);
                Assert.False(Ctx.UseWindowsService);
                Assert.Equal("S3cret!", Ctx.ImpPassword);
                // The task lists run with the credential the config names.
                Assert.Equal("agent|S3cret!|CORP", $"{Ctx.Impersonation.UserName}|{Ctx.Impersonation.Password}|{Ctx.Impersonation.Domain}");
            }
        }

        [Fact]
        public void NamedServerIsAddedAndItsDatabasesPickedInTheSqlPage()
        {
            using (var a = new Agent())
            using (var Sql = new BrareNex.Tasks.Tests.SqlStandIn(a.Work))
            using (var f = new MainForm())
            {
                f.Show();
                // Queries Sales once before the dialogs open; the database list checked later must
                // contain Sales.
                Sql.Scalar("Sales", "SELECT 1");
                Agent.Answer<Form>(() => f.Servers_Click(null, null), d =>
                {
                    // Three dialogs nest here: the innermost Answer clicks the button inside input
                    // 1 of SQL Servers and names the new server Local, and the outer one answers
                    // the dbConnectionBuilder that then opens with a connection to master on the
                    // local server.
                    Agent.Answer<dbConnectionBuilder>(() =>
                        Agent.Answer<Form>(() => ((Button)Agent.Inputs(d)[1].Controls[0]).PerformClick(), n => { Agent.Inputs(n)[0].Text = "Local"; Agent.Ok(n); }, "New Server"),
                        b => { b.Connection = new dbConnectionBase(DataSourceTypeEnum.SqlServer, Sql.ConnectionString("master")); b.DialogResult = DialogResult.OK; });
                    Agent.Ok(d);
                }, "SQL Servers");
                // Confirming the server list writes Servers.dcl into the work folder.
                Assert.True(File.Exists(Path.Combine(a.Work, "Servers.dcl")));

                // A new AgentContext is passed, so the editor sees the server as saved in
                // Servers.dcl; null as the task gives an editor for a new task.
                using (var ed = new TaskEditor(new AgentContext(), null))
                {
                    ed.Show();
                    Agent.Call(ed, "NewTask_Click", Agent.Get<ButtonItem>(ed, "biNewExecuteSql"), EventArgs.Empty);
                    var Sel = Agent.Get<Controls.SqlDatabaseSelector>(ed, "dbsSqlS_Target");
                    var Server = Agent.Get<ComboBox>(Sel, "cboServer");
                    Server.SelectedItem = "Local";
                    // Setting SelectedItem in code does not raise SelectionChangeCommitted, so the
                    // handler is called directly to load the database list.
                    Agent.Call(Sel, "cboServer_SelectionChangeCommitted", null, EventArgs.Empty);
                    var Databases = Agent.Get<ComboBox>(Sel, "cboDatabase");
                    Assert.Contains("Sales", Databases.Items.Cast<string>());
                    Databases.Text = "Sales";
                    Agent.Get<PRTextbox>(ed, "txtTaskName").Text = "Totals";
                    Agent.Get<CheckBoxX>(ed, "radSqlS_FromStatements").Checked = true;
                    Agent.Get<PRTextbox>(ed, "txtSqlS_Statements").Text = "SELECT 1";
                    Agent.Call(ed, "btnOk_Click", null, EventArgs.Empty);
                    // DataObj holds the task btnOk_Click built; it stores the server's name,
                    // Local, not its connection string.
                    var Task = (ExecuteSql)ed.DataObj;
                    Assert.Equal("Local|Sales", Task.ConnectionName + "|" + Task.DatabaseName);
                }
            }
        }
    }
}
