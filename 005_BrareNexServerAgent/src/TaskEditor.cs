/*
 * Implements a dialog for creating or editing one scheduled action task, such as a SQL backup, a
 * script run, a program launch, a download, an FTP upload, zipping, unzipping or file deletion.
 * The constructor registers every task type with its icon, its button on the "New" page and its
 * own tab, then loads the given task into the matching tab, or shows the type picker when no task
 * is passed. Each type has a Populate_ method that copies task properties into controls and an
 * Update_ method that validates the controls and builds a fresh task object. OK runs the Update_
 * method for the visible tab, stamps the shared name, timeout and on-error fields onto the result,
 * and stores it in DataObj. Cancel, or closing the window, hides the form and leaves DataObj as it
 * was.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Threading.Tasks;
using System.Windows.Forms;
using DevComponents.DotNetBar;
using BrareNex.Common;
using BrareNex.Common.Extensions;
using BrareNex.Libraries;
using BrareNex.SharedControls;
using BrareNex.SharedControls.Extensions;
using BrareNex.Tasks;
using BrareNex.Tasks.TaskWidgets;

namespace BrareNex.ServerAgent
{
    public partial class TaskEditor : Form
    {
        /// <summary>
        /// Holds the task passed to the constructor until OK succeeds, then a newly built task of
        /// the chosen type. On Cancel it keeps the original reference, or null for a new task.
        /// </summary>
        public IActionTask DataObj { get; set; } = null;
        /// <summary>
        /// Connection context handed to both SQL database selectors in InitPages. It is assigned
        /// before InitPages runs, so the selectors get a non-null value when the caller passes one.
        /// </summary>
        AgentContext Context = null;
        /// <summary>
        /// Stays true through InitializeComponent, InitPages and InitNew so the radio
        /// CheckedChanged handlers return early. It is cleared before OpenTask, so the handlers
        /// calls made while populating a task do update panel visibility.
        /// </summary>
        bool IsLoading = true;

        /// <summary>
        /// One entry per task type: Value1 is a prototype instance used only for type matching,
        /// Value2 its icon, Value3 its button on the New page and Value4 its tab.
        /// </summary>
        List<Object<IActionTask, Icon, ButtonItem, SuperTabItem>> TaskTypes = new List<Object<IActionTask, Icon, ButtonItem, SuperTabItem>>();

        public TaskEditor(AgentContext context, IActionTask Task)
        {
            // Controls must exist before Context is stored and the pages are initialised, because
            // InitPages calls Init on the designer-created selectors.
            InitializeComponent();

            this.Context = context;
            InitPages();
            InitNew();

            IsLoading = false;

            // Runs last, after TaskTypes is filled, because OpenTask looks the task's type up in
            // that list.
            OpenTask(Task);
        }

        private void InitPages()
        {
            dbsSqlB_Source.Init(Context);
            dbsSqlS_Target.Init(Context);

            // The item IDs 0, 1 and 2 are cast straight to and from ExecuteSql.SplitOnEnum in
            // Populate_ExecuteSql and Update_ExecuteSql, so their order must match that enum.
            cboSqlS_Method.Items.Add(0, "Whole Script", "Attempt to try and execute the whole script at once");
            cboSqlS_Method.Items.Add(1, "At every GO statement", "Break script into smaller scripts and perform execute at every GO statement");
            cboSqlS_Method.Items.Add(2, "Line-by-Line", "Execute the script line-by-line");
            // New Execute SQL tasks default to splitting the script at GO statements.
            cboSqlS_Method.SelectedIndex = 1;
        }

        private void InitNew()
        {
            //Add Task SQL Backup
            TaskType(new SqlBackup(), Properties.Resources.SqlBackup, biNewBackupSql, tbiSqlBackup);
            // Registration order sets the order of TaskTypes, which First() searches when matching
            // a type name or a tab name.
            TaskType(new ExecuteSql(), Properties.Resources.ExecuteSql, biNewExecuteSql, tbiExecuteSql);
            TaskType(new ExecuteFile(), Properties.Resources.ExecuteFile, biNewExecuteFile, tbiExecuteFile);
            TaskType(new DownloadFile(), Properties.Resources.DownloadFile, biNewDownloadFile, tbiDownloadFile);
            TaskType(new FtpUpload(), Properties.Resources.FtpUpload, biNewFtpUpload, tbiFtpUpload);
            TaskType(new CompressToZip(), Properties.Resources.CompressToZip, biNewCompressToZip, tbiCompressToZip);
            TaskType(new ExtractZip(), Properties.Resources.ExtractZip, biNewExtractZip, tbiExtractZip);
            TaskType(new DeleteFiles(), Properties.Resources.DeleteFiles, biNewDeleteFiles, tbiDeleteFiles);

            foreach (var Tsk in TaskTypes)
            {
                // Buttons on the New page get the 32-pixel image and tabs get the 24-pixel image
                // from the same icon.
                Tsk.Value3.Image = Tsk.Value2.GetImage(32);
                Tsk.Value4.Image = Tsk.Value2.GetImage(24);

                // Both the button and the tab carry the whole tuple in Tag, so NewTask_Click can
                // recover the matching tab from the clicked button alone.
                Tsk.Value3.Tag = Tsk;
                Tsk.Value4.Tag = Tsk;

                // Every type tab starts hidden. Only the tab for the chosen or loaded type is made
                // visible, so at most one type tab appears at a time.
                Tsk.Value4.Visible = false;
            }
        }

        /// <summary>
        /// Builds the tuple, appends it to TaskTypes and returns it. InitNew ignores the return
        /// value and relies on the list.
        /// </summary>
        private Object<IActionTask, Icon, ButtonItem, SuperTabItem> TaskType(IActionTask Item, Icon icn, ButtonItem bi, SuperTabItem tbi)
        {
            var T = new Object<IActionTask, Icon, ButtonItem, SuperTabItem>()
            {
                Value1 = Item,
                Value2 = icn,
                Value3 = bi,
                Value4 = tbi
            };
            TaskTypes.Add(T);
            return T;
        }

        private void NewTask_Click(object sender, EventArgs e)
        {
            // The sender is always one of the New-page ButtonItems, whose Tag was set to its tuple
            // in InitNew.
            var Item = (sender as ButtonItem).Tag as Object<IActionTask, Icon, ButtonItem, SuperTabItem>;
            Item.Value4.Visible = true;
            tabMain.SelectedTab = Item.Value4;
            // Hiding the New tab prevents switching to a second type. btnOk_Click takes the task
            // type from whichever tab is selected.
            tbiNew.Visible = false;

            // Moves focus to the name box only when it is still blank, since OK rejects an unnamed
            // task.
            if (txtTaskName.Text.IsEmpty())
            {
                txtTaskName.Focus();
            }
        }

        private void OpenTask(IActionTask Task)
        {
            // Stored before any checks, so cancelling an edit still returns the original task in
            // DataObj.
            DataObj = Task;
            
            if (Task == null)
            {
                tabMain.SelectedTab = tbiNew;
            }
            else
            {
                txtTaskName.Text = Task.Name;
                numTimeout.Value = Task.Timeout;
                radOnErrorContinue.Checked = Task.ContinueOnFail;
                // Both radios are set explicitly so exactly one reflects ContinueOnFail, whatever
                // the designer default was.
                radOnErrorBreak.Checked = !Task.ContinueOnFail;

                // Matches on TypeName, not on runtime type. First throws InvalidOperationException
                // if no registered prototype has that name.
                var TType = TaskTypes.First(f => f.Value1.TypeName == Task.TypeName);
                TType.Value4.Visible = true;
                tabMain.SelectedTab = TType.Value4;
                tbiNew.Visible = false;

                // The dispatch compares the prototype's exact type with ==, so only the eight
                // registered classes are handled. The cast on each branch assumes the loaded
                // task's runtime type matches the prototype found by TypeName.
                if (TType.Value1.GetType() == typeof(SqlBackup))
                {
                    Populate_SqlBackup((SqlBackup)Task);
                }
                else if (TType.Value1.GetType() == typeof(ExecuteSql))
                {
                    Populate_ExecuteSql((ExecuteSql)Task);
                }
                else if (TType.Value1.GetType() == typeof(ExecuteFile))
                {
                    ExecuteFile TaskItem = (ExecuteFile)Task;
                    txtRun_Program.Filename = TaskItem.Filename;
                    txtRun_Params.Text = TaskItem.Parameter;
                    chkRun_Wait.Checked = TaskItem.WaitUntilComplete;
                }
                else if (TType.Value1.GetType() == typeof(DownloadFile))
                {
                    Populate_DownloadFile((DownloadFile)Task);
                }
                else if (TType.Value1.GetType() == typeof(FtpUpload))
                {
                    Populate_FtpUpload((FtpUpload)Task);
                }
                else if (TType.Value1.GetType() == typeof(CompressToZip))
                {
                    Populate_CompressToZip((CompressToZip)Task);
                }
                else if (TType.Value1.GetType() == typeof(ExtractZip))
                {
                    Populate_ExtractZip((ExtractZip)Task);
                }
                else if (TType.Value1.GetType() == typeof(DeleteFiles))
                {
                    // Each stored path becomes one line of the multiline box.
                    txtDel_Files.Lines = ((DeleteFiles)Task).Files.ToArray();
                }
            }
        }

        private void Populate_SqlBackup(SqlBackup Task)
        {
            // The selector receives the connection name, the database name and the connection
            // object in one call.
            dbsSqlB_Source.Populate(Task.ConnectionName, Task.DatabaseName, Task.Connection);

            txtSqlB_To.Filename = Task.TargetFilename;
            txtSqlB_Quick.Filename = Task.QuickBackupFilename;

            // The two radios are set from the one enum value, so exactly one is checked for either
            // MethodEnum value.
            radSqlB_Smo.Checked = Task.Method == SqlBackup.MethodEnum.SmoObjects;
            radSqlB_Exec.Checked = Task.Method == SqlBackup.MethodEnum.ExecScript;
            chkSqlCompress.Checked = Task.Compress;
        }

        private SqlBackup Update_SqlBackup()
        {
            var SqlSrc = dbsSqlB_Source.GetValue();
            // Rejected only when all three parts are missing: a connection name, a database name,
            // or a non-empty connection object alone is enough to pass.
            if (SqlSrc.Value1.IsEmpty() && SqlSrc.Value2.IsEmpty() && (SqlSrc.Value3 == null || SqlSrc.Value3.IsEmpty))
            {
                throw new Exception("Invalid Database Connection");
            }
            else if (txtSqlB_To.Filename.IsEmpty())
            {
                throw new Exception("Invalid Target filename");
            }

            var NewTask = new SqlBackup()
            {
                ConnectionName = SqlSrc.Value1,
                DatabaseName = SqlSrc.Value2,
                Connection = SqlSrc.Value3,
                TargetFilename = txtSqlB_To.Filename,
                QuickBackupFilename = txtSqlB_Quick.Filename,
                Compress = chkSqlCompress.Checked
            };
            // Anything other than the SMO radio is saved as ExecScript.
            if (radSqlB_Smo.Checked) { NewTask.Method = SqlBackup.MethodEnum.SmoObjects; }
            else { NewTask.Method = SqlBackup.MethodEnum.ExecScript; }
            
            return NewTask;
        }

        private void Populate_ExecuteSql(ExecuteSql Task)
        {
            dbsSqlS_Target.Populate(Task.ConnectionName, Task.DatabaseName, Task.Connection);
            // The enum value is cast to the item ID registered in InitPages, so SplitOn 2 selects
            // "Line-by-Line".
            cboSqlS_Method.SelectItem((int)Task.SplitOn, false);
            chkSqlS_Transaction.Checked = Task.UseTransaction;
            // The file radio wins when a file is set or when both sources are blank. For example
            // SqlFile "" with SqlStatement "SELECT 1" gives file unchecked and statements checked,
            // while both blank gives file checked and statements unchecked.
            radSqlS_FromFile.Checked = (!Task.SqlFile.IsEmpty()) || Task.SqlStatement.IsEmpty();
            radSqlS_FromStatements.Checked = (!Task.SqlStatement.IsEmpty());
            txtSqlS_FromFile.Filename = Task.SqlFile;
            txtSqlS_Statements.Text = Task.SqlStatement;

            // Called directly so the statements box and the file selector match the radios just
            // set. The handler is only attached to radSqlS_FromFile.
            radSqlS_FromFile_CheckedChanged(null, null);
        }

        private ExecuteSql Update_ExecuteSql()
        {
            var SqlSrc = dbsSqlS_Target.GetValue();
            if (SqlSrc.Value1.IsEmpty() && SqlSrc.Value2.IsEmpty() && (SqlSrc.Value3 == null || SqlSrc.Value3.IsEmpty))
            {
                throw new Exception("Invalid Database Connection");
            }
            else if (radSqlS_FromStatements.Checked && txtSqlS_Statements.Text.IsEmpty())
            {
                throw new Exception("No SQL Statements to execute");
            }
            else if (radSqlS_FromFile.Checked && txtSqlS_FromFile.Filename.IsEmpty())
            {
                throw new Exception("No file specified to execute");
            }

            var NewTask = new ExecuteSql()
            {
                ConnectionName = SqlSrc.Value1,
                DatabaseName = SqlSrc.Value2,
                Connection = SqlSrc.Value3,
                SplitOn = (ExecuteSql.SplitOnEnum)cboSqlS_Method.SelectedItem.ID,
                UseTransaction = chkSqlS_Transaction.Checked,

                SqlStatement = "",
                SqlFile = "",
            };
            if (radSqlS_FromStatements.Checked)
            {
                NewTask.SqlStatement = txtSqlS_Statements.Text;
            }
            else
            {
                NewTask.SqlFile = txtSqlS_FromFile.Filename;
            }

            return NewTask;
        }

        private void Populate_DownloadFile(DownloadFile Task)
        {
            // Setting the three radios can fire radDown_From_Click several times. The explicit
            // call afterwards makes the final state of the FTP panel and the URL label definite.
            radDown_WebService.Checked = Task.Source == DownloadFile.SourceEnum.Web_Service;
            radDown_Ftp.Checked = Task.Source == DownloadFile.SourceEnum.Ftp_Server;
            radDown_Url.Checked = Task.Source == DownloadFile.SourceEnum.Web_Url;
            radDown_From_Click(null, null);

            txtDown_Url.Text = Task.Url;
            txtDown_FtpFile.Text = Task.FtpFilename;
            txtDown_Username.Text = Task.Username;
            txtDown_Password.Text = Task.Password;
            txtDown_SaveTo.Filename = Task.TargetFilename;
            chkDown_Ssl.Checked = Task.EnableSsl;
        }

        private DownloadFile Update_DownloadFile()
        {
            // The URL box is required for every source. For FTP it holds the server address,
            // because radDown_From_Click relabels it from the FTP radio's Tag.
            if (txtDown_Url.Text.IsEmpty() || txtDown_SaveTo.Filename.IsEmpty())
            {
                throw new Exception("One or more important fields are empty");
            }
            else if (radDown_Ftp.Checked && ((txtDown_Username.Text.IsEmpty() || txtDown_Password.Text.IsEmpty()) || txtDown_FtpFile.Text.IsEmpty()))
            {
                throw new Exception("One or more important fields are empty");
            }

            // Defaults to a plain web URL with blank credentials. EnableSsl is set only on the FTP
            // branch.
            var NewTask = new DownloadFile()
            {
                Source = DownloadFile.SourceEnum.Web_Url,
                Username = "",
                Password = "",
                FtpFilename = "",
            };

            if (radDown_Ftp.Checked)
            {
                NewTask.Source = DownloadFile.SourceEnum.Ftp_Server;
                NewTask.Username = txtDown_Username.Text;
                NewTask.Password = txtDown_Password.Text;
                NewTask.FtpFilename = txtDown_FtpFile.Text;
                NewTask.EnableSsl = chkDown_Ssl.Checked;
            }
            else if (radDown_WebService.Checked)
            {
                // A web service download keeps the blank credentials and uses only Url and
                // TargetFilename.
                NewTask.Source = DownloadFile.SourceEnum.Web_Service;
            }
            NewTask.Url = txtDown_Url.Text;
            NewTask.TargetFilename = txtDown_SaveTo.Filename;

            return NewTask;
        }

        private void Populate_FtpUpload(FtpUpload Task)
        {
            txtFtp_Server.Text = Task.Url;
            // The FTP directory box is stored in the task's TargetFilename property, and
            // Update_FtpUpload writes it back the same way.
            txtFtp_Folder.Text = Task.TargetFilename;
            txtFtp_Username.Text = Task.Username;
            txtFtp_Password.Text = Task.Password;
            txtFtp_Files.Lines = Task.Files.ToArray();
            chkFtp_SubFolders.Checked = Task.SearchSubFolders;
            chkFtp_IgnoreErrors.Checked = Task.IgnoreErrors;
            chkFtp_Passive.Checked = Task.PassiveMode;
            chkFtp_Ssl.Checked = Task.EnableSsl;
        }

        private FtpUpload Update_FtpUpload()
        {
            // Server, login and file list are required. The target directory may be blank.
            if (txtFtp_Server.Text.IsEmpty() || txtFtp_Username.Text.IsEmpty() || txtFtp_Password.Text.IsEmpty() || txtFtp_Files.Text.IsEmpty())
            {
                throw new Exception("One or more required fields have not been completed");
            }

            var NewTask = new FtpUpload()
            {
                Url = txtFtp_Server.Text,
                TargetFilename = txtFtp_Folder.Text,
                PassiveMode = chkFtp_Passive.Checked,
                Username = txtFtp_Username.Text,
                Password = txtFtp_Password.Text,
                Files = new List<string>(RemoveEmptyLines(txtFtp_Files.Lines)),
                SearchSubFolders = chkFtp_SubFolders.Checked,
                IgnoreErrors = chkFtp_IgnoreErrors.Checked,
                EnableSsl = chkFtp_Ssl.Checked
            };
            return NewTask;
        }

        private void Populate_CompressToZip(CompressToZip Task)
        {
            txtZip_ZipFile.Filename = Task.TargetFilename;
            txtZip_Password.Text = Task.Password;
            txtZip_Comment.Text = Task.Comments;
            txtZip_Files.Lines = Task.Files.ToArray();
            radZip_Overwrite.Checked = Task.OverwriteZip;
            // Overwrite and Add / Update are two views of the single OverwriteZip flag.
            radZip_Update.Checked = !Task.OverwriteZip;
        }

        private CompressToZip Update_CompressToZip()
        {
            if (txtZip_ZipFile.Filename.IsEmpty() || txtZip_Files.Text.IsEmpty())
            {
                throw new Exception("You must specify the source and target files");
            }

            // Password and comment are optional and saved as typed.
            return new CompressToZip()
            {
                TargetFilename = txtZip_ZipFile.Filename,
                Password = txtZip_Password.Text,
                Comments = txtZip_Comment.Text,
                OverwriteZip = radZip_Overwrite.Checked,
                Files = new List<string>(RemoveEmptyLines(txtZip_Files.Lines))
            };
        }

        private void Populate_ExtractZip(ExtractZip Task)
        {
            txtUnzip_ZipFile.Filename = Task.ZipFilename;
            txtUnzip_FileToExtract.Text = Task.FileToExtract;
            txtUnzip_Password.Text = Task.Password;
            txtUnzip_Target.Filename = Task.TargetFilename;
        }

        private ExtractZip Update_ExtractZip()
        {
            // Archive, entry name and target are required. The password may be blank.
            if (txtUnzip_ZipFile.Filename.IsEmpty() || txtUnzip_FileToExtract.Text.IsEmpty() || txtUnzip_Target.Filename.IsEmpty())
            {
                throw new Exception("You must specify all the file-related field values");
            }

            return new ExtractZip()
            {
                ZipFilename = txtUnzip_ZipFile.Filename,
                FileToExtract = txtUnzip_FileToExtract.Text,
                Password = txtUnzip_Password.Text,
                TargetFilename = txtUnzip_Target.Filename
            };
        }

        private void btnOk_Click(object sender, EventArgs e)
        {
            try
            {
                // With the type picker still showing, OK does nothing and the dialog stays open.
                if (tabMain.SelectedTab.Name == tbiNew.Name)
                {
                    return;
                }

                if (txtTaskName.Text.IsEmpty())
                {
                    throw new Exception("You must specify a name for the task");
                }

                IActionTask NewTask = null;
                //Update based on type
                var Typ = TaskTypes.First(f => f.Value4.Name == tabMain.SelectedTab.Name);
                if (Typ.Value1.GetType() == typeof(SqlBackup))
                {
                    NewTask = (IActionTask)Update_SqlBackup();
                }
                else if (Typ.Value1.GetType() == typeof(ExecuteSql))
                {
                    NewTask = (IActionTask)Update_ExecuteSql();
                }
                else if (Typ.Value1.GetType() == typeof(ExecuteFile))
                {
                    var TaskItem = new ExecuteFile();
                    // The program path must exist on the machine running this editor at the time
                    // OK is pressed.
                    if (txtRun_Program.Filename.IsEmpty() || !System.IO.File.Exists(txtRun_Program.Filename))
                    {
                        throw new Exception("Program file could not be found");
                    }

                    TaskItem.Filename = txtRun_Program.Filename;
                    TaskItem.Parameter = txtRun_Params.Text;
                    TaskItem.WaitUntilComplete = chkRun_Wait.Checked;
                    NewTask = TaskItem;
                }
                else if (Typ.Value1.GetType() == typeof(DownloadFile))
                {
                    NewTask = (IActionTask)Update_DownloadFile();
                }
                else if (Typ.Value1.GetType() == typeof(FtpUpload))
                {
                    NewTask = (IActionTask)Update_FtpUpload();
                }
                else if (Typ.Value1.GetType() == typeof(CompressToZip))
                {
                    NewTask = (IActionTask)Update_CompressToZip();
                }
                else if (Typ.Value1.GetType() == typeof(ExtractZip))
                {
                    NewTask = (IActionTask)Update_ExtractZip();
                }
                else if (Typ.Value1.GetType() == typeof(DeleteFiles))
                {
                    if (txtDel_Files.Text.IsEmpty())
                    {
                        throw new Exception("No files to delete");
                    }

                    NewTask = new DeleteFiles()
                    {
                        Files = new List<string>(RemoveEmptyLines(txtDel_Files.Lines))
                    };
                }

                // Shared fields are applied after the type-specific build, so every branch gets
                // the same name, timeout and error setting. The name is trimmed, for example "
                // Nightly  " becomes "Nightly".
                NewTask.Name = txtTaskName.Text.Trim();
                NewTask.Timeout = (int)numTimeout.Value;
                NewTask.ContinueOnFail = radOnErrorContinue.Checked;
                // A fresh task is always saved as not running.
                NewTask.IsRunning = false;
                // DataObj is replaced with a new object rather than changing the task that was
                // passed in.
                DataObj = NewTask;
                this.DialogResult = System.Windows.Forms.DialogResult.OK;
                // Hide keeps the form object alive, so DataObj can still be read afterwards.
                this.Hide();
            }
            catch (Exception ex)
            {
                // Every validation failure above is thrown as an Exception and ends up here, so
                // the message is shown and the dialog stays open for correction.
                ErrorBox.Show(ex, "Error Updating Task", this);
            }
        }

        private void radSqlS_FromFile_CheckedChanged(object sender, EventArgs e)
        {
            if (IsLoading)
            {
                return;
            }

            // The statements box and the file selector sit at the same position, and only the one
            // matching its radio is shown.
            txtSqlS_Statements.Visible = radSqlS_FromStatements.Checked;
            txtSqlS_FromFile.Visible = radSqlS_FromFile.Checked;
        }

        private void btnDel_Browse_Click(object sender, EventArgs e)
        {
            var fd = new OpenFileDialog()
            {
                Multiselect = true,
                Filter = "All Files|*.*",
                Title = "Select Files to Delete"
            };

            if (fd.ShowDialog() == System.Windows.Forms.DialogResult.OK)
            {
                // Existing blank lines are removed before the chosen files are appended. For
                // example the lines "a", "" plus a picked "b" become "a", "b".
                var Lines = new List<string>(RemoveEmptyLines(txtDel_Files.Lines));
                Lines.AddRange(fd.FileNames);

                txtDel_Files.Lines = Lines.ToArray();
            }
        }

        private void btnZip_Browse_Click(object sender, EventArgs e)
        {
            var fd = new OpenFileDialog()
            {
                Multiselect = true,
                Filter = "All Files|*.*",
                Title = "Select Files to Compress"
            };

            if (fd.ShowDialog() == System.Windows.Forms.DialogResult.OK)
            {
                var Lines = new List<string>(RemoveEmptyLines(txtZip_Files.Lines));
                Lines.AddRange(fd.FileNames);

                txtZip_Files.Lines = Lines.ToArray();
            }
        }

        private void radDown_From_Click(object sender, EventArgs e)
        {
            if (IsLoading)
            {
                return;
            }

            // The FTP credential panel is only visible for the FTP source.
            panDown_Ftp.Visible = radDown_Ftp.Checked;

            // Defaults to the URL radio, so the label reads "Download Url" unless FTP or web
            // service is checked. In those cases it takes "FTP Server" or "Web Service Uri" from
            // that radio's Tag.
            var radTemp = radDown_Url;
            if (radDown_Ftp.Checked)
            {
                radTemp = radDown_Ftp;
            }
            else if (radDown_WebService.Checked)
            {
                radTemp = radDown_WebService;
            }
            lblDown_Url.Text = radTemp.Tag.ToString();
        }

        private void btnFtp_Browse_Click(object sender, EventArgs e)
        {
            var fd = new OpenFileDialog()
            {
                Multiselect = true,
                Filter = "All Files|*.*",
                Title = "Select Files to Upload"
            };

            if (fd.ShowDialog() == System.Windows.Forms.DialogResult.OK)
            {
                // Same merge as the delete list: existing non-empty lines are kept, then the
                // picked files are appended in dialog order.
                var Lines = new List<string>(RemoveEmptyLines(txtFtp_Files.Lines));
                Lines.AddRange(fd.FileNames);

                txtFtp_Files.Lines = Lines.ToArray();
            }
        }

        private string[] RemoveEmptyLines(string[] Lines)
        {
            // Keeps every line that IsEmpty reports as non-empty, in order. For example "a", "",
            // "b" becomes "a", "b".
            return Lines.Where(item => !item.IsEmpty()).ToArray();
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            // Leaves DataObj unchanged, so the caller still sees the original task or null.
            this.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.Hide();
        }

        private void TaskEditor_FormClosing(object sender, FormClosingEventArgs e)
        {
            // A user close such as the title-bar X is cancelled and treated as Cancel, hiding the
            // form instead of disposing it. Closes for any other reason proceed normally.
            if (e.CloseReason == CloseReason.UserClosing)
            {
                e.Cancel = true;
                this.DialogResult = System.Windows.Forms.DialogResult.Cancel;
                this.Hide();
            }
        }
    }
}
