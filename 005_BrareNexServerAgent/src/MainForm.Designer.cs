namespace BrareNex.ServerAgent
{
    partial class MainForm
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.tsMain = new System.Windows.Forms.ToolStrip();
            this.splMain = new System.Windows.Forms.SplitContainer();
            this.lvLists = new System.Windows.Forms.ListView();
            this.lvTasks = new System.Windows.Forms.ListView();
            this.imgTypes = new System.Windows.Forms.ImageList(this.components);
            this.ssMain = new System.Windows.Forms.StatusStrip();
            this.lblStatus = new System.Windows.Forms.ToolStripStatusLabel();
            this.tmrRefresh = new System.Windows.Forms.Timer(this.components);
            this.splMain.Panel1.SuspendLayout();
            this.splMain.Panel2.SuspendLayout();
            this.splMain.SuspendLayout();
            this.SuspendLayout();
            //
            // tsMain
            //
            this.tsMain.Items.Add("New List", null, this.NewList_Click);
            this.tsMain.Items.Add("Edit List", null, this.EditList_Click);
            this.tsMain.Items.Add("Delete List", null, this.DeleteList_Click);
            this.tsMain.Items.Add("Run List Now", null, this.RunList_Click);
            this.tsMain.Items.Add(new System.Windows.Forms.ToolStripSeparator());
            this.tsMain.Items.Add("Add Task", null, this.AddTask_Click);
            this.tsMain.Items.Add("Edit Task", null, this.EditTask_Click);
            this.tsMain.Items.Add("Remove Task", null, this.RemoveTask_Click);
            this.tsMain.Items.Add("Run Task Now", null, this.RunTask_Click);
            this.tsMain.Items.Add("Run Task to File...", null, this.RunTaskToFile_Click);
            this.tsMain.Items.Add(new System.Windows.Forms.ToolStripSeparator());
            this.tsMain.Items.Add("Servers...", null, this.Servers_Click);
            this.tsMain.Items.Add("Settings...", null, this.Settings_Click);
            this.tsMain.Name = "tsMain";
            //
            // splMain
            //
            this.splMain.Dock = System.Windows.Forms.DockStyle.Fill;
            this.splMain.Orientation = System.Windows.Forms.Orientation.Horizontal;
            this.splMain.Name = "splMain";
            this.splMain.Panel1.Controls.Add(this.lvLists);
            this.splMain.Panel2.Controls.Add(this.lvTasks);
            this.splMain.SplitterDistance = 200;
            //
            // lvLists
            //
            this.lvLists.Columns.Add("Task List", 200);
            this.lvLists.Columns.Add("Schedule", 180);
            this.lvLists.Columns.Add("Status", 250);
            this.lvLists.Columns.Add("Status Changed", 120);
            this.lvLists.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lvLists.FullRowSelect = true;
            this.lvLists.HideSelection = false;
            this.lvLists.MultiSelect = false;
            this.lvLists.Name = "lvLists";
            this.lvLists.View = System.Windows.Forms.View.Details;
            this.lvLists.SelectedIndexChanged += new System.EventHandler(this.lvLists_SelectedIndexChanged);
            this.lvLists.DoubleClick += new System.EventHandler(this.EditList_Click);
            //
            // lvTasks
            //
            this.lvTasks.Columns.Add("Task", 200);
            this.lvTasks.Columns.Add("Type", 120);
            this.lvTasks.Columns.Add("Status", 430);
            this.lvTasks.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lvTasks.FullRowSelect = true;
            this.lvTasks.HideSelection = false;
            this.lvTasks.MultiSelect = false;
            this.lvTasks.Name = "lvTasks";
            this.lvTasks.SmallImageList = this.imgTypes;
            this.lvTasks.View = System.Windows.Forms.View.Details;
            this.lvTasks.DoubleClick += new System.EventHandler(this.EditTask_Click);
            //
            // imgTypes
            //
            this.imgTypes.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit;
            this.imgTypes.ImageSize = new System.Drawing.Size(16, 16);
            //
            // ssMain
            //
            this.ssMain.Items.Add(this.lblStatus);
            this.ssMain.Name = "ssMain";
            //
            // tmrRefresh
            //
            this.tmrRefresh.Enabled = true;
            this.tmrRefresh.Interval = 3000;
            this.tmrRefresh.Tick += new System.EventHandler(this.RefreshTimer_Tick);
            //
            // MainForm
            //
            this.ClientSize = new System.Drawing.Size(1100, 560);
            this.Controls.Add(this.splMain);
            this.Controls.Add(this.tsMain);
            this.Controls.Add(this.ssMain);
            this.Name = "MainForm";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "BrareNex Server Agent";
            this.splMain.Panel1.ResumeLayout(false);
            this.splMain.Panel2.ResumeLayout(false);
            this.splMain.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        private System.Windows.Forms.ToolStrip tsMain;
        private System.Windows.Forms.SplitContainer splMain;
        private System.Windows.Forms.ListView lvLists;
        private System.Windows.Forms.ListView lvTasks;
        private System.Windows.Forms.ImageList imgTypes;
        private System.Windows.Forms.StatusStrip ssMain;
        private System.Windows.Forms.ToolStripStatusLabel lblStatus;
        private System.Windows.Forms.Timer tmrRefresh;
    }
}
