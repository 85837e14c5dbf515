/*
 * Shows the task lists held by the agent context in one list view and the tasks of the selected
 * list in another, and lets the user create, edit, delete and run them through small dialogs built
 * in code by ShowDialog. Each edit writes through Context.SaveTasklist and then calls
 * ShowTasklists, which rebuilds both views from Context.Tasklists while keeping the selection by
 * list name and task ID. A timer tick every three seconds re-reads the lists and, when the Windows
 * service is not in use and CheckTasks reports due work, starts ExecuteDueTasks on a background
 * thread. While Context.BusyExecuting is set, ticks neither re-read nor start another run.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using BrareNex.Common;
using BrareNex.Common.Extensions;
using BrareNex.Libraries;
using BrareNex.SharedControls;
using BrareNex.Tasks;

namespace BrareNex.ServerAgent
{
    /// <summary>
    /// The agent's main window: lists the task lists of the work folder and their tasks, edits
    /// them, asks for runs, and runs due tasks itself when the Windows service is not used.
    /// </summary>
    public partial class MainForm : Form
    {
        /// <summary>
        /// Holds the work folder, settings, task lists and connections that the handlers here read
        /// and write. It is created once, in the constructor.
        /// </summary>
        public AgentContext Context { get; private set; }

        public MainForm()
        {
            InitializeComponent();
            // Each type name is both the resource key of its icon and the image key that ShowTasks
            // passes as Task.TypeName, so a row shows an icon only when its TypeName matches one
            // of these keys.
            foreach (var Typ in new[] { "SqlBackup", "ExecuteSql", "ExecuteFile", "DownloadFile", "FtpUpload", "CompressToZip", "ExtractZip", "DeleteFiles" })
                imgTypes.Images.Add(Typ, (System.Drawing.Icon)Properties.Resources.ResourceManager.GetObject(Typ));

            // The context must exist before ShowTasklists, which reads Context.Tasklists.
            Context = new AgentContext();
            ShowTasklists();
        }

        /// <summary>
        /// Both selections read the row's Tag, which ShowTasklists and ShowTasks set to the
        /// TaskList or IActionTask object, and they are null when nothing is selected.
        /// </summary>
        public TaskList SelectedList => lvLists.SelectedItems.Count == 0 ? null : (TaskList)lvLists.SelectedItems[0].Tag;
        public IActionTask SelectedTask => lvTasks.SelectedItems.Count == 0 ? null : (IActionTask)lvTasks.SelectedItems[0].Tag;

        /// <summary>
        /// Shows Context.Tasklists again, keeping the selection by name. The lists are new objects
        /// after every ListTasklists, so the rows are rebuilt from them.
        /// </summary>
        public void ShowTasklists(string SelectName = null)
        {
            // With no name given, the list selected now is kept; it is read before the rows are
            // cleared, because clearing drops the selection.
            SelectName = SelectName ?? SelectedList?.Name;
            // The task is kept by ID rather than by object, because the rows are rebuilt; task 3
            // stays selected if the list still holds a task with ID 3.
            string TaskID = SelectedTask?.ID.ToString();
            lvLists.BeginUpdate();
            lvLists.Items.Clear();
            foreach (var List in Context.Tasklists)
            {
                var Item = lvLists.Items.Add(new ListViewItem(new[] { List.Name, List.Schedule.ToString(), List.Status,
                    List.dtmStatusChange.ToString("yyyy-MM-dd HH:mm", "") }) { Tag = List });
                Item.Selected = List.Name == SelectName;
            }
            lvLists.EndUpdate();
            // This runs after the loop because clearing and selecting rows raises
            // SelectedIndexChanged, which calls ShowTasks with no ID; this call rebuilds the tasks
            // again with TaskID selected.
            ShowTasks(TaskID);
        }

        private void ShowTasks(string SelectID = null)
        {
            lvTasks.BeginUpdate();
            lvTasks.Items.Clear();
            if (SelectedList != null)
            {
                foreach (var Task in SelectedList.Tasks)
                {
                    // The second constructor argument is the image key, so the icon is looked up
                    // in imgTypes by TypeName.
                    var Item = lvTasks.Items.Add(new ListViewItem(new[] { Task.Name, Task.TypeName, Task.StatusText() }, Task.TypeName) { Tag = Task });
                    // IDs are compared as strings, so a null SelectID matches no task and nothing
                    // is selected.
                    Item.Selected = Task.ID.ToString() == SelectID;
                }
            }
            lvTasks.EndUpdate();
        }

        /// <summary>
        /// Re-reads the work folder, where the service writes the status of running lists, and,
        /// when the service is not used, runs what is due in this process.
        /// </summary>
        public void RefreshTimer_Tick(object sender, EventArgs e)
        {
            // During a run the tick skips the re-read and the start of work, but it still updates
            // the label and redraws.
            if (!Context.BusyExecuting)
            {
                // A list the service is writing just now is read on a later tick.
                try { Context.ListTasklists(); } catch (IOException) { return; }
                // This is reached only when the re-read worked; an IOException returns first and
                // leaves the label and rows as they were until a later tick.
                if (!Context.UseWindowsService && Context.CheckTasks())
                {
                    // The flag is set on this thread before the thread starts, so the next tick
                    // sees it even if the thread has not begun. The run goes on a background
                    // thread so the window keeps responding, and that thread does not keep the
                    // process alive once the window closes.
                    Context.BusyExecuting = true;
                    new Thread(() => Context.ExecuteDueTasks()) { IsBackground = true }.Start();
                }
            }
            lblStatus.Text = Context.BusyExecuting ? "Executing tasks..." : (Context.UseWindowsService ? "Tasks run by the service" : "Idle");
            // The view is redrawn on every tick, so the selections are restored from names and IDs
            // each time.
            ShowTasklists();
        }

        /// <summary>
        /// A new list selection clears the task selection, because no ID is passed.
        /// </summary>
        private void lvLists_SelectedIndexChanged(object sender, EventArgs e) => ShowTasks();

        /// <summary>
        /// A new list goes through the same editor as an existing one and is saved only on OK.
        /// </summary>
        public void NewList_Click(object sender, EventArgs e) => EditList(new TaskList(Context));

        public void EditList_Click(object sender, EventArgs e)
        {
            if (SelectedList != null) EditList(SelectedList);
        }

        private void EditList(TaskList List)
        {
            var txtName = new TextBox() { Text = List.Name, Width = 250 };
            var cboInterval = new ComboBox() { DropDownStyle = ComboBoxStyle.DropDownList, Width = 250 };
            // Every IntervalEnum value is offered as a boxed enum, which is cast back when the
            // list is saved.
            cboInterval.Items.AddRange(Enum.GetValues(typeof(IntervalEnum)).Cast<object>().ToArray());
            cboInterval.SelectedItem = List.Schedule.Interval;
            var dtmStart = new DateTimePicker() { Format = DateTimePickerFormat.Custom, CustomFormat = "yyyy-MM-dd HH:mm", Value = List.Schedule.dtmStartOn, Width = 250 };
            // On Cancel the list is left untouched.
            if (ShowDialog("Task List", ("Name", txtName), ("Interval", cboInterval), ("Start On", dtmStart)) != DialogResult.OK) return;
            try
            {
                // A blank name is thrown so that the catch shows it and nothing is saved; no field
                // has been assigned yet at this point.
                if (txtName.Text.IsEmpty()) throw new Exception("You must specify a name for the task list");
                List.Name = txtName.Text.Trim();
                List.Schedule.Interval = (IntervalEnum)cboInterval.SelectedItem;
                List.Schedule.dtmStartOn = dtmStart.Value;
                Context.SaveTasklist(List);
                // The list is reselected by the name just saved, which may differ from the old
                // one.
                ShowTasklists(List.Name);
            }
            catch (Exception ex)
            {
                ErrorBox.Show(ex, "Error Saving Task List", this);
            }
        }

        public void DeleteList_Click(object sender, EventArgs e)
        {
            if (SelectedList == null) return;
            // Removal works by deleting the list's file and then re-reading the folder, so the
            // list drops out of Context.Tasklists.
            System.IO.File.Delete(SelectedList.Filename);
            Context.ListTasklists();
            ShowTasklists();
        }

        /// <summary>
        /// With no list selected, nothing happens.
        /// </summary>
        public void RunList_Click(object sender, EventArgs e) => SelectedList?.DemandExecute();

        public void AddTask_Click(object sender, EventArgs e) => EditTask(null);

        public void EditTask_Click(object sender, EventArgs e)
        {
            if (SelectedTask != null) EditTask(SelectedTask);
        }

        /// <summary>
        /// The editor hands back a new object with ID -1, so a new task gets the next free ID of
        /// its list and an edited one keeps its ID, place and last run.
        /// </summary>
        private void EditTask(IActionTask Task)
        {
            var List = SelectedList;
            // A task always belongs to the selected list, so with no list selected neither Add
            // Task nor Edit Task opens the editor.
            if (List == null) return;
            using (var Editor = new TaskEditor(Context, Task))
            {
                // OK hands back a new object and Cancel the one given; the result itself is not
                // read, as Mono turns the editor's hide-on-OK into no result.
                Editor.ShowDialog(this);
                // Mono leaves this window disabled after a dialog that cancels its closing and hides.
                Enabled = true;
                var NewTask = Editor.DataObj;
                if (NewTask == null || NewTask == Task) return;
                if (Task == null)
                {
                    // New IDs are one past the highest, not the count: with IDs 0, 1 and 4 the new
                    // task gets 5, not 2. An empty list starts at 0.
                    NewTask.ID = List.Tasks.Count == 0 ? 0 : List.Tasks.Max(f => f.ID) + 1;
                    List.Tasks.Add(NewTask);
                }
                else
                {
                    NewTask.ID = Task.ID;
                    NewTask.LastStatus = Task.LastStatus;
                    NewTask.dtmLastExecuted = Task.dtmLastExecuted;
                    NewTask.dtmLastStatus = Task.dtmLastStatus;
                    // The new task is put at the old object's index, so its place in the list and
                    // in lvTasks stays the same.
                    List.Tasks[List.Tasks.IndexOf(Task)] = NewTask;
                }
            }
            // Saving and redrawing happen only when a task was added or replaced, because the
            // early return skips them.
            Context.SaveTasklist(List);
            ShowTasklists(List.Name);
        }

        public void RemoveTask_Click(object sender, EventArgs e)
        {
            var List = SelectedList;
            if (List == null || SelectedTask == null) return;
            // Removal is by object reference; this works because the row's Tag is the very object
            // held in List.Tasks.
            List.Tasks.Remove(SelectedTask);
            Context.SaveTasklist(List);
            ShowTasklists(List.Name);
        }

        public void RunTask_Click(object sender, EventArgs e)
        {
            if (SelectedTask != null) SelectedList.DemandExecute(SelectedTask);
        }

        /// <summary>Runs the task now with its target file replaced by the one picked.</summary>
        public void RunTaskToFile_Click(object sender, EventArgs e)
        {
            if (SelectedTask == null) return;
            using (var fd = new SaveFileDialog() { Title = "Run Task to File", Filter = "All Files|*.*" })
            {
                // The picked path goes to DemandExecute along with the task; this method saves
                // nothing to the list.
                if (fd.ShowDialog(this) == DialogResult.OK) SelectedList.DemandExecute(SelectedTask, fd.FileName);
            }
        }

        public void Settings_Click(object sender, EventArgs e)
        {
            var txtFolder = new TextBox() { Text = Context.WorkFolder, Width = 300 };
            var cboTarget = new ComboBox() { DropDownStyle = ComboBoxStyle.DropDownList, Width = 300 };
            cboTarget.Items.AddRange(Enum.GetValues(typeof(LogWriter.LogTargetEnum)).Cast<object>().ToArray());
            cboTarget.SelectedItem = Context.Log.LogTarget;
            var txtLogFile = new TextBox() { Text = Context.Log.LogFilename, Width = 300 };
            // Maximum is int.MaxValue, so the cast back to int on save cannot overflow.
            var numLogSize = new NumericUpDown() { Maximum = int.MaxValue, Value = Context.Log.MaxFileSize, Width = 100 };
            var chkService = new CheckBox() { Text = "Tasks are run by the Windows service", Checked = Context.UseWindowsService, AutoSize = true };
            var txtUser = new TextBox() { Text = Context.ImpUsername, Width = 300 };
            var txtPassword = new TextBox() { Text = Context.ImpPassword, UseSystemPasswordChar = true, Width = 300 };
            var txtDomain = new TextBox() { Text = Context.ImpDomain, Width = 300 };
            // The empty label puts the checkbox alone in its row.
            if (ShowDialog("Settings", ("Work Folder", txtFolder), ("Log Target", cboTarget), ("Log File", txtLogFile), ("Max Log Size (KB)", numLogSize),
                ("", chkService), ("Run as User", txtUser), ("Password", txtPassword), ("Domain", txtDomain)) != DialogResult.OK) return;
            try
            {
                // The folder is created before anything is assigned, so a path that cannot be
                // created throws into the catch and leaves every setting unchanged.
                Directory.CreateDirectory(txtFolder.Text);
                Context.WorkFolder = txtFolder.Text;
                Context.Log.LogTarget = (LogWriter.LogTargetEnum)cboTarget.SelectedItem;
                Context.Log.LogFilename = txtLogFile.Text;
                Context.Log.MaxFileSize = (int)numLogSize.Value;
                Context.UseWindowsService = chkService.Checked;
                Context.ImpUsername = txtUser.Text;
                Context.ImpPassword = txtPassword.Text;
                Context.ImpDomain = txtDomain.Text;
                Context.SaveConfig();
                // Populate runs after SaveConfig, once the new settings are in place, and before
                // the rows are redrawn.
                Context.Populate();
                ShowTasklists();
            }
            catch (Exception ex)
            {
                ErrorBox.Show(ex, "Error Saving Settings", this);
            }
        }

        /// <summary>
        /// The named SQL servers that the SQL tasks pick by name; each is built with the shared
        /// connection builder and saved to the work folder's Servers.dcl.
        /// </summary>
        public void Servers_Click(object sender, EventArgs e)
        {
            var lstServers = new ListBox() { Width = 300, Height = 150 };
            // Fill rebuilds the box from the connection names. It runs after each add or remove;
            // an edit keeps the name, so no refill is needed.
            Action Fill = () => { lstServers.Items.Clear(); lstServers.Items.AddRange(Context.DataConnections.Names().ToArray()); };
            Fill();
            var btnAdd = new Button() { Text = "Add..." };
            var btnEdit = new Button() { Text = "Edit..." };
            var btnRemove = new Button() { Text = "Remove" };
            btnAdd.Click += (s, a) =>
            {
                var txtName = new TextBox() { Width = 250 };
                // Cancel or an empty name stops before the connection builder opens.
                if (ShowDialog("New Server", ("Name", txtName)) != DialogResult.OK || txtName.Text.IsEmpty()) return;
                var cn = dbConnectionBuilder.Show_Build(new dbConnectionBase(DataSourceTypeEnum.SqlServer), false, true, this);
                // Nothing is stored when the builder returns null.
                if (cn != null) { Context.DataConnections.Set(txtName.Text.Trim(), cn); Fill(); }
            };
            btnEdit.Click += (s, a) =>
            {
                if (lstServers.SelectedItem == null) return;
                var Name = lstServers.SelectedItem.ToString();
                var cn = dbConnectionBuilder.Show_Build(Context.DataConnections.Get(Name), false, true, this);
                if (cn != null) Context.DataConnections.Set(Name, cn);
            };
            btnRemove.Click += (s, a) =>
            {
                if (lstServers.SelectedItem != null) { Context.DataConnections.Remove(lstServers.SelectedItem.ToString()); Fill(); }
            };
            var pnlButtons = new FlowLayoutPanel() { AutoSize = true };
            pnlButtons.Controls.AddRange(new Control[] { btnAdd, btnEdit, btnRemove });
            // Add, Edit and Remove change Context.DataConnections at once. OK writes them with
            // SaveConnections, while Cancel calls ListConnections instead of saving.
            if (ShowDialog("SQL Servers", ("Servers", lstServers), ("", pnlButtons)) == DialogResult.OK)
                Context.SaveConnections();
            else
                Context.ListConnections();
        }

        /// <summary>A plain dialog of labelled rows with OK and Cancel.</summary>
        private DialogResult ShowDialog(string Title, params (string Label, Control Input)[] Rows)
        {
            // Two columns make each label and its input one row, because controls fill a
            // TableLayoutPanel left to right.
            var tbl = new TableLayoutPanel() { ColumnCount = 2, AutoSize = true, Dock = DockStyle.Fill, Padding = new Padding(8) };
            foreach (var Row in Rows)
            {
                tbl.Controls.Add(new Label() { Text = Row.Label, AutoSize = true, Anchor = AnchorStyles.Left });
                tbl.Controls.Add(Row.Input);
            }
            // A button with a DialogResult closes the modal form with that result, and
            // AcceptButton and CancelButton map Enter and Esc to these two buttons.
            var btnOk = new Button() { Text = "OK", DialogResult = DialogResult.OK };
            var btnCancel = new Button() { Text = "Cancel", DialogResult = DialogResult.Cancel };
            var pnl = new FlowLayoutPanel() { FlowDirection = FlowDirection.RightToLeft, Dock = DockStyle.Bottom, AutoSize = true };
            // In a right-to-left flow Cancel sits rightmost, with OK to its left.
            pnl.Controls.AddRange(new Control[] { btnCancel, btnOk });
            using (var dlg = new Form() { Text = Title, AutoSize = true, AutoSizeMode = AutoSizeMode.GrowAndShrink, FormBorderStyle = FormBorderStyle.FixedDialog,
                MinimizeBox = false, MaximizeBox = false, StartPosition = FormStartPosition.CenterParent, AcceptButton = btnOk, CancelButton = btnCancel })
            {
                dlg.Controls.Add(tbl);
                dlg.Controls.Add(pnl);
                return dlg.ShowDialog(this);
            }
        }
    }
}
