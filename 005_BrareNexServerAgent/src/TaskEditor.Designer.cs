namespace BrareNex.ServerAgent
{
    partial class TaskEditor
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
            this.btnCancel = new BrareNex.SharedControls.DialogButton();
            this.btnOk = new BrareNex.SharedControls.DialogButton();
            this.tabMain = new DevComponents.DotNetBar.SuperTabControl();
            this.tbiSqlBackupPanel = new DevComponents.DotNetBar.SuperTabControlPanel();
            this.chkSqlCompress = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.radSqlB_Exec = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.txtSqlB_Quick = new BrareNex.ServerAgent.Controls.TargetFileSelector();
            this.radSqlB_Smo = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.txtSqlB_To = new BrareNex.ServerAgent.Controls.TargetFileSelector();
            this.dbsSqlB_Source = new BrareNex.ServerAgent.Controls.SqlDatabaseSelector();
            this.labelX33 = new DevComponents.DotNetBar.LabelX();
            this.labelX7 = new DevComponents.DotNetBar.LabelX();
            this.labelX6 = new DevComponents.DotNetBar.LabelX();
            this.labelX3 = new DevComponents.DotNetBar.LabelX();
            this.labelX5 = new DevComponents.DotNetBar.LabelX();
            this.tbiSqlBackup = new DevComponents.DotNetBar.SuperTabItem();
            this.tbiNewPanel = new DevComponents.DotNetBar.SuperTabControlPanel();
            this.panNewTypes = new DevComponents.DotNetBar.ItemPanel();
            this.lblNewPrompt = new DevComponents.DotNetBar.LabelItem();
            this.biNewBackupSql = new DevComponents.DotNetBar.ButtonItem();
            this.biNewExecuteSql = new DevComponents.DotNetBar.ButtonItem();
            this.biNewExecuteFile = new DevComponents.DotNetBar.ButtonItem();
            this.biNewDownloadFile = new DevComponents.DotNetBar.ButtonItem();
            this.biNewFtpUpload = new DevComponents.DotNetBar.ButtonItem();
            this.biNewCompressToZip = new DevComponents.DotNetBar.ButtonItem();
            this.biNewExtractZip = new DevComponents.DotNetBar.ButtonItem();
            this.biNewDeleteFiles = new DevComponents.DotNetBar.ButtonItem();
            this.tbiNew = new DevComponents.DotNetBar.SuperTabItem();
            this.tbiDownloadFilePanel = new DevComponents.DotNetBar.SuperTabControlPanel();
            this.panDown_Ftp = new System.Windows.Forms.Panel();
            this.labelX32 = new DevComponents.DotNetBar.LabelX();
            this.chkDown_Ssl = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.txtDown_Password = new BrareNex.SharedControls.PRTextbox();
            this.txtDown_Username = new BrareNex.SharedControls.PRTextbox();
            this.labelX26 = new DevComponents.DotNetBar.LabelX();
            this.txtDown_FtpFile = new BrareNex.SharedControls.PRTextbox();
            this.labelX25 = new DevComponents.DotNetBar.LabelX();
            this.txtDown_SaveTo = new BrareNex.ServerAgent.Controls.TargetFileSelector();
            this.labelX24 = new DevComponents.DotNetBar.LabelX();
            this.txtDown_Url = new BrareNex.SharedControls.PRTextbox();
            this.lblDown_Url = new DevComponents.DotNetBar.LabelX();
            this.radDown_WebService = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.radDown_Ftp = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.radDown_Url = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.labelX19 = new DevComponents.DotNetBar.LabelX();
            this.tbiDownloadFile = new DevComponents.DotNetBar.SuperTabItem();
            this.tbiFtpUploadPanel = new DevComponents.DotNetBar.SuperTabControlPanel();
            this.btnFtp_Browse = new BrareNex.SharedControls.DialogButton();
            this.txtFtp_Files = new BrareNex.SharedControls.PRTextbox();
            this.labelX31 = new DevComponents.DotNetBar.LabelX();
            this.labelX30 = new DevComponents.DotNetBar.LabelX();
            this.chkFtp_Ssl = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.chkFtp_IgnoreErrors = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.chkFtp_SubFolders = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.chkFtp_Passive = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.txtFtp_Password = new BrareNex.SharedControls.PRTextbox();
            this.txtFtp_Username = new BrareNex.SharedControls.PRTextbox();
            this.labelX28 = new DevComponents.DotNetBar.LabelX();
            this.txtFtp_Folder = new BrareNex.SharedControls.PRTextbox();
            this.labelX29 = new DevComponents.DotNetBar.LabelX();
            this.txtFtp_Server = new BrareNex.SharedControls.PRTextbox();
            this.labelX27 = new DevComponents.DotNetBar.LabelX();
            this.tbiFtpUpload = new DevComponents.DotNetBar.SuperTabItem();
            this.tbiExecuteSqlPanel = new DevComponents.DotNetBar.SuperTabControlPanel();
            this.cboSqlS_Method = new BrareNex.SharedControls.PRComboboxButtonNew();
            this.chkSqlS_Transaction = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.txtSqlS_Statements = new BrareNex.SharedControls.PRTextbox();
            this.txtSqlS_FromFile = new BrareNex.ServerAgent.Controls.TargetFileSelector();
            this.radSqlS_FromStatements = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.radSqlS_FromFile = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.lblSqlS_From = new DevComponents.DotNetBar.LabelX();
            this.labelX10 = new DevComponents.DotNetBar.LabelX();
            this.labelX9 = new DevComponents.DotNetBar.LabelX();
            this.dbsSqlS_Target = new BrareNex.ServerAgent.Controls.SqlDatabaseSelector();
            this.labelX8 = new DevComponents.DotNetBar.LabelX();
            this.tbiExecuteSql = new DevComponents.DotNetBar.SuperTabItem();
            this.tbiExecuteFilePanel = new DevComponents.DotNetBar.SuperTabControlPanel();
            this.chkRun_Wait = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.txtRun_Program = new BrareNex.ServerAgent.Controls.TargetFileSelector();
            this.labelX13 = new DevComponents.DotNetBar.LabelX();
            this.labelX12 = new DevComponents.DotNetBar.LabelX();
            this.labelX11 = new DevComponents.DotNetBar.LabelX();
            this.txtRun_Params = new BrareNex.SharedControls.PRTextbox();
            this.tbiExecuteFile = new DevComponents.DotNetBar.SuperTabItem();
            this.tbiExtractZipPanel = new DevComponents.DotNetBar.SuperTabControlPanel();
            this.txtUnzip_Target = new BrareNex.ServerAgent.Controls.TargetFileSelector();
            this.labelX17 = new DevComponents.DotNetBar.LabelX();
            this.txtUnzip_ZipFile = new BrareNex.ServerAgent.Controls.TargetFileSelector();
            this.labelX14 = new DevComponents.DotNetBar.LabelX();
            this.txtUnzip_FileToExtract = new BrareNex.SharedControls.PRTextbox();
            this.txtUnzip_Password = new BrareNex.SharedControls.PRTextbox();
            this.labelX15 = new DevComponents.DotNetBar.LabelX();
            this.labelX16 = new DevComponents.DotNetBar.LabelX();
            this.tbiExtractZip = new DevComponents.DotNetBar.SuperTabItem();
            this.tbiCompressToZipPanel = new DevComponents.DotNetBar.SuperTabControlPanel();
            this.btnZip_Browse = new BrareNex.SharedControls.DialogButton();
            this.txtZip_Files = new BrareNex.SharedControls.PRTextbox();
            this.radZip_Update = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.radZip_Overwrite = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.labelX23 = new DevComponents.DotNetBar.LabelX();
            this.txtZip_ZipFile = new BrareNex.ServerAgent.Controls.TargetFileSelector();
            this.labelX20 = new DevComponents.DotNetBar.LabelX();
            this.txtZip_Comment = new BrareNex.SharedControls.PRTextbox();
            this.txtZip_Password = new BrareNex.SharedControls.PRTextbox();
            this.labelX21 = new DevComponents.DotNetBar.LabelX();
            this.labelX22 = new DevComponents.DotNetBar.LabelX();
            this.tbiCompressToZip = new DevComponents.DotNetBar.SuperTabItem();
            this.tbiDeleteFilesPanel = new DevComponents.DotNetBar.SuperTabControlPanel();
            this.btnDel_Browse = new BrareNex.SharedControls.DialogButton();
            this.txtDel_Files = new BrareNex.SharedControls.PRTextbox();
            this.labelX18 = new DevComponents.DotNetBar.LabelX();
            this.tbiDeleteFiles = new DevComponents.DotNetBar.SuperTabItem();
            this.panel1 = new System.Windows.Forms.Panel();
            this.panBasic = new System.Windows.Forms.Panel();
            this.radOnErrorContinue = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.radOnErrorBreak = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.txtTaskName = new BrareNex.SharedControls.PRTextbox();
            this.numTimeout = new DevComponents.Editors.IntegerInput();
            this.labelX2 = new DevComponents.DotNetBar.LabelX();
            this.labelX1 = new DevComponents.DotNetBar.LabelX();
            this.labelX4 = new DevComponents.DotNetBar.LabelX();
            ((System.ComponentModel.ISupportInitialize)(this.tabMain)).BeginInit();
            this.tabMain.SuspendLayout();
            this.tbiSqlBackupPanel.SuspendLayout();
            this.tbiNewPanel.SuspendLayout();
            this.tbiDownloadFilePanel.SuspendLayout();
            this.panDown_Ftp.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.txtDown_Password)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtDown_Username)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtDown_FtpFile)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtDown_Url)).BeginInit();
            this.tbiFtpUploadPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.txtFtp_Files)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtFtp_Password)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtFtp_Username)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtFtp_Folder)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtFtp_Server)).BeginInit();
            this.tbiExecuteSqlPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.txtSqlS_Statements)).BeginInit();
            this.tbiExecuteFilePanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.txtRun_Params)).BeginInit();
            this.tbiExtractZipPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.txtUnzip_FileToExtract)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtUnzip_Password)).BeginInit();
            this.tbiCompressToZipPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.txtZip_Files)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtZip_Comment)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtZip_Password)).BeginInit();
            this.tbiDeleteFilesPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.txtDel_Files)).BeginInit();
            this.panel1.SuspendLayout();
            this.panBasic.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.txtTaskName)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numTimeout)).BeginInit();
            this.SuspendLayout();
            // 
            // btnCancel
            // 
            this.btnCancel.ButtonType = BrareNex.SharedControls.DialogButton.ButtonTypeEnum.Cancel;
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Location = new System.Drawing.Point(12, 7);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(90, 28);
            this.btnCancel.TabIndex = 1;
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // btnOk
            // 
            this.btnOk.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.btnOk.ButtonType = BrareNex.SharedControls.DialogButton.ButtonTypeEnum.Ok;
            this.btnOk.Location = new System.Drawing.Point(391, 7);
            this.btnOk.Name = "btnOk";
            this.btnOk.Size = new System.Drawing.Size(90, 28);
            this.btnOk.TabIndex = 0;
            this.btnOk.Click += new System.EventHandler(this.btnOk_Click);
            // 
            // tabMain
            // 
            this.tabMain.ControlBox.CloseBox.Name = "";
            this.tabMain.ControlBox.MenuBox.Name = "";
            this.tabMain.ControlBox.Name = "";
            this.tabMain.ControlBox.SubItems.AddRange(new DevComponents.DotNetBar.BaseItem[] {
            this.tabMain.ControlBox.MenuBox,
            this.tabMain.ControlBox.CloseBox});
            this.tabMain.ControlBox.Visible = false;
            this.tabMain.Controls.Add(this.tbiNewPanel);
            this.tabMain.Controls.Add(this.tbiSqlBackupPanel);
            this.tabMain.Controls.Add(this.tbiDownloadFilePanel);
            this.tabMain.Controls.Add(this.tbiFtpUploadPanel);
            this.tabMain.Controls.Add(this.tbiExecuteSqlPanel);
            this.tabMain.Controls.Add(this.tbiExecuteFilePanel);
            this.tabMain.Controls.Add(this.tbiExtractZipPanel);
            this.tabMain.Controls.Add(this.tbiCompressToZipPanel);
            this.tabMain.Controls.Add(this.tbiDeleteFilesPanel);
            this.tabMain.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tabMain.Location = new System.Drawing.Point(0, 68);
            this.tabMain.Name = "tabMain";
            this.tabMain.ReorderTabsEnabled = false;
            this.tabMain.SelectedTabFont = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold);
            this.tabMain.SelectedTabIndex = 0;
            this.tabMain.Size = new System.Drawing.Size(493, 387);
            this.tabMain.TabFont = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.tabMain.TabIndex = 1;
            this.tabMain.TabLayoutType = DevComponents.DotNetBar.eSuperTabLayoutType.MultiLine;
            this.tabMain.Tabs.AddRange(new DevComponents.DotNetBar.BaseItem[] {
            this.tbiNew,
            this.tbiSqlBackup,
            this.tbiExecuteFile,
            this.tbiDownloadFile,
            this.tbiFtpUpload,
            this.tbiCompressToZip,
            this.tbiExecuteSql,
            this.tbiExtractZip,
            this.tbiDeleteFiles});
            this.tabMain.Text = "superTabControl1";
            // 
            // tbiSqlBackupPanel
            // 
            this.tbiSqlBackupPanel.Controls.Add(this.chkSqlCompress);
            this.tbiSqlBackupPanel.Controls.Add(this.radSqlB_Exec);
            this.tbiSqlBackupPanel.Controls.Add(this.txtSqlB_Quick);
            this.tbiSqlBackupPanel.Controls.Add(this.radSqlB_Smo);
            this.tbiSqlBackupPanel.Controls.Add(this.txtSqlB_To);
            this.tbiSqlBackupPanel.Controls.Add(this.dbsSqlB_Source);
            this.tbiSqlBackupPanel.Controls.Add(this.labelX33);
            this.tbiSqlBackupPanel.Controls.Add(this.labelX7);
            this.tbiSqlBackupPanel.Controls.Add(this.labelX6);
            this.tbiSqlBackupPanel.Controls.Add(this.labelX3);
            this.tbiSqlBackupPanel.Controls.Add(this.labelX5);
            this.tbiSqlBackupPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tbiSqlBackupPanel.Location = new System.Drawing.Point(0, 48);
            this.tbiSqlBackupPanel.Name = "tbiSqlBackupPanel";
            this.tbiSqlBackupPanel.Size = new System.Drawing.Size(493, 339);
            this.tbiSqlBackupPanel.TabIndex = 0;
            this.tbiSqlBackupPanel.TabItem = this.tbiSqlBackup;
            // 
            // chkSqlCompress
            // 
            this.chkSqlCompress.BackColor = System.Drawing.Color.Transparent;
            this.chkSqlCompress.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.chkSqlCompress.Location = new System.Drawing.Point(114, 141);
            this.chkSqlCompress.Name = "chkSqlCompress";
            this.chkSqlCompress.Size = new System.Drawing.Size(365, 20);
            this.chkSqlCompress.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.chkSqlCompress.TabIndex = 7;
            this.chkSqlCompress.Text = "On / Enabled  <font color=\"gray\">(Not for SQL Express editions)</font>";
            // 
            // radSqlB_Exec
            // 
            this.radSqlB_Exec.BackColor = System.Drawing.Color.Transparent;
            this.radSqlB_Exec.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.radSqlB_Exec.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton;
            this.radSqlB_Exec.Location = new System.Drawing.Point(279, 115);
            this.radSqlB_Exec.Name = "radSqlB_Exec";
            this.radSqlB_Exec.Size = new System.Drawing.Size(200, 20);
            this.radSqlB_Exec.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.radSqlB_Exec.TabIndex = 4;
            this.radSqlB_Exec.Text = "Execute Script to perform backup";
            // 
            // txtSqlB_Quick
            // 
            this.txtSqlB_Quick.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
            this.txtSqlB_Quick.BackColor = System.Drawing.Color.Transparent;
            this.txtSqlB_Quick.Filter = "SQL Backups|*.bak|All Files|*.*";
            this.txtSqlB_Quick.Location = new System.Drawing.Point(114, 89);
            this.txtSqlB_Quick.Name = "txtSqlB_Quick";
            this.txtSqlB_Quick.Size = new System.Drawing.Size(367, 20);
            this.txtSqlB_Quick.TabIndex = 2;
            // 
            // radSqlB_Smo
            // 
            this.radSqlB_Smo.BackColor = System.Drawing.Color.Transparent;
            this.radSqlB_Smo.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.radSqlB_Smo.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton;
            this.radSqlB_Smo.Checked = true;
            this.radSqlB_Smo.CheckState = System.Windows.Forms.CheckState.Checked;
            this.radSqlB_Smo.CheckValue = "Y";
            this.radSqlB_Smo.Location = new System.Drawing.Point(114, 115);
            this.radSqlB_Smo.Name = "radSqlB_Smo";
            this.radSqlB_Smo.Size = new System.Drawing.Size(159, 20);
            this.radSqlB_Smo.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.radSqlB_Smo.TabIndex = 3;
            this.radSqlB_Smo.Text = "Using SQL Server Objects";
            // 
            // txtSqlB_To
            // 
            this.txtSqlB_To.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
            this.txtSqlB_To.BackColor = System.Drawing.Color.Transparent;
            this.txtSqlB_To.Filter = "SQL Backups|*.bak|All Files|*.*";
            this.txtSqlB_To.Location = new System.Drawing.Point(114, 63);
            this.txtSqlB_To.Name = "txtSqlB_To";
            this.txtSqlB_To.Size = new System.Drawing.Size(367, 20);
            this.txtSqlB_To.TabIndex = 1;
            // 
            // dbsSqlB_Source
            // 
            this.dbsSqlB_Source.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
            this.dbsSqlB_Source.BackColor = System.Drawing.Color.Transparent;
            this.dbsSqlB_Source.Location = new System.Drawing.Point(114, 10);
            this.dbsSqlB_Source.Name = "dbsSqlB_Source";
            this.dbsSqlB_Source.Size = new System.Drawing.Size(369, 49);
            this.dbsSqlB_Source.TabIndex = 0;
            // 
            // labelX33
            // 
            this.labelX33.BackColor = System.Drawing.Color.Transparent;
            this.labelX33.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.labelX33.Location = new System.Drawing.Point(10, 141);
            this.labelX33.Name = "labelX33";
            this.labelX33.Size = new System.Drawing.Size(98, 20);
            this.labelX33.TabIndex = 6;
            this.labelX33.Text = "Sql Compression";
            // 
            // labelX7
            // 
            this.labelX7.BackColor = System.Drawing.Color.Transparent;
            this.labelX7.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.labelX7.Location = new System.Drawing.Point(10, 115);
            this.labelX7.Name = "labelX7";
            this.labelX7.Size = new System.Drawing.Size(98, 20);
            this.labelX7.TabIndex = 6;
            this.labelX7.Text = "Backup Method";
            // 
            // labelX6
            // 
            this.labelX6.BackColor = System.Drawing.Color.Transparent;
            this.labelX6.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.labelX6.Location = new System.Drawing.Point(10, 89);
            this.labelX6.Name = "labelX6";
            this.labelX6.Size = new System.Drawing.Size(98, 20);
            this.labelX6.TabIndex = 6;
            this.labelX6.Text = "Quick Backups";
            // 
            // labelX3
            // 
            this.labelX3.BackColor = System.Drawing.Color.Transparent;
            this.labelX3.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.labelX3.Location = new System.Drawing.Point(10, 10);
            this.labelX3.Name = "labelX3";
            this.labelX3.Size = new System.Drawing.Size(98, 30);
            this.labelX3.TabIndex = 6;
            this.labelX3.Text = "SQL Connection<br />and Database";
            // 
            // labelX5
            // 
            this.labelX5.BackColor = System.Drawing.Color.Transparent;
            this.labelX5.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.labelX5.Location = new System.Drawing.Point(10, 63);
            this.labelX5.Name = "labelX5";
            this.labelX5.Size = new System.Drawing.Size(98, 20);
            this.labelX5.TabIndex = 6;
            this.labelX5.Text = "Backup To";
            // 
            // tbiSqlBackup
            // 
            this.tbiSqlBackup.AttachedControl = this.tbiSqlBackupPanel;
            this.tbiSqlBackup.GlobalItem = false;
            this.tbiSqlBackup.Name = "tbiSqlBackup";
            this.tbiSqlBackup.Text = "Backup SQL Database";
            // 
            // tbiNewPanel
            // 
            this.tbiNewPanel.Controls.Add(this.panNewTypes);
            this.tbiNewPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tbiNewPanel.Location = new System.Drawing.Point(0, 48);
            this.tbiNewPanel.Name = "tbiNewPanel";
            this.tbiNewPanel.Size = new System.Drawing.Size(493, 339);
            this.tbiNewPanel.TabIndex = 1;
            this.tbiNewPanel.TabItem = this.tbiNew;
            // 
            // panNewTypes
            // 
            this.panNewTypes.AutoScroll = true;
            this.panNewTypes.BackgroundStyle.Class = "ItemPanel";
            this.panNewTypes.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.panNewTypes.ContainerControlProcessDialogKey = true;
            this.panNewTypes.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panNewTypes.DragDropSupport = true;
            this.panNewTypes.Items.AddRange(new DevComponents.DotNetBar.BaseItem[] {
            this.lblNewPrompt,
            this.biNewBackupSql,
            this.biNewExecuteSql,
            this.biNewExecuteFile,
            this.biNewDownloadFile,
            this.biNewFtpUpload,
            this.biNewCompressToZip,
            this.biNewExtractZip,
            this.biNewDeleteFiles});
            this.panNewTypes.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical;
            this.panNewTypes.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F";
            this.panNewTypes.Location = new System.Drawing.Point(0, 0);
            this.panNewTypes.Name = "panNewTypes";
            this.panNewTypes.ReserveLeftSpace = false;
            this.panNewTypes.Size = new System.Drawing.Size(493, 339);
            this.panNewTypes.TabIndex = 0;
            this.panNewTypes.Text = "itemPanel1";
            // 
            // lblNewPrompt
            // 
            this.lblNewPrompt.BackColor = System.Drawing.Color.LightSlateGray;
            this.lblNewPrompt.Font = new System.Drawing.Font("Tahoma", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblNewPrompt.ForeColor = System.Drawing.Color.White;
            this.lblNewPrompt.Name = "lblNewPrompt";
            this.lblNewPrompt.PaddingBottom = 10;
            this.lblNewPrompt.PaddingLeft = 10;
            this.lblNewPrompt.PaddingRight = 10;
            this.lblNewPrompt.PaddingTop = 10;
            this.lblNewPrompt.Text = "What type of task would you like to create?";
            // 
            // biNewBackupSql
            // 
            this.biNewBackupSql.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText;
            this.biNewBackupSql.Name = "biNewBackupSql";
            this.biNewBackupSql.Text = "Backup SQL Database";
            this.biNewBackupSql.Click += new System.EventHandler(this.NewTask_Click);
            // 
            // biNewExecuteSql
            // 
            this.biNewExecuteSql.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText;
            this.biNewExecuteSql.Name = "biNewExecuteSql";
            this.biNewExecuteSql.Text = "Execute SQL Script";
            this.biNewExecuteSql.Click += new System.EventHandler(this.NewTask_Click);
            // 
            // biNewExecuteFile
            // 
            this.biNewExecuteFile.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText;
            this.biNewExecuteFile.Name = "biNewExecuteFile";
            this.biNewExecuteFile.Text = "Run a program";
            this.biNewExecuteFile.Click += new System.EventHandler(this.NewTask_Click);
            // 
            // biNewDownloadFile
            // 
            this.biNewDownloadFile.BeginGroup = true;
            this.biNewDownloadFile.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText;
            this.biNewDownloadFile.Name = "biNewDownloadFile";
            this.biNewDownloadFile.Text = "Download a file (from URL, FTP or Web Service)";
            this.biNewDownloadFile.Click += new System.EventHandler(this.NewTask_Click);
            // 
            // biNewFtpUpload
            // 
            this.biNewFtpUpload.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText;
            this.biNewFtpUpload.Name = "biNewFtpUpload";
            this.biNewFtpUpload.Text = "Upload a file to FTP site";
            this.biNewFtpUpload.Click += new System.EventHandler(this.NewTask_Click);
            // 
            // biNewCompressToZip
            // 
            this.biNewCompressToZip.BeginGroup = true;
            this.biNewCompressToZip.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText;
            this.biNewCompressToZip.Name = "biNewCompressToZip";
            this.biNewCompressToZip.Text = "Compress files to a Zip archive";
            this.biNewCompressToZip.Click += new System.EventHandler(this.NewTask_Click);
            // 
            // biNewExtractZip
            // 
            this.biNewExtractZip.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText;
            this.biNewExtractZip.Name = "biNewExtractZip";
            this.biNewExtractZip.Text = "Extract a Zip archive";
            this.biNewExtractZip.Click += new System.EventHandler(this.NewTask_Click);
            // 
            // biNewDeleteFiles
            // 
            this.biNewDeleteFiles.BeginGroup = true;
            this.biNewDeleteFiles.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText;
            this.biNewDeleteFiles.Name = "biNewDeleteFiles";
            this.biNewDeleteFiles.Text = "Delete files from this computer";
            this.biNewDeleteFiles.Click += new System.EventHandler(this.NewTask_Click);
            // 
            // tbiNew
            // 
            this.tbiNew.AttachedControl = this.tbiNewPanel;
            this.tbiNew.GlobalItem = false;
            this.tbiNew.Name = "tbiNew";
            this.tbiNew.Text = "New Task - Select Type";
            // 
            // tbiDownloadFilePanel
            // 
            this.tbiDownloadFilePanel.Controls.Add(this.panDown_Ftp);
            this.tbiDownloadFilePanel.Controls.Add(this.txtDown_SaveTo);
            this.tbiDownloadFilePanel.Controls.Add(this.labelX24);
            this.tbiDownloadFilePanel.Controls.Add(this.txtDown_Url);
            this.tbiDownloadFilePanel.Controls.Add(this.lblDown_Url);
            this.tbiDownloadFilePanel.Controls.Add(this.radDown_WebService);
            this.tbiDownloadFilePanel.Controls.Add(this.radDown_Ftp);
            this.tbiDownloadFilePanel.Controls.Add(this.radDown_Url);
            this.tbiDownloadFilePanel.Controls.Add(this.labelX19);
            this.tbiDownloadFilePanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tbiDownloadFilePanel.Location = new System.Drawing.Point(0, 48);
            this.tbiDownloadFilePanel.Name = "tbiDownloadFilePanel";
            this.tbiDownloadFilePanel.Size = new System.Drawing.Size(493, 339);
            this.tbiDownloadFilePanel.TabIndex = 0;
            this.tbiDownloadFilePanel.TabItem = this.tbiDownloadFile;
            // 
            // panDown_Ftp
            // 
            this.panDown_Ftp.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
            this.panDown_Ftp.BackColor = System.Drawing.Color.Transparent;
            this.panDown_Ftp.Controls.Add(this.labelX32);
            this.panDown_Ftp.Controls.Add(this.chkDown_Ssl);
            this.panDown_Ftp.Controls.Add(this.txtDown_Password);
            this.panDown_Ftp.Controls.Add(this.txtDown_Username);
            this.panDown_Ftp.Controls.Add(this.labelX26);
            this.panDown_Ftp.Controls.Add(this.txtDown_FtpFile);
            this.panDown_Ftp.Controls.Add(this.labelX25);
            this.panDown_Ftp.Location = new System.Drawing.Point(3, 88);
            this.panDown_Ftp.Name = "panDown_Ftp";
            this.panDown_Ftp.Size = new System.Drawing.Size(487, 86);
            this.panDown_Ftp.TabIndex = 5;
            this.panDown_Ftp.Visible = false;
            // 
            // labelX32
            // 
            this.labelX32.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.labelX32.BackColor = System.Drawing.Color.Transparent;
            this.labelX32.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.labelX32.Location = new System.Drawing.Point(7, 52);
            this.labelX32.Name = "labelX32";
            this.labelX32.Size = new System.Drawing.Size(98, 20);
            this.labelX32.TabIndex = 28;
            this.labelX32.Text = "Options";
            // 
            // chkDown_Ssl
            // 
            this.chkDown_Ssl.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.chkDown_Ssl.BackColor = System.Drawing.Color.Transparent;
            this.chkDown_Ssl.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.chkDown_Ssl.Location = new System.Drawing.Point(111, 52);
            this.chkDown_Ssl.Name = "chkDown_Ssl";
            this.chkDown_Ssl.Size = new System.Drawing.Size(103, 20);
            this.chkDown_Ssl.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.chkDown_Ssl.TabIndex = 3;
            this.chkDown_Ssl.Text = "Enable SSL";
            // 
            // txtDown_Password
            // 
            this.txtDown_Password.ForeColor = System.Drawing.SystemColors.WindowText;
            this.txtDown_Password.HiddenValue = null;
            this.txtDown_Password.Location = new System.Drawing.Point(276, 26);
            this.txtDown_Password.Name = "txtDown_Password";
            this.txtDown_Password.PasswordChar = '●';
            this.txtDown_Password.Size = new System.Drawing.Size(159, 20);
            this.txtDown_Password.TabIndex = 2;
            this.txtDown_Password.UseSystemPasswordChar = true;
            this.txtDown_Password.WatermarkText = "Password for FTP";
            // 
            // txtDown_Username
            // 
            this.txtDown_Username.ForeColor = System.Drawing.SystemColors.WindowText;
            this.txtDown_Username.HiddenValue = null;
            this.txtDown_Username.Location = new System.Drawing.Point(111, 26);
            this.txtDown_Username.Name = "txtDown_Username";
            this.txtDown_Username.Size = new System.Drawing.Size(159, 20);
            this.txtDown_Username.TabIndex = 1;
            this.txtDown_Username.WatermarkText = "Username for FTP";
            // 
            // labelX26
            // 
            this.labelX26.BackColor = System.Drawing.Color.Transparent;
            this.labelX26.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.labelX26.Location = new System.Drawing.Point(7, 26);
            this.labelX26.Name = "labelX26";
            this.labelX26.Size = new System.Drawing.Size(98, 20);
            this.labelX26.TabIndex = 16;
            this.labelX26.Text = "FTP Login";
            // 
            // txtDown_FtpFile
            // 
            this.txtDown_FtpFile.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
            this.txtDown_FtpFile.ForeColor = System.Drawing.SystemColors.WindowText;
            this.txtDown_FtpFile.HiddenValue = null;
            this.txtDown_FtpFile.Location = new System.Drawing.Point(111, 0);
            this.txtDown_FtpFile.Name = "txtDown_FtpFile";
            this.txtDown_FtpFile.Size = new System.Drawing.Size(367, 20);
            this.txtDown_FtpFile.TabIndex = 0;
            this.txtDown_FtpFile.WatermarkText = "FTP path and filename to download (i.e.  /Backups/Test_[ddd].zip)";
            // 
            // labelX25
            // 
            this.labelX25.BackColor = System.Drawing.Color.Transparent;
            this.labelX25.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.labelX25.Location = new System.Drawing.Point(7, 0);
            this.labelX25.Name = "labelX25";
            this.labelX25.Size = new System.Drawing.Size(98, 20);
            this.labelX25.TabIndex = 16;
            this.labelX25.Text = "FTP Filename";
            // 
            // txtDown_SaveTo
            // 
            this.txtDown_SaveTo.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
            this.txtDown_SaveTo.BackColor = System.Drawing.Color.Transparent;
            this.txtDown_SaveTo.Location = new System.Drawing.Point(114, 62);
            this.txtDown_SaveTo.Name = "txtDown_SaveTo";
            this.txtDown_SaveTo.ShowWatermarkText = "Target File to save downloaded file to.  (Tags allowed)";
            this.txtDown_SaveTo.Size = new System.Drawing.Size(367, 20);
            this.txtDown_SaveTo.TabIndex = 4;
            // 
            // labelX24
            // 
            this.labelX24.BackColor = System.Drawing.Color.Transparent;
            this.labelX24.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.labelX24.Location = new System.Drawing.Point(10, 62);
            this.labelX24.Name = "labelX24";
            this.labelX24.Size = new System.Drawing.Size(98, 20);
            this.labelX24.TabIndex = 18;
            this.labelX24.Text = "Save File To";
            // 
            // txtDown_Url
            // 
            this.txtDown_Url.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
            this.txtDown_Url.ForeColor = System.Drawing.SystemColors.WindowText;
            this.txtDown_Url.HiddenValue = null;
            this.txtDown_Url.Location = new System.Drawing.Point(114, 36);
            this.txtDown_Url.Name = "txtDown_Url";
            this.txtDown_Url.Size = new System.Drawing.Size(367, 20);
            this.txtDown_Url.TabIndex = 3;
            this.txtDown_Url.WatermarkText = "URL to download file / data from (Tags allowed)";
            // 
            // lblDown_Url
            // 
            this.lblDown_Url.BackColor = System.Drawing.Color.Transparent;
            this.lblDown_Url.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.lblDown_Url.Location = new System.Drawing.Point(10, 36);
            this.lblDown_Url.Name = "lblDown_Url";
            this.lblDown_Url.Size = new System.Drawing.Size(98, 20);
            this.lblDown_Url.TabIndex = 16;
            this.lblDown_Url.Text = "Download Url";
            // 
            // radDown_WebService
            // 
            this.radDown_WebService.BackColor = System.Drawing.Color.Transparent;
            this.radDown_WebService.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.radDown_WebService.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton;
            this.radDown_WebService.Location = new System.Drawing.Point(308, 10);
            this.radDown_WebService.Name = "radDown_WebService";
            this.radDown_WebService.Size = new System.Drawing.Size(96, 20);
            this.radDown_WebService.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.radDown_WebService.TabIndex = 2;
            this.radDown_WebService.Tag = "Web Service Uri";
            this.radDown_WebService.Text = "Web Service";
            this.radDown_WebService.CheckedChanged += new System.EventHandler(this.radDown_From_Click);
            // 
            // radDown_Ftp
            // 
            this.radDown_Ftp.BackColor = System.Drawing.Color.Transparent;
            this.radDown_Ftp.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.radDown_Ftp.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton;
            this.radDown_Ftp.Location = new System.Drawing.Point(206, 10);
            this.radDown_Ftp.Name = "radDown_Ftp";
            this.radDown_Ftp.Size = new System.Drawing.Size(96, 20);
            this.radDown_Ftp.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.radDown_Ftp.TabIndex = 1;
            this.radDown_Ftp.Tag = "FTP Server";
            this.radDown_Ftp.Text = "FTP Server";
            this.radDown_Ftp.CheckedChanged += new System.EventHandler(this.radDown_From_Click);
            // 
            // radDown_Url
            // 
            this.radDown_Url.BackColor = System.Drawing.Color.Transparent;
            this.radDown_Url.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.radDown_Url.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton;
            this.radDown_Url.Checked = true;
            this.radDown_Url.CheckState = System.Windows.Forms.CheckState.Checked;
            this.radDown_Url.CheckValue = "Y";
            this.radDown_Url.Location = new System.Drawing.Point(114, 10);
            this.radDown_Url.Name = "radDown_Url";
            this.radDown_Url.Size = new System.Drawing.Size(86, 20);
            this.radDown_Url.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.radDown_Url.TabIndex = 0;
            this.radDown_Url.Tag = "Download Url";
            this.radDown_Url.Text = "Web URL";
            this.radDown_Url.CheckedChanged += new System.EventHandler(this.radDown_From_Click);
            // 
            // labelX19
            // 
            this.labelX19.BackColor = System.Drawing.Color.Transparent;
            this.labelX19.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.labelX19.Location = new System.Drawing.Point(10, 10);
            this.labelX19.Name = "labelX19";
            this.labelX19.Size = new System.Drawing.Size(98, 20);
            this.labelX19.TabIndex = 14;
            this.labelX19.Text = "Download From";
            // 
            // tbiDownloadFile
            // 
            this.tbiDownloadFile.AttachedControl = this.tbiDownloadFilePanel;
            this.tbiDownloadFile.GlobalItem = false;
            this.tbiDownloadFile.Name = "tbiDownloadFile";
            this.tbiDownloadFile.Text = "Download File";
            // 
            // tbiFtpUploadPanel
            // 
            this.tbiFtpUploadPanel.Controls.Add(this.btnFtp_Browse);
            this.tbiFtpUploadPanel.Controls.Add(this.txtFtp_Files);
            this.tbiFtpUploadPanel.Controls.Add(this.labelX31);
            this.tbiFtpUploadPanel.Controls.Add(this.labelX30);
            this.tbiFtpUploadPanel.Controls.Add(this.chkFtp_Ssl);
            this.tbiFtpUploadPanel.Controls.Add(this.chkFtp_IgnoreErrors);
            this.tbiFtpUploadPanel.Controls.Add(this.chkFtp_SubFolders);
            this.tbiFtpUploadPanel.Controls.Add(this.chkFtp_Passive);
            this.tbiFtpUploadPanel.Controls.Add(this.txtFtp_Password);
            this.tbiFtpUploadPanel.Controls.Add(this.txtFtp_Username);
            this.tbiFtpUploadPanel.Controls.Add(this.labelX28);
            this.tbiFtpUploadPanel.Controls.Add(this.txtFtp_Folder);
            this.tbiFtpUploadPanel.Controls.Add(this.labelX29);
            this.tbiFtpUploadPanel.Controls.Add(this.txtFtp_Server);
            this.tbiFtpUploadPanel.Controls.Add(this.labelX27);
            this.tbiFtpUploadPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tbiFtpUploadPanel.Location = new System.Drawing.Point(0, 48);
            this.tbiFtpUploadPanel.Name = "tbiFtpUploadPanel";
            this.tbiFtpUploadPanel.Size = new System.Drawing.Size(493, 339);
            this.tbiFtpUploadPanel.TabIndex = 0;
            this.tbiFtpUploadPanel.TabItem = this.tbiFtpUpload;
            // 
            // btnFtp_Browse
            // 
            this.btnFtp_Browse.ButtonType = BrareNex.SharedControls.DialogButton.ButtonTypeEnum.Browse;
            this.btnFtp_Browse.Location = new System.Drawing.Point(10, 114);
            this.btnFtp_Browse.Name = "btnFtp_Browse";
            this.btnFtp_Browse.Size = new System.Drawing.Size(90, 28);
            this.btnFtp_Browse.TabIndex = 6;
            this.btnFtp_Browse.Click += new System.EventHandler(this.btnFtp_Browse_Click);
            // 
            // txtFtp_Files
            // 
            this.txtFtp_Files.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
            this.txtFtp_Files.ForeColor = System.Drawing.SystemColors.WindowText;
            this.txtFtp_Files.HiddenValue = null;
            this.txtFtp_Files.Location = new System.Drawing.Point(114, 88);
            this.txtFtp_Files.Multiline = true;
            this.txtFtp_Files.Name = "txtFtp_Files";
            this.txtFtp_Files.ScrollBars = System.Windows.Forms.ScrollBars.Both;
            this.txtFtp_Files.Size = new System.Drawing.Size(367, 216);
            this.txtFtp_Files.TabIndex = 5;
            this.txtFtp_Files.WatermarkText = "Paths and Filenames to upload to FTP Server<br />Can contain wildcards and tags.<br />Z:\\Backups\\*_[ddd].bak";
            this.txtFtp_Files.WordWrap = false;
            // 
            // labelX31
            // 
            this.labelX31.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.labelX31.BackColor = System.Drawing.Color.Transparent;
            this.labelX31.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.labelX31.Location = new System.Drawing.Point(10, 310);
            this.labelX31.Name = "labelX31";
            this.labelX31.Size = new System.Drawing.Size(98, 20);
            this.labelX31.TabIndex = 26;
            this.labelX31.Text = "Options";
            // 
            // labelX30
            // 
            this.labelX30.BackColor = System.Drawing.Color.Transparent;
            this.labelX30.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.labelX30.Location = new System.Drawing.Point(10, 88);
            this.labelX30.Name = "labelX30";
            this.labelX30.Size = new System.Drawing.Size(98, 20);
            this.labelX30.TabIndex = 26;
            this.labelX30.Text = "Files to Upload";
            // 
            // chkFtp_Ssl
            // 
            this.chkFtp_Ssl.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.chkFtp_Ssl.BackColor = System.Drawing.Color.Transparent;
            this.chkFtp_Ssl.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.chkFtp_Ssl.Location = new System.Drawing.Point(367, 310);
            this.chkFtp_Ssl.Name = "chkFtp_Ssl";
            this.chkFtp_Ssl.Size = new System.Drawing.Size(103, 20);
            this.chkFtp_Ssl.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.chkFtp_Ssl.TabIndex = 9;
            this.chkFtp_Ssl.Text = "Enable SSL";
            // 
            // chkFtp_IgnoreErrors
            // 
            this.chkFtp_IgnoreErrors.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.chkFtp_IgnoreErrors.BackColor = System.Drawing.Color.Transparent;
            this.chkFtp_IgnoreErrors.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.chkFtp_IgnoreErrors.Location = new System.Drawing.Point(258, 310);
            this.chkFtp_IgnoreErrors.Name = "chkFtp_IgnoreErrors";
            this.chkFtp_IgnoreErrors.Size = new System.Drawing.Size(103, 20);
            this.chkFtp_IgnoreErrors.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.chkFtp_IgnoreErrors.TabIndex = 8;
            this.chkFtp_IgnoreErrors.Text = "Ignore Errors";
            // 
            // chkFtp_SubFolders
            // 
            this.chkFtp_SubFolders.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.chkFtp_SubFolders.BackColor = System.Drawing.Color.Transparent;
            this.chkFtp_SubFolders.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.chkFtp_SubFolders.Location = new System.Drawing.Point(114, 310);
            this.chkFtp_SubFolders.Name = "chkFtp_SubFolders";
            this.chkFtp_SubFolders.Size = new System.Drawing.Size(138, 20);
            this.chkFtp_SubFolders.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.chkFtp_SubFolders.TabIndex = 7;
            this.chkFtp_SubFolders.Text = "Search Sub-Folders";
            // 
            // chkFtp_Passive
            // 
            this.chkFtp_Passive.BackColor = System.Drawing.Color.Transparent;
            this.chkFtp_Passive.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.chkFtp_Passive.Location = new System.Drawing.Point(331, 10);
            this.chkFtp_Passive.Name = "chkFtp_Passive";
            this.chkFtp_Passive.Size = new System.Drawing.Size(107, 20);
            this.chkFtp_Passive.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.chkFtp_Passive.TabIndex = 1;
            this.chkFtp_Passive.Text = "Passive Mode";
            // 
            // txtFtp_Password
            // 
            this.txtFtp_Password.ForeColor = System.Drawing.SystemColors.WindowText;
            this.txtFtp_Password.HiddenValue = null;
            this.txtFtp_Password.Location = new System.Drawing.Point(279, 62);
            this.txtFtp_Password.Name = "txtFtp_Password";
            this.txtFtp_Password.PasswordChar = '●';
            this.txtFtp_Password.Size = new System.Drawing.Size(159, 20);
            this.txtFtp_Password.TabIndex = 4;
            this.txtFtp_Password.UseSystemPasswordChar = true;
            this.txtFtp_Password.WatermarkText = "Password for FTP";
            // 
            // txtFtp_Username
            // 
            this.txtFtp_Username.ForeColor = System.Drawing.SystemColors.WindowText;
            this.txtFtp_Username.HiddenValue = null;
            this.txtFtp_Username.Location = new System.Drawing.Point(114, 62);
            this.txtFtp_Username.Name = "txtFtp_Username";
            this.txtFtp_Username.Size = new System.Drawing.Size(159, 20);
            this.txtFtp_Username.TabIndex = 3;
            this.txtFtp_Username.WatermarkText = "Username for FTP";
            // 
            // labelX28
            // 
            this.labelX28.BackColor = System.Drawing.Color.Transparent;
            this.labelX28.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.labelX28.Location = new System.Drawing.Point(10, 62);
            this.labelX28.Name = "labelX28";
            this.labelX28.Size = new System.Drawing.Size(98, 20);
            this.labelX28.TabIndex = 22;
            this.labelX28.Text = "FTP Login";
            // 
            // txtFtp_Folder
            // 
            this.txtFtp_Folder.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
            this.txtFtp_Folder.ForeColor = System.Drawing.SystemColors.WindowText;
            this.txtFtp_Folder.HiddenValue = null;
            this.txtFtp_Folder.Location = new System.Drawing.Point(114, 36);
            this.txtFtp_Folder.Name = "txtFtp_Folder";
            this.txtFtp_Folder.Size = new System.Drawing.Size(367, 20);
            this.txtFtp_Folder.TabIndex = 2;
            this.txtFtp_Folder.WatermarkText = "Target folder on FTP Server to upload files to (i.e. /Data/Files)";
            // 
            // labelX29
            // 
            this.labelX29.BackColor = System.Drawing.Color.Transparent;
            this.labelX29.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.labelX29.Location = new System.Drawing.Point(10, 36);
            this.labelX29.Name = "labelX29";
            this.labelX29.Size = new System.Drawing.Size(98, 20);
            this.labelX29.TabIndex = 23;
            this.labelX29.Text = "FTP Directory";
            // 
            // txtFtp_Server
            // 
            this.txtFtp_Server.ForeColor = System.Drawing.SystemColors.WindowText;
            this.txtFtp_Server.HiddenValue = null;
            this.txtFtp_Server.Location = new System.Drawing.Point(114, 10);
            this.txtFtp_Server.Name = "txtFtp_Server";
            this.txtFtp_Server.Size = new System.Drawing.Size(211, 20);
            this.txtFtp_Server.TabIndex = 0;
            this.txtFtp_Server.WatermarkText = "FTP Server Address";
            // 
            // labelX27
            // 
            this.labelX27.BackColor = System.Drawing.Color.Transparent;
            this.labelX27.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.labelX27.Location = new System.Drawing.Point(10, 10);
            this.labelX27.Name = "labelX27";
            this.labelX27.Size = new System.Drawing.Size(98, 20);
            this.labelX27.TabIndex = 18;
            this.labelX27.Text = "FTP Server";
            // 
            // tbiFtpUpload
            // 
            this.tbiFtpUpload.AttachedControl = this.tbiFtpUploadPanel;
            this.tbiFtpUpload.GlobalItem = false;
            this.tbiFtpUpload.Name = "tbiFtpUpload";
            this.tbiFtpUpload.Text = "FTP Upload";
            // 
            // tbiExecuteSqlPanel
            // 
            this.tbiExecuteSqlPanel.Controls.Add(this.cboSqlS_Method);
            this.tbiExecuteSqlPanel.Controls.Add(this.chkSqlS_Transaction);
            this.tbiExecuteSqlPanel.Controls.Add(this.txtSqlS_Statements);
            this.tbiExecuteSqlPanel.Controls.Add(this.txtSqlS_FromFile);
            this.tbiExecuteSqlPanel.Controls.Add(this.radSqlS_FromStatements);
            this.tbiExecuteSqlPanel.Controls.Add(this.radSqlS_FromFile);
            this.tbiExecuteSqlPanel.Controls.Add(this.lblSqlS_From);
            this.tbiExecuteSqlPanel.Controls.Add(this.labelX10);
            this.tbiExecuteSqlPanel.Controls.Add(this.labelX9);
            this.tbiExecuteSqlPanel.Controls.Add(this.dbsSqlS_Target);
            this.tbiExecuteSqlPanel.Controls.Add(this.labelX8);
            this.tbiExecuteSqlPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tbiExecuteSqlPanel.Location = new System.Drawing.Point(0, 48);
            this.tbiExecuteSqlPanel.Name = "tbiExecuteSqlPanel";
            this.tbiExecuteSqlPanel.Size = new System.Drawing.Size(493, 339);
            this.tbiExecuteSqlPanel.TabIndex = 0;
            this.tbiExecuteSqlPanel.TabItem = this.tbiExecuteSql;
            // 
            // cboSqlS_Method
            // 
            this.cboSqlS_Method.DropdownHeadingText = "How should execution be done for this script?";
            this.cboSqlS_Method.Location = new System.Drawing.Point(114, 65);
            this.cboSqlS_Method.Name = "cboSqlS_Method";
            this.cboSqlS_Method.NullImage = null;
            this.cboSqlS_Method.ShowExtraText = true;
            this.cboSqlS_Method.Size = new System.Drawing.Size(211, 20);
            this.cboSqlS_Method.TabIndex = 1;
            // 
            // chkSqlS_Transaction
            // 
            this.chkSqlS_Transaction.BackColor = System.Drawing.Color.Transparent;
            this.chkSqlS_Transaction.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.chkSqlS_Transaction.Location = new System.Drawing.Point(336, 65);
            this.chkSqlS_Transaction.Name = "chkSqlS_Transaction";
            this.chkSqlS_Transaction.Size = new System.Drawing.Size(145, 20);
            this.chkSqlS_Transaction.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.chkSqlS_Transaction.TabIndex = 2;
            this.chkSqlS_Transaction.Text = "Execute in Transaction";
            // 
            // txtSqlS_Statements
            // 
            this.txtSqlS_Statements.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
            this.txtSqlS_Statements.ForeColor = System.Drawing.SystemColors.WindowText;
            this.txtSqlS_Statements.HiddenValue = null;
            this.txtSqlS_Statements.Location = new System.Drawing.Point(114, 117);
            this.txtSqlS_Statements.Multiline = true;
            this.txtSqlS_Statements.Name = "txtSqlS_Statements";
            this.txtSqlS_Statements.ScrollBars = System.Windows.Forms.ScrollBars.Both;
            this.txtSqlS_Statements.Size = new System.Drawing.Size(367, 216);
            this.txtSqlS_Statements.TabIndex = 5;
            this.txtSqlS_Statements.Visible = false;
            this.txtSqlS_Statements.WatermarkText = "Enter / Paste the SQL Statements to execute here";
            this.txtSqlS_Statements.WordWrap = false;
            // 
            // txtSqlS_FromFile
            // 
            this.txtSqlS_FromFile.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
            this.txtSqlS_FromFile.BackColor = System.Drawing.Color.Transparent;
            this.txtSqlS_FromFile.Filter = "SQL Scripts|*.sql|Text Files|*.txt|All Files|*.*";
            this.txtSqlS_FromFile.Location = new System.Drawing.Point(114, 117);
            this.txtSqlS_FromFile.Name = "txtSqlS_FromFile";
            this.txtSqlS_FromFile.PromptType = BrareNex.ServerAgent.Controls.TargetFileSelector.DialogTypeEnum.Open;
            this.txtSqlS_FromFile.Size = new System.Drawing.Size(367, 20);
            this.txtSqlS_FromFile.TabIndex = 5;
            // 
            // radSqlS_FromStatements
            // 
            this.radSqlS_FromStatements.BackColor = System.Drawing.Color.Transparent;
            this.radSqlS_FromStatements.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.radSqlS_FromStatements.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton;
            this.radSqlS_FromStatements.Location = new System.Drawing.Point(279, 91);
            this.radSqlS_FromStatements.Name = "radSqlS_FromStatements";
            this.radSqlS_FromStatements.Size = new System.Drawing.Size(145, 20);
            this.radSqlS_FromStatements.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.radSqlS_FromStatements.TabIndex = 4;
            this.radSqlS_FromStatements.Text = "SQL Statements";
            // 
            // radSqlS_FromFile
            // 
            this.radSqlS_FromFile.BackColor = System.Drawing.Color.Transparent;
            this.radSqlS_FromFile.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.radSqlS_FromFile.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton;
            this.radSqlS_FromFile.Checked = true;
            this.radSqlS_FromFile.CheckState = System.Windows.Forms.CheckState.Checked;
            this.radSqlS_FromFile.CheckValue = "Y";
            this.radSqlS_FromFile.Location = new System.Drawing.Point(114, 91);
            this.radSqlS_FromFile.Name = "radSqlS_FromFile";
            this.radSqlS_FromFile.Size = new System.Drawing.Size(159, 20);
            this.radSqlS_FromFile.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.radSqlS_FromFile.TabIndex = 3;
            this.radSqlS_FromFile.Text = "SQL Script File";
            this.radSqlS_FromFile.CheckedChanged += new System.EventHandler(this.radSqlS_FromFile_CheckedChanged);
            // 
            // lblSqlS_From
            // 
            this.lblSqlS_From.BackColor = System.Drawing.Color.Transparent;
            this.lblSqlS_From.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.lblSqlS_From.Location = new System.Drawing.Point(10, 117);
            this.lblSqlS_From.Name = "lblSqlS_From";
            this.lblSqlS_From.Size = new System.Drawing.Size(98, 20);
            this.lblSqlS_From.TabIndex = 11;
            this.lblSqlS_From.Text = "SQL Script";
            // 
            // labelX10
            // 
            this.labelX10.BackColor = System.Drawing.Color.Transparent;
            this.labelX10.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.labelX10.Location = new System.Drawing.Point(10, 65);
            this.labelX10.Name = "labelX10";
            this.labelX10.Size = new System.Drawing.Size(98, 20);
            this.labelX10.TabIndex = 11;
            this.labelX10.Text = "Execution Method";
            // 
            // labelX9
            // 
            this.labelX9.BackColor = System.Drawing.Color.Transparent;
            this.labelX9.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.labelX9.Location = new System.Drawing.Point(10, 91);
            this.labelX9.Name = "labelX9";
            this.labelX9.Size = new System.Drawing.Size(98, 20);
            this.labelX9.TabIndex = 11;
            this.labelX9.Text = "Execute from";
            // 
            // dbsSqlS_Target
            // 
            this.dbsSqlS_Target.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
            this.dbsSqlS_Target.BackColor = System.Drawing.Color.Transparent;
            this.dbsSqlS_Target.Location = new System.Drawing.Point(114, 10);
            this.dbsSqlS_Target.Name = "dbsSqlS_Target";
            this.dbsSqlS_Target.Size = new System.Drawing.Size(369, 49);
            this.dbsSqlS_Target.TabIndex = 0;
            // 
            // labelX8
            // 
            this.labelX8.BackColor = System.Drawing.Color.Transparent;
            this.labelX8.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.labelX8.Location = new System.Drawing.Point(10, 10);
            this.labelX8.Name = "labelX8";
            this.labelX8.Size = new System.Drawing.Size(98, 30);
            this.labelX8.TabIndex = 8;
            this.labelX8.Text = "SQL Connection<br />and Database";
            // 
            // tbiExecuteSql
            // 
            this.tbiExecuteSql.AttachedControl = this.tbiExecuteSqlPanel;
            this.tbiExecuteSql.GlobalItem = false;
            this.tbiExecuteSql.Name = "tbiExecuteSql";
            this.tbiExecuteSql.Text = "Execute SQL Script";
            // 
            // tbiExecuteFilePanel
            // 
            this.tbiExecuteFilePanel.Controls.Add(this.chkRun_Wait);
            this.tbiExecuteFilePanel.Controls.Add(this.txtRun_Program);
            this.tbiExecuteFilePanel.Controls.Add(this.labelX13);
            this.tbiExecuteFilePanel.Controls.Add(this.labelX12);
            this.tbiExecuteFilePanel.Controls.Add(this.labelX11);
            this.tbiExecuteFilePanel.Controls.Add(this.txtRun_Params);
            this.tbiExecuteFilePanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tbiExecuteFilePanel.Location = new System.Drawing.Point(0, 48);
            this.tbiExecuteFilePanel.Name = "tbiExecuteFilePanel";
            this.tbiExecuteFilePanel.Size = new System.Drawing.Size(493, 339);
            this.tbiExecuteFilePanel.TabIndex = 0;
            this.tbiExecuteFilePanel.TabItem = this.tbiExecuteFile;
            // 
            // chkRun_Wait
            // 
            this.chkRun_Wait.BackColor = System.Drawing.Color.Transparent;
            this.chkRun_Wait.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.chkRun_Wait.Location = new System.Drawing.Point(114, 62);
            this.chkRun_Wait.Name = "chkRun_Wait";
            this.chkRun_Wait.Size = new System.Drawing.Size(269, 20);
            this.chkRun_Wait.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.chkRun_Wait.TabIndex = 2;
            this.chkRun_Wait.Text = "Wait until complete before moving to next task";
            // 
            // txtRun_Program
            // 
            this.txtRun_Program.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
            this.txtRun_Program.BackColor = System.Drawing.Color.Transparent;
            this.txtRun_Program.Filter = "Program Files|*.exe|Batch Files|*.bat";
            this.txtRun_Program.Location = new System.Drawing.Point(114, 10);
            this.txtRun_Program.Name = "txtRun_Program";
            this.txtRun_Program.PromptType = BrareNex.ServerAgent.Controls.TargetFileSelector.DialogTypeEnum.Open;
            this.txtRun_Program.ShowWatermarkText = "Path and filename of executable";
            this.txtRun_Program.Size = new System.Drawing.Size(367, 20);
            this.txtRun_Program.TabIndex = 0;
            // 
            // labelX13
            // 
            this.labelX13.BackColor = System.Drawing.Color.Transparent;
            this.labelX13.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.labelX13.Location = new System.Drawing.Point(10, 62);
            this.labelX13.Name = "labelX13";
            this.labelX13.Size = new System.Drawing.Size(98, 20);
            this.labelX13.TabIndex = 13;
            this.labelX13.Text = "Options";
            // 
            // labelX12
            // 
            this.labelX12.BackColor = System.Drawing.Color.Transparent;
            this.labelX12.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.labelX12.Location = new System.Drawing.Point(10, 36);
            this.labelX12.Name = "labelX12";
            this.labelX12.Size = new System.Drawing.Size(98, 20);
            this.labelX12.TabIndex = 13;
            this.labelX12.Text = "Parameters";
            // 
            // labelX11
            // 
            this.labelX11.BackColor = System.Drawing.Color.Transparent;
            this.labelX11.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.labelX11.Location = new System.Drawing.Point(10, 10);
            this.labelX11.Name = "labelX11";
            this.labelX11.Size = new System.Drawing.Size(98, 20);
            this.labelX11.TabIndex = 13;
            this.labelX11.Text = "Program to run";
            // 
            // txtRun_Params
            // 
            this.txtRun_Params.ForeColor = System.Drawing.SystemColors.WindowText;
            this.txtRun_Params.HiddenValue = null;
            this.txtRun_Params.Location = new System.Drawing.Point(114, 36);
            this.txtRun_Params.Name = "txtRun_Params";
            this.txtRun_Params.Size = new System.Drawing.Size(367, 20);
            this.txtRun_Params.TabIndex = 1;
            this.txtRun_Params.WatermarkText = "Command-line arguments";
            // 
            // tbiExecuteFile
            // 
            this.tbiExecuteFile.AttachedControl = this.tbiExecuteFilePanel;
            this.tbiExecuteFile.GlobalItem = false;
            this.tbiExecuteFile.Name = "tbiExecuteFile";
            this.tbiExecuteFile.Text = "Run a Program";
            // 
            // tbiExtractZipPanel
            // 
            this.tbiExtractZipPanel.Controls.Add(this.txtUnzip_Target);
            this.tbiExtractZipPanel.Controls.Add(this.labelX17);
            this.tbiExtractZipPanel.Controls.Add(this.txtUnzip_ZipFile);
            this.tbiExtractZipPanel.Controls.Add(this.labelX14);
            this.tbiExtractZipPanel.Controls.Add(this.txtUnzip_FileToExtract);
            this.tbiExtractZipPanel.Controls.Add(this.txtUnzip_Password);
            this.tbiExtractZipPanel.Controls.Add(this.labelX15);
            this.tbiExtractZipPanel.Controls.Add(this.labelX16);
            this.tbiExtractZipPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tbiExtractZipPanel.Location = new System.Drawing.Point(0, 48);
            this.tbiExtractZipPanel.Name = "tbiExtractZipPanel";
            this.tbiExtractZipPanel.Size = new System.Drawing.Size(493, 339);
            this.tbiExtractZipPanel.TabIndex = 0;
            this.tbiExtractZipPanel.TabItem = this.tbiExtractZip;
            // 
            // txtUnzip_Target
            // 
            this.txtUnzip_Target.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
            this.txtUnzip_Target.BackColor = System.Drawing.Color.Transparent;
            this.txtUnzip_Target.Location = new System.Drawing.Point(114, 88);
            this.txtUnzip_Target.Name = "txtUnzip_Target";
            this.txtUnzip_Target.ShowWatermarkText = "Target Filename to save extracted file to.  (Tags allowed)";
            this.txtUnzip_Target.Size = new System.Drawing.Size(367, 20);
            this.txtUnzip_Target.TabIndex = 3;
            // 
            // labelX17
            // 
            this.labelX17.BackColor = System.Drawing.Color.Transparent;
            this.labelX17.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.labelX17.Location = new System.Drawing.Point(10, 88);
            this.labelX17.Name = "labelX17";
            this.labelX17.Size = new System.Drawing.Size(98, 20);
            this.labelX17.TabIndex = 15;
            this.labelX17.Text = "Extract To";
            // 
            // txtUnzip_ZipFile
            // 
            this.txtUnzip_ZipFile.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
            this.txtUnzip_ZipFile.BackColor = System.Drawing.Color.Transparent;
            this.txtUnzip_ZipFile.Filter = "Zip Archives|*.zip";
            this.txtUnzip_ZipFile.Location = new System.Drawing.Point(114, 10);
            this.txtUnzip_ZipFile.Name = "txtUnzip_ZipFile";
            this.txtUnzip_ZipFile.PromptType = BrareNex.ServerAgent.Controls.TargetFileSelector.DialogTypeEnum.Open;
            this.txtUnzip_ZipFile.Size = new System.Drawing.Size(367, 20);
            this.txtUnzip_ZipFile.TabIndex = 0;
            // 
            // labelX14
            // 
            this.labelX14.BackColor = System.Drawing.Color.Transparent;
            this.labelX14.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.labelX14.Location = new System.Drawing.Point(10, 10);
            this.labelX14.Name = "labelX14";
            this.labelX14.Size = new System.Drawing.Size(98, 20);
            this.labelX14.TabIndex = 13;
            this.labelX14.Text = "Zip Archive";
            // 
            // txtUnzip_FileToExtract
            // 
            this.txtUnzip_FileToExtract.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
            this.txtUnzip_FileToExtract.ForeColor = System.Drawing.SystemColors.WindowText;
            this.txtUnzip_FileToExtract.HiddenValue = null;
            this.txtUnzip_FileToExtract.Location = new System.Drawing.Point(114, 62);
            this.txtUnzip_FileToExtract.Name = "txtUnzip_FileToExtract";
            this.txtUnzip_FileToExtract.Size = new System.Drawing.Size(367, 20);
            this.txtUnzip_FileToExtract.TabIndex = 2;
            this.txtUnzip_FileToExtract.WatermarkText = "Full relative path and filename in zip file to extract";
            // 
            // txtUnzip_Password
            // 
            this.txtUnzip_Password.ForeColor = System.Drawing.SystemColors.WindowText;
            this.txtUnzip_Password.HiddenValue = null;
            this.txtUnzip_Password.Location = new System.Drawing.Point(114, 36);
            this.txtUnzip_Password.Name = "txtUnzip_Password";
            this.txtUnzip_Password.PasswordChar = '●';
            this.txtUnzip_Password.Size = new System.Drawing.Size(159, 20);
            this.txtUnzip_Password.TabIndex = 1;
            this.txtUnzip_Password.UseSystemPasswordChar = true;
            // 
            // labelX15
            // 
            this.labelX15.BackColor = System.Drawing.Color.Transparent;
            this.labelX15.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.labelX15.Location = new System.Drawing.Point(10, 36);
            this.labelX15.Name = "labelX15";
            this.labelX15.Size = new System.Drawing.Size(98, 20);
            this.labelX15.TabIndex = 6;
            this.labelX15.Text = "Zip Password";
            // 
            // labelX16
            // 
            this.labelX16.BackColor = System.Drawing.Color.Transparent;
            this.labelX16.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.labelX16.Location = new System.Drawing.Point(10, 62);
            this.labelX16.Name = "labelX16";
            this.labelX16.Size = new System.Drawing.Size(98, 20);
            this.labelX16.TabIndex = 6;
            this.labelX16.Text = "File to Extract";
            // 
            // tbiExtractZip
            // 
            this.tbiExtractZip.AttachedControl = this.tbiExtractZipPanel;
            this.tbiExtractZip.GlobalItem = false;
            this.tbiExtractZip.Name = "tbiExtractZip";
            this.tbiExtractZip.Text = "Extract from Zip";
            // 
            // tbiCompressToZipPanel
            // 
            this.tbiCompressToZipPanel.Controls.Add(this.btnZip_Browse);
            this.tbiCompressToZipPanel.Controls.Add(this.txtZip_Files);
            this.tbiCompressToZipPanel.Controls.Add(this.radZip_Update);
            this.tbiCompressToZipPanel.Controls.Add(this.radZip_Overwrite);
            this.tbiCompressToZipPanel.Controls.Add(this.labelX23);
            this.tbiCompressToZipPanel.Controls.Add(this.txtZip_ZipFile);
            this.tbiCompressToZipPanel.Controls.Add(this.labelX20);
            this.tbiCompressToZipPanel.Controls.Add(this.txtZip_Comment);
            this.tbiCompressToZipPanel.Controls.Add(this.txtZip_Password);
            this.tbiCompressToZipPanel.Controls.Add(this.labelX21);
            this.tbiCompressToZipPanel.Controls.Add(this.labelX22);
            this.tbiCompressToZipPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tbiCompressToZipPanel.Location = new System.Drawing.Point(0, 48);
            this.tbiCompressToZipPanel.Name = "tbiCompressToZipPanel";
            this.tbiCompressToZipPanel.Size = new System.Drawing.Size(493, 339);
            this.tbiCompressToZipPanel.TabIndex = 0;
            this.tbiCompressToZipPanel.TabItem = this.tbiCompressToZip;
            // 
            // btnZip_Browse
            // 
            this.btnZip_Browse.ButtonType = BrareNex.SharedControls.DialogButton.ButtonTypeEnum.Browse;
            this.btnZip_Browse.Location = new System.Drawing.Point(10, 167);
            this.btnZip_Browse.Name = "btnZip_Browse";
            this.btnZip_Browse.Size = new System.Drawing.Size(90, 28);
            this.btnZip_Browse.TabIndex = 6;
            this.btnZip_Browse.Click += new System.EventHandler(this.btnZip_Browse_Click);
            // 
            // txtZip_Files
            // 
            this.txtZip_Files.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
            this.txtZip_Files.ForeColor = System.Drawing.SystemColors.WindowText;
            this.txtZip_Files.HiddenValue = null;
            this.txtZip_Files.Location = new System.Drawing.Point(114, 141);
            this.txtZip_Files.Multiline = true;
            this.txtZip_Files.Name = "txtZip_Files";
            this.txtZip_Files.ScrollBars = System.Windows.Forms.ScrollBars.Both;
            this.txtZip_Files.Size = new System.Drawing.Size(367, 187);
            this.txtZip_Files.TabIndex = 5;
            this.txtZip_Files.WatermarkText = "Full paths and filenames of files to add to archive.  One per line.<br />Tags and Wildcards allowed.";
            this.txtZip_Files.WordWrap = false;
            // 
            // radZip_Update
            // 
            this.radZip_Update.BackColor = System.Drawing.Color.Transparent;
            this.radZip_Update.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.radZip_Update.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton;
            this.radZip_Update.Location = new System.Drawing.Point(365, 36);
            this.radZip_Update.Name = "radZip_Update";
            this.radZip_Update.Size = new System.Drawing.Size(94, 20);
            this.radZip_Update.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.radZip_Update.TabIndex = 3;
            this.radZip_Update.Text = "Add / Update";
            // 
            // radZip_Overwrite
            // 
            this.radZip_Overwrite.BackColor = System.Drawing.Color.Transparent;
            this.radZip_Overwrite.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.radZip_Overwrite.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton;
            this.radZip_Overwrite.Checked = true;
            this.radZip_Overwrite.CheckState = System.Windows.Forms.CheckState.Checked;
            this.radZip_Overwrite.CheckValue = "Y";
            this.radZip_Overwrite.Location = new System.Drawing.Point(279, 36);
            this.radZip_Overwrite.Name = "radZip_Overwrite";
            this.radZip_Overwrite.Size = new System.Drawing.Size(80, 20);
            this.radZip_Overwrite.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.radZip_Overwrite.TabIndex = 2;
            this.radZip_Overwrite.Text = "Overwrite";
            // 
            // labelX23
            // 
            this.labelX23.BackColor = System.Drawing.Color.Transparent;
            this.labelX23.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.labelX23.Location = new System.Drawing.Point(10, 141);
            this.labelX23.Name = "labelX23";
            this.labelX23.Size = new System.Drawing.Size(98, 20);
            this.labelX23.TabIndex = 23;
            this.labelX23.Text = "Files to compress";
            // 
            // txtZip_ZipFile
            // 
            this.txtZip_ZipFile.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
            this.txtZip_ZipFile.BackColor = System.Drawing.Color.Transparent;
            this.txtZip_ZipFile.Filter = "Zip Archives|*.zip";
            this.txtZip_ZipFile.Location = new System.Drawing.Point(114, 10);
            this.txtZip_ZipFile.Name = "txtZip_ZipFile";
            this.txtZip_ZipFile.ShowWatermarkText = "Target Filename.  Tags allowed. i.e.  [MMM]-[dd]_[HH]h[mm]";
            this.txtZip_ZipFile.Size = new System.Drawing.Size(367, 20);
            this.txtZip_ZipFile.TabIndex = 0;
            // 
            // labelX20
            // 
            this.labelX20.BackColor = System.Drawing.Color.Transparent;
            this.labelX20.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.labelX20.Location = new System.Drawing.Point(10, 10);
            this.labelX20.Name = "labelX20";
            this.labelX20.Size = new System.Drawing.Size(98, 20);
            this.labelX20.TabIndex = 22;
            this.labelX20.Text = "Zip Archive";
            // 
            // txtZip_Comment
            // 
            this.txtZip_Comment.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
            this.txtZip_Comment.ForeColor = System.Drawing.SystemColors.WindowText;
            this.txtZip_Comment.HiddenValue = null;
            this.txtZip_Comment.Location = new System.Drawing.Point(114, 62);
            this.txtZip_Comment.Multiline = true;
            this.txtZip_Comment.Name = "txtZip_Comment";
            this.txtZip_Comment.Size = new System.Drawing.Size(367, 73);
            this.txtZip_Comment.TabIndex = 4;
            this.txtZip_Comment.WatermarkText = "Comment to store in the zip archive";
            // 
            // txtZip_Password
            // 
            this.txtZip_Password.ForeColor = System.Drawing.SystemColors.WindowText;
            this.txtZip_Password.HiddenValue = null;
            this.txtZip_Password.Location = new System.Drawing.Point(114, 36);
            this.txtZip_Password.Name = "txtZip_Password";
            this.txtZip_Password.PasswordChar = '●';
            this.txtZip_Password.Size = new System.Drawing.Size(159, 20);
            this.txtZip_Password.TabIndex = 1;
            this.txtZip_Password.UseSystemPasswordChar = true;
            // 
            // labelX21
            // 
            this.labelX21.BackColor = System.Drawing.Color.Transparent;
            this.labelX21.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.labelX21.Location = new System.Drawing.Point(10, 36);
            this.labelX21.Name = "labelX21";
            this.labelX21.Size = new System.Drawing.Size(98, 20);
            this.labelX21.TabIndex = 20;
            this.labelX21.Text = "Zip Password";
            // 
            // labelX22
            // 
            this.labelX22.BackColor = System.Drawing.Color.Transparent;
            this.labelX22.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.labelX22.Location = new System.Drawing.Point(10, 62);
            this.labelX22.Name = "labelX22";
            this.labelX22.Size = new System.Drawing.Size(98, 20);
            this.labelX22.TabIndex = 21;
            this.labelX22.Text = "Zip File Comment";
            // 
            // tbiCompressToZip
            // 
            this.tbiCompressToZip.AttachedControl = this.tbiCompressToZipPanel;
            this.tbiCompressToZip.GlobalItem = false;
            this.tbiCompressToZip.Name = "tbiCompressToZip";
            this.tbiCompressToZip.Text = "Compress to Zip";
            // 
            // tbiDeleteFilesPanel
            // 
            this.tbiDeleteFilesPanel.Controls.Add(this.btnDel_Browse);
            this.tbiDeleteFilesPanel.Controls.Add(this.txtDel_Files);
            this.tbiDeleteFilesPanel.Controls.Add(this.labelX18);
            this.tbiDeleteFilesPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tbiDeleteFilesPanel.Location = new System.Drawing.Point(0, 48);
            this.tbiDeleteFilesPanel.Name = "tbiDeleteFilesPanel";
            this.tbiDeleteFilesPanel.Size = new System.Drawing.Size(493, 339);
            this.tbiDeleteFilesPanel.TabIndex = 0;
            this.tbiDeleteFilesPanel.TabItem = this.tbiDeleteFiles;
            // 
            // btnDel_Browse
            // 
            this.btnDel_Browse.ButtonType = BrareNex.SharedControls.DialogButton.ButtonTypeEnum.Browse;
            this.btnDel_Browse.Location = new System.Drawing.Point(10, 36);
            this.btnDel_Browse.Name = "btnDel_Browse";
            this.btnDel_Browse.Size = new System.Drawing.Size(90, 28);
            this.btnDel_Browse.TabIndex = 1;
            this.btnDel_Browse.Click += new System.EventHandler(this.btnDel_Browse_Click);
            // 
            // txtDel_Files
            // 
            this.txtDel_Files.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
            this.txtDel_Files.ForeColor = System.Drawing.SystemColors.WindowText;
            this.txtDel_Files.HiddenValue = null;
            this.txtDel_Files.Location = new System.Drawing.Point(114, 10);
            this.txtDel_Files.Multiline = true;
            this.txtDel_Files.Name = "txtDel_Files";
            this.txtDel_Files.ScrollBars = System.Windows.Forms.ScrollBars.Both;
            this.txtDel_Files.Size = new System.Drawing.Size(367, 318);
            this.txtDel_Files.TabIndex = 0;
            this.txtDel_Files.WatermarkText = "Full paths and filenames of files to delete.  One per line.<br />Tags and Wildcards allowed.";
            this.txtDel_Files.WordWrap = false;
            // 
            // labelX18
            // 
            this.labelX18.BackColor = System.Drawing.Color.Transparent;
            this.labelX18.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.labelX18.Location = new System.Drawing.Point(10, 10);
            this.labelX18.Name = "labelX18";
            this.labelX18.Size = new System.Drawing.Size(98, 20);
            this.labelX18.TabIndex = 13;
            this.labelX18.Text = "Files to Delete";
            // 
            // tbiDeleteFiles
            // 
            this.tbiDeleteFiles.AttachedControl = this.tbiDeleteFilesPanel;
            this.tbiDeleteFiles.GlobalItem = false;
            this.tbiDeleteFiles.Name = "tbiDeleteFiles";
            this.tbiDeleteFiles.Text = "Delete Files";
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.btnOk);
            this.panel1.Controls.Add(this.btnCancel);
            this.panel1.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.panel1.Location = new System.Drawing.Point(0, 455);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(493, 47);
            this.panel1.TabIndex = 2;
            // 
            // panBasic
            // 
            this.panBasic.Controls.Add(this.radOnErrorContinue);
            this.panBasic.Controls.Add(this.radOnErrorBreak);
            this.panBasic.Controls.Add(this.txtTaskName);
            this.panBasic.Controls.Add(this.numTimeout);
            this.panBasic.Controls.Add(this.labelX2);
            this.panBasic.Controls.Add(this.labelX1);
            this.panBasic.Controls.Add(this.labelX4);
            this.panBasic.Dock = System.Windows.Forms.DockStyle.Top;
            this.panBasic.Location = new System.Drawing.Point(0, 0);
            this.panBasic.Name = "panBasic";
            this.panBasic.Size = new System.Drawing.Size(493, 68);
            this.panBasic.TabIndex = 0;
            // 
            // radOnErrorContinue
            // 
            this.radOnErrorContinue.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.radOnErrorContinue.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton;
            this.radOnErrorContinue.Location = new System.Drawing.Point(279, 36);
            this.radOnErrorContinue.Name = "radOnErrorContinue";
            this.radOnErrorContinue.Size = new System.Drawing.Size(145, 20);
            this.radOnErrorContinue.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.radOnErrorContinue.TabIndex = 3;
            this.radOnErrorContinue.Text = "Continue to next task";
            // 
            // radOnErrorBreak
            // 
            this.radOnErrorBreak.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.radOnErrorBreak.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton;
            this.radOnErrorBreak.Checked = true;
            this.radOnErrorBreak.CheckState = System.Windows.Forms.CheckState.Checked;
            this.radOnErrorBreak.CheckValue = "Y";
            this.radOnErrorBreak.Location = new System.Drawing.Point(114, 36);
            this.radOnErrorBreak.Name = "radOnErrorBreak";
            this.radOnErrorBreak.Size = new System.Drawing.Size(159, 20);
            this.radOnErrorBreak.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.radOnErrorBreak.TabIndex = 2;
            this.radOnErrorBreak.Text = "Stop Task list execution";
            // 
            // txtTaskName
            // 
            this.txtTaskName.ForeColor = System.Drawing.SystemColors.WindowText;
            this.txtTaskName.HiddenValue = null;
            this.txtTaskName.Location = new System.Drawing.Point(114, 10);
            this.txtTaskName.Name = "txtTaskName";
            this.txtTaskName.Size = new System.Drawing.Size(211, 20);
            this.txtTaskName.TabIndex = 0;
            // 
            // numTimeout
            // 
            this.numTimeout.BackgroundStyle.Class = "DateTimeInputBackground";
            this.numTimeout.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.numTimeout.ButtonFreeText.Shortcut = DevComponents.DotNetBar.eShortcut.F2;
            this.numTimeout.DisplayFormat = "##0 s";
            this.numTimeout.InputHorizontalAlignment = DevComponents.Editors.eHorizontalAlignment.Left;
            this.numTimeout.Location = new System.Drawing.Point(415, 10);
            this.numTimeout.MinValue = 0;
            this.numTimeout.Name = "numTimeout";
            this.numTimeout.ShowUpDown = true;
            this.numTimeout.Size = new System.Drawing.Size(64, 20);
            this.numTimeout.TabIndex = 1;
            this.numTimeout.Value = 180;
            // 
            // labelX2
            // 
            this.labelX2.BackColor = System.Drawing.Color.Transparent;
            this.labelX2.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.labelX2.Location = new System.Drawing.Point(10, 36);
            this.labelX2.Name = "labelX2";
            this.labelX2.Size = new System.Drawing.Size(98, 20);
            this.labelX2.TabIndex = 6;
            this.labelX2.Text = "If Error occurs";
            // 
            // labelX1
            // 
            this.labelX1.BackColor = System.Drawing.Color.Transparent;
            this.labelX1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.labelX1.Location = new System.Drawing.Point(10, 10);
            this.labelX1.Name = "labelX1";
            this.labelX1.Size = new System.Drawing.Size(98, 20);
            this.labelX1.TabIndex = 6;
            this.labelX1.Text = "Task Name";
            // 
            // labelX4
            // 
            this.labelX4.BackColor = System.Drawing.Color.Transparent;
            this.labelX4.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.labelX4.Location = new System.Drawing.Point(351, 10);
            this.labelX4.Name = "labelX4";
            this.labelX4.Size = new System.Drawing.Size(58, 20);
            this.labelX4.TabIndex = 6;
            this.labelX4.Text = "Timeout";
            // 
            // TaskEditor
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(493, 502);
            this.Controls.Add(this.tabMain);
            this.Controls.Add(this.panBasic);
            this.Controls.Add(this.panel1);
            this.MinimizeBox = false;
            this.Name = "TaskEditor";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Task Editor";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.TaskEditor_FormClosing);
            ((System.ComponentModel.ISupportInitialize)(this.tabMain)).EndInit();
            this.tabMain.ResumeLayout(false);
            this.tbiSqlBackupPanel.ResumeLayout(false);
            this.tbiNewPanel.ResumeLayout(false);
            this.tbiDownloadFilePanel.ResumeLayout(false);
            this.panDown_Ftp.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.txtDown_Password)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtDown_Username)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtDown_FtpFile)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtDown_Url)).EndInit();
            this.tbiFtpUploadPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.txtFtp_Files)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtFtp_Password)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtFtp_Username)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtFtp_Folder)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtFtp_Server)).EndInit();
            this.tbiExecuteSqlPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.txtSqlS_Statements)).EndInit();
            this.tbiExecuteFilePanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.txtRun_Params)).EndInit();
            this.tbiExtractZipPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.txtUnzip_FileToExtract)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtUnzip_Password)).EndInit();
            this.tbiCompressToZipPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.txtZip_Files)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtZip_Comment)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtZip_Password)).EndInit();
            this.tbiDeleteFilesPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.txtDel_Files)).EndInit();
            this.panel1.ResumeLayout(false);
            this.panBasic.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.txtTaskName)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numTimeout)).EndInit();
            this.ResumeLayout(false);
        }

        private BrareNex.SharedControls.DialogButton btnCancel;
        private BrareNex.SharedControls.DialogButton btnOk;
        private DevComponents.DotNetBar.SuperTabControl tabMain;
        private DevComponents.DotNetBar.SuperTabControlPanel tbiNewPanel;
        private DevComponents.DotNetBar.SuperTabItem tbiNew;
        private System.Windows.Forms.Panel panel1;
        private DevComponents.DotNetBar.ItemPanel panNewTypes;
        private DevComponents.DotNetBar.LabelItem lblNewPrompt;
        private DevComponents.DotNetBar.ButtonItem biNewBackupSql;
        private DevComponents.DotNetBar.ButtonItem biNewExecuteSql;
        private DevComponents.DotNetBar.ButtonItem biNewExecuteFile;
        private DevComponents.DotNetBar.ButtonItem biNewDownloadFile;
        private DevComponents.DotNetBar.ButtonItem biNewFtpUpload;
        private DevComponents.DotNetBar.ButtonItem biNewCompressToZip;
        private DevComponents.DotNetBar.ButtonItem biNewExtractZip;
        private DevComponents.DotNetBar.ButtonItem biNewDeleteFiles;
        private DevComponents.DotNetBar.SuperTabControlPanel tbiSqlBackupPanel;
        private DevComponents.DotNetBar.SuperTabItem tbiSqlBackup;
        private DevComponents.DotNetBar.SuperTabControlPanel tbiExecuteFilePanel;
        private DevComponents.DotNetBar.SuperTabItem tbiExecuteFile;
        private DevComponents.DotNetBar.SuperTabControlPanel tbiExecuteSqlPanel;
        private DevComponents.DotNetBar.SuperTabItem tbiExecuteSql;
        private DevComponents.DotNetBar.SuperTabControlPanel tbiFtpUploadPanel;
        private DevComponents.DotNetBar.SuperTabItem tbiFtpUpload;
        private DevComponents.DotNetBar.SuperTabControlPanel tbiDownloadFilePanel;
        private DevComponents.DotNetBar.SuperTabItem tbiDownloadFile;
        private DevComponents.DotNetBar.SuperTabControlPanel tbiCompressToZipPanel;
        private DevComponents.DotNetBar.SuperTabItem tbiCompressToZip;
        private DevComponents.DotNetBar.SuperTabControlPanel tbiExtractZipPanel;
        private DevComponents.DotNetBar.SuperTabItem tbiExtractZip;
        private DevComponents.DotNetBar.SuperTabControlPanel tbiDeleteFilesPanel;
        private DevComponents.DotNetBar.SuperTabItem tbiDeleteFiles;
        private System.Windows.Forms.Panel panBasic;
        private DevComponents.Editors.IntegerInput numTimeout;
        private DevComponents.DotNetBar.LabelX labelX4;
        private DevComponents.DotNetBar.Controls.CheckBoxX radOnErrorContinue;
        private DevComponents.DotNetBar.Controls.CheckBoxX radOnErrorBreak;
        private BrareNex.SharedControls.PRTextbox txtTaskName;
        private DevComponents.DotNetBar.LabelX labelX2;
        private DevComponents.DotNetBar.LabelX labelX1;
        private BrareNex.ServerAgent.Controls.SqlDatabaseSelector dbsSqlB_Source;
        private DevComponents.DotNetBar.LabelX labelX3;
        private DevComponents.DotNetBar.LabelX labelX5;
        private BrareNex.ServerAgent.Controls.TargetFileSelector txtSqlB_To;
        private BrareNex.ServerAgent.Controls.TargetFileSelector txtSqlB_Quick;
        private DevComponents.DotNetBar.LabelX labelX6;
        private DevComponents.DotNetBar.Controls.CheckBoxX radSqlB_Exec;
        private DevComponents.DotNetBar.Controls.CheckBoxX radSqlB_Smo;
        private DevComponents.DotNetBar.LabelX labelX7;
        private BrareNex.ServerAgent.Controls.SqlDatabaseSelector dbsSqlS_Target;
        private DevComponents.DotNetBar.LabelX labelX8;
        private BrareNex.SharedControls.PRComboboxButtonNew cboSqlS_Method;
        private DevComponents.DotNetBar.Controls.CheckBoxX chkSqlS_Transaction;
        private BrareNex.SharedControls.PRTextbox txtSqlS_Statements;
        private BrareNex.ServerAgent.Controls.TargetFileSelector txtSqlS_FromFile;
        private DevComponents.DotNetBar.Controls.CheckBoxX radSqlS_FromStatements;
        private DevComponents.DotNetBar.Controls.CheckBoxX radSqlS_FromFile;
        private DevComponents.DotNetBar.LabelX lblSqlS_From;
        private DevComponents.DotNetBar.LabelX labelX10;
        private DevComponents.DotNetBar.LabelX labelX9;
        private BrareNex.ServerAgent.Controls.TargetFileSelector txtRun_Program;
        private DevComponents.DotNetBar.LabelX labelX11;
        private DevComponents.DotNetBar.LabelX labelX12;
        private BrareNex.SharedControls.PRTextbox txtRun_Params;
        private DevComponents.DotNetBar.Controls.CheckBoxX chkRun_Wait;
        private DevComponents.DotNetBar.LabelX labelX13;
        private BrareNex.ServerAgent.Controls.TargetFileSelector txtUnzip_ZipFile;
        private DevComponents.DotNetBar.LabelX labelX14;
        private BrareNex.SharedControls.PRTextbox txtUnzip_Password;
        private DevComponents.DotNetBar.LabelX labelX15;
        private BrareNex.SharedControls.PRTextbox txtUnzip_FileToExtract;
        private DevComponents.DotNetBar.LabelX labelX16;
        private BrareNex.ServerAgent.Controls.TargetFileSelector txtUnzip_Target;
        private DevComponents.DotNetBar.LabelX labelX17;
        private BrareNex.SharedControls.PRTextbox txtDel_Files;
        private DevComponents.DotNetBar.LabelX labelX18;
        private BrareNex.SharedControls.DialogButton btnDel_Browse;
        private DevComponents.DotNetBar.Controls.CheckBoxX radZip_Update;
        private DevComponents.DotNetBar.Controls.CheckBoxX radZip_Overwrite;
        private BrareNex.ServerAgent.Controls.TargetFileSelector txtZip_ZipFile;
        private DevComponents.DotNetBar.LabelX labelX20;
        private BrareNex.SharedControls.PRTextbox txtZip_Comment;
        private BrareNex.SharedControls.PRTextbox txtZip_Password;
        private DevComponents.DotNetBar.LabelX labelX21;
        private DevComponents.DotNetBar.LabelX labelX22;
        private BrareNex.SharedControls.PRTextbox txtZip_Files;
        private DevComponents.DotNetBar.LabelX labelX23;
        private BrareNex.SharedControls.DialogButton btnZip_Browse;
        private DevComponents.DotNetBar.Controls.CheckBoxX radDown_WebService;
        private DevComponents.DotNetBar.Controls.CheckBoxX radDown_Ftp;
        private DevComponents.DotNetBar.Controls.CheckBoxX radDown_Url;
        private DevComponents.DotNetBar.LabelX labelX19;
        private BrareNex.SharedControls.PRTextbox txtDown_Url;
        private DevComponents.DotNetBar.LabelX lblDown_Url;
        private BrareNex.ServerAgent.Controls.TargetFileSelector txtDown_SaveTo;
        private DevComponents.DotNetBar.LabelX labelX24;
        private System.Windows.Forms.Panel panDown_Ftp;
        private BrareNex.SharedControls.PRTextbox txtDown_Password;
        private BrareNex.SharedControls.PRTextbox txtDown_Username;
        private DevComponents.DotNetBar.LabelX labelX26;
        private BrareNex.SharedControls.PRTextbox txtDown_FtpFile;
        private DevComponents.DotNetBar.LabelX labelX25;
        private BrareNex.SharedControls.PRTextbox txtFtp_Server;
        private DevComponents.DotNetBar.LabelX labelX27;
        private BrareNex.SharedControls.PRTextbox txtFtp_Password;
        private BrareNex.SharedControls.PRTextbox txtFtp_Username;
        private DevComponents.DotNetBar.LabelX labelX28;
        private BrareNex.SharedControls.PRTextbox txtFtp_Folder;
        private DevComponents.DotNetBar.LabelX labelX29;
        private DevComponents.DotNetBar.Controls.CheckBoxX chkFtp_Passive;
        private BrareNex.SharedControls.PRTextbox txtFtp_Files;
        private DevComponents.DotNetBar.LabelX labelX31;
        private DevComponents.DotNetBar.LabelX labelX30;
        private DevComponents.DotNetBar.Controls.CheckBoxX chkFtp_IgnoreErrors;
        private DevComponents.DotNetBar.Controls.CheckBoxX chkFtp_SubFolders;
        private BrareNex.SharedControls.DialogButton btnFtp_Browse;
        private DevComponents.DotNetBar.Controls.CheckBoxX chkFtp_Ssl;
        private DevComponents.DotNetBar.LabelX labelX32;
        private DevComponents.DotNetBar.Controls.CheckBoxX chkDown_Ssl;
        private DevComponents.DotNetBar.LabelX labelX33;
        private DevComponents.DotNetBar.Controls.CheckBoxX chkSqlCompress;
    }
}
