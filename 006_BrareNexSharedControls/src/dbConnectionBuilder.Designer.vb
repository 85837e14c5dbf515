<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dbConnectionBuilder
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dbConnectionBuilder))
        Me.dlgOpen = New System.Windows.Forms.OpenFileDialog()
        Me.khgSQL = New ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup()
        Me.btnConnectionString = New DevComponents.DotNetBar.ButtonX()
        Me.lblSqlUsername = New DevComponents.DotNetBar.LabelX()
        Me.LabelX8 = New DevComponents.DotNetBar.LabelX()
        Me.LabelX7 = New DevComponents.DotNetBar.LabelX()
        Me.LabelX6 = New DevComponents.DotNetBar.LabelX()
        Me.cboSqlDatabase = New PRComboboxExt()
        Me.cboSqlServer = New PRComboboxExt()
        Me.txtSqlPassword = New PRTextbox()
        Me.txtSqlUsername = New PRTextbox()
        Me.cboSqlNetLib = New PRCombobox()
        Me.cboSqlAuth = New PRCombobox()
        Me.btnTestConnect = New BrareNex.SharedControls.DialogButton()
        Me.khgGeneric = New ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup()
        Me.LabelX1 = New DevComponents.DotNetBar.LabelX()
        Me.btnBrowseGeneric = New EllipsButton()
        Me.txtSelectFile = New PRTextbox()
        Me.khgAccess = New ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup()
        Me.chkHeaderRow = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.btnLoadTextColumns = New DevComponents.DotNetBar.ButtonX()
        Me.grdTextColumns = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.btnBrowseText = New EllipsButton()
        Me.LabelX9 = New DevComponents.DotNetBar.LabelX()
        Me.LabelX5 = New DevComponents.DotNetBar.LabelX()
        Me.txtFixedText = New PRTextbox()
        Me.khgOleDB = New ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup()
        Me.txtOleDb = New PRTextbox()
        Me.btnDatalink = New BrareNex.SharedControls.DialogButton()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.khgODBC = New ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup()
        Me.txtOdbc = New PRTextbox()
        Me.cboOdbc = New PRCombobox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.tipInfo = New System.Windows.Forms.ToolTip(Me.components)
        Me.txtSqlSelect = New PRTextbox()
        Me.chkSqlAsIs = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.btnCancel = New BrareNex.SharedControls.DialogButton()
        Me.btnOk = New BrareNex.SharedControls.DialogButton()
        Me.khgSelect = New ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup()
        Me.lblSqlSelect = New DevComponents.DotNetBar.LabelX()
        Me.lblTableName = New DevComponents.DotNetBar.LabelX()
        Me.cboTableName = New PRComboboxExt()
        Me.khgText = New ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup()
        Me.btnBrowseCsv = New EllipsButton()
        Me.LabelX4 = New DevComponents.DotNetBar.LabelX()
        Me.LabelX3 = New DevComponents.DotNetBar.LabelX()
        Me.LabelX2 = New DevComponents.DotNetBar.LabelX()
        Me.chkText_AutoDetect = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.cboTextColumns = New PRCombobox()
        Me.txtText_End = New PRTextbox()
        Me.txtText_Comma = New PRTextbox()
        Me.txtText_Start = New PRTextbox()
        Me.txtCsv = New PRTextbox()
        Me.tabSub = New DevComponents.DotNetBar.SuperTabControl()
        Me.SuperTabControlPanel1 = New DevComponents.DotNetBar.SuperTabControlPanel()
        Me.tpgSQL = New DevComponents.DotNetBar.SuperTabItem()
        Me.SuperTabControlPanel4 = New DevComponents.DotNetBar.SuperTabControlPanel()
        Me.tpgText = New DevComponents.DotNetBar.SuperTabItem()
        Me.SuperTabControlPanel3 = New DevComponents.DotNetBar.SuperTabControlPanel()
        Me.tpgCSV = New DevComponents.DotNetBar.SuperTabItem()
        Me.SuperTabControlPanel6 = New DevComponents.DotNetBar.SuperTabControlPanel()
        Me.tpgODBC = New DevComponents.DotNetBar.SuperTabItem()
        Me.SuperTabControlPanel5 = New DevComponents.DotNetBar.SuperTabControlPanel()
        Me.tpgOleDB = New DevComponents.DotNetBar.SuperTabItem()
        Me.SuperTabControlPanel2 = New DevComponents.DotNetBar.SuperTabControlPanel()
        Me.tpgSelectFile = New DevComponents.DotNetBar.SuperTabItem()
        Me.panSep2 = New System.Windows.Forms.Panel()
        Me.tabMain = New DevComponents.DotNetBar.SuperTabStrip()
        Me.tbiSQLServer = New DevComponents.DotNetBar.SuperTabItem()
        Me.tbiExcel = New DevComponents.DotNetBar.SuperTabItem()
        Me.tbiCsv = New DevComponents.DotNetBar.SuperTabItem()
        Me.tbiXml = New DevComponents.DotNetBar.SuperTabItem()
        Me.tbiSqlInsert = New DevComponents.DotNetBar.SuperTabItem()
        Me.tbiText = New DevComponents.DotNetBar.SuperTabItem()
        Me.tbiJson = New DevComponents.DotNetBar.SuperTabItem()
        Me.tbiOleDb = New DevComponents.DotNetBar.SuperTabItem()
        Me.tbiOdbc = New DevComponents.DotNetBar.SuperTabItem()
        Me.tbiAccess = New DevComponents.DotNetBar.SuperTabItem()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Panel3 = New System.Windows.Forms.Panel()
        CType(Me.khgSQL, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.khgSQL.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.khgSQL.Panel.SuspendLayout()
        Me.khgSQL.SuspendLayout()
        CType(Me.cboSqlDatabase, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboSqlServer, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtSqlPassword, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtSqlUsername, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboSqlNetLib, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboSqlAuth, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.khgGeneric, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.khgGeneric.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.khgGeneric.Panel.SuspendLayout()
        Me.khgGeneric.SuspendLayout()
        CType(Me.btnBrowseGeneric, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtSelectFile, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.khgAccess, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.khgAccess.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.khgAccess.Panel.SuspendLayout()
        Me.khgAccess.SuspendLayout()
        CType(Me.grdTextColumns, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnBrowseText, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtFixedText, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.khgOleDB, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.khgOleDB.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.khgOleDB.Panel.SuspendLayout()
        Me.khgOleDB.SuspendLayout()
        CType(Me.txtOleDb, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.khgODBC, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.khgODBC.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.khgODBC.Panel.SuspendLayout()
        Me.khgODBC.SuspendLayout()
        CType(Me.txtOdbc, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboOdbc, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtSqlSelect, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.khgSelect, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.khgSelect.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.khgSelect.Panel.SuspendLayout()
        Me.khgSelect.SuspendLayout()
        CType(Me.cboTableName, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.khgText, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.khgText.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.khgText.Panel.SuspendLayout()
        Me.khgText.SuspendLayout()
        CType(Me.btnBrowseCsv, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboTextColumns, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtText_End, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtText_Comma, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtText_Start, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtCsv, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tabSub, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabSub.SuspendLayout()
        Me.SuperTabControlPanel1.SuspendLayout()
        Me.SuperTabControlPanel4.SuspendLayout()
        Me.SuperTabControlPanel3.SuspendLayout()
        Me.SuperTabControlPanel6.SuspendLayout()
        Me.SuperTabControlPanel5.SuspendLayout()
        Me.SuperTabControlPanel2.SuspendLayout()
        CType(Me.tabMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.SuspendLayout()
        '
        'dlgOpen
        '
        Me.dlgOpen.Title = "Select Data File"
        '
        'khgSQL
        '
        Me.khgSQL.Dock = System.Windows.Forms.DockStyle.Fill
        Me.khgSQL.Location = New System.Drawing.Point(0, 0)
        Me.khgSQL.Name = "khgSQL"
        Me.khgSQL.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.Office2010Blue
        '
        'khgSQL.Panel
        '
        Me.khgSQL.Panel.Controls.Add(Me.btnConnectionString)
        Me.khgSQL.Panel.Controls.Add(Me.lblSqlUsername)
        Me.khgSQL.Panel.Controls.Add(Me.LabelX8)
        Me.khgSQL.Panel.Controls.Add(Me.LabelX7)
        Me.khgSQL.Panel.Controls.Add(Me.LabelX6)
        Me.khgSQL.Panel.Controls.Add(Me.cboSqlDatabase)
        Me.khgSQL.Panel.Controls.Add(Me.cboSqlServer)
        Me.khgSQL.Panel.Controls.Add(Me.txtSqlPassword)
        Me.khgSQL.Panel.Controls.Add(Me.txtSqlUsername)
        Me.khgSQL.Panel.Controls.Add(Me.cboSqlNetLib)
        Me.khgSQL.Panel.Controls.Add(Me.cboSqlAuth)
        Me.khgSQL.Size = New System.Drawing.Size(682, 193)
        Me.khgSQL.TabIndex = 1
        Me.khgSQL.ValuesPrimary.Heading = "Microsoft SQL Server"
        Me.khgSQL.ValuesPrimary.Image = Nothing
        Me.khgSQL.ValuesSecondary.Heading = "Connect to Microsoft SQL Server 2000 or higher"
        '
        'btnConnectionString
        '
        Me.btnConnectionString.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnConnectionString.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.btnConnectionString.Location = New System.Drawing.Point(365, 95)
        Me.btnConnectionString.Name = "btnConnectionString"
        Me.btnConnectionString.Size = New System.Drawing.Size(113, 21)
        Me.btnConnectionString.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.btnConnectionString.TabIndex = 9
        Me.btnConnectionString.Text = "Connection String"
        '
        'lblSqlUsername
        '
        Me.lblSqlUsername.BackColor = System.Drawing.Color.Transparent
        Me.lblSqlUsername.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.lblSqlUsername.Location = New System.Drawing.Point(31, 69)
        Me.lblSqlUsername.Name = "lblSqlUsername"
        Me.lblSqlUsername.Size = New System.Drawing.Size(97, 21)
        Me.lblSqlUsername.TabIndex = 10
        Me.lblSqlUsername.Text = "Login Credentials"
        '
        'LabelX8
        '
        Me.LabelX8.BackColor = System.Drawing.Color.Transparent
        Me.LabelX8.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX8.Location = New System.Drawing.Point(18, 95)
        Me.LabelX8.Name = "LabelX8"
        Me.LabelX8.Size = New System.Drawing.Size(97, 21)
        Me.LabelX8.TabIndex = 10
        Me.LabelX8.Text = "Database name"
        '
        'LabelX7
        '
        Me.LabelX7.BackColor = System.Drawing.Color.Transparent
        Me.LabelX7.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX7.Location = New System.Drawing.Point(18, 42)
        Me.LabelX7.Name = "LabelX7"
        Me.LabelX7.Size = New System.Drawing.Size(97, 21)
        Me.LabelX7.TabIndex = 10
        Me.LabelX7.Text = "Log in using"
        '
        'LabelX6
        '
        Me.LabelX6.BackColor = System.Drawing.Color.Transparent
        Me.LabelX6.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX6.Location = New System.Drawing.Point(18, 15)
        Me.LabelX6.Name = "LabelX6"
        Me.LabelX6.Size = New System.Drawing.Size(97, 21)
        Me.LabelX6.TabIndex = 10
        Me.LabelX6.Text = "Server Name / IP"
        '
        'cboSqlDatabase
        '
        Me.cboSqlDatabase.BackColor = System.Drawing.Color.Transparent
        Me.cboSqlDatabase.ButtonAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.cboSqlDatabase.ButtonContextMenu = Nothing
        Me.cboSqlDatabase.ButtonImage = Nothing
        Me.cboSqlDatabase.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
        Me.cboSqlDatabase.Location = New System.Drawing.Point(134, 95)
        Me.cboSqlDatabase.Name = "cboSqlDatabase"
        Me.cboSqlDatabase.Size = New System.Drawing.Size(225, 21)
        Me.cboSqlDatabase.TabIndex = 4
        '
        'cboSqlServer
        '
        Me.cboSqlServer.BackColor = System.Drawing.Color.Transparent
        Me.cboSqlServer.ButtonAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.cboSqlServer.ButtonContextMenu = Nothing
        Me.cboSqlServer.ButtonImage = Nothing
        Me.cboSqlServer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
        Me.cboSqlServer.Location = New System.Drawing.Point(134, 15)
        Me.cboSqlServer.Name = "cboSqlServer"
        Me.cboSqlServer.Size = New System.Drawing.Size(225, 21)
        Me.cboSqlServer.TabIndex = 0
        '
        'txtSqlPassword
        '
        Me.txtSqlPassword.Enabled = False
        Me.txtSqlPassword.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtSqlPassword.HiddenValue = Nothing
        Me.txtSqlPassword.Location = New System.Drawing.Point(316, 69)
        Me.txtSqlPassword.Name = "txtSqlPassword"
        Me.txtSqlPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(9679)
        Me.txtSqlPassword.Size = New System.Drawing.Size(162, 20)
        Me.txtSqlPassword.TabIndex = 3
        Me.txtSqlPassword.UseSystemPasswordChar = True
        Me.txtSqlPassword.WatermarkText = "SQL Server Password"
        '
        'txtSqlUsername
        '
        Me.txtSqlUsername.Enabled = False
        Me.txtSqlUsername.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtSqlUsername.HiddenValue = Nothing
        Me.txtSqlUsername.Location = New System.Drawing.Point(148, 69)
        Me.txtSqlUsername.Name = "txtSqlUsername"
        Me.txtSqlUsername.Size = New System.Drawing.Size(162, 20)
        Me.txtSqlUsername.TabIndex = 2
        Me.txtSqlUsername.WatermarkText = "SQL Server Username"
        '
        'cboSqlNetLib
        '
        Me.cboSqlNetLib.BackColor = System.Drawing.Color.Transparent
        Me.cboSqlNetLib.Location = New System.Drawing.Point(365, 15)
        Me.cboSqlNetLib.Name = "cboSqlNetLib"
        Me.cboSqlNetLib.Size = New System.Drawing.Size(113, 21)
        Me.cboSqlNetLib.TabIndex = 8
        Me.cboSqlNetLib.TabStop = False
        Me.tipInfo.SetToolTip(Me.cboSqlNetLib, "Network library to use to connect to the database (optional)")
        '
        'cboSqlAuth
        '
        Me.cboSqlAuth.BackColor = System.Drawing.Color.Transparent
        Me.cboSqlAuth.Location = New System.Drawing.Point(134, 42)
        Me.cboSqlAuth.Name = "cboSqlAuth"
        Me.cboSqlAuth.Size = New System.Drawing.Size(198, 21)
        Me.cboSqlAuth.TabIndex = 1
        '
        'btnTestConnect
        '
        Me.btnTestConnect.AllowResize = True
        Me.btnTestConnect.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnTestConnect.ButtonMode = BrareNex.SharedControls.DialogButton.ButtonModeEnum.Custom
        Me.btnTestConnect.ButtonType = BrareNex.SharedControls.DialogButton.ButtonTypeEnum.Help
        Me.btnTestConnect.Location = New System.Drawing.Point(328, 8)
        Me.btnTestConnect.Name = "btnTestConnect"
        Me.btnTestConnect.Size = New System.Drawing.Size(128, 28)
        Me.btnTestConnect.TabIndex = 4
        Me.btnTestConnect.Text = " Test Connection"
        '
        'khgGeneric
        '
        Me.khgGeneric.Dock = System.Windows.Forms.DockStyle.Fill
        Me.khgGeneric.Location = New System.Drawing.Point(0, 0)
        Me.khgGeneric.Name = "khgGeneric"
        Me.khgGeneric.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.Office2010Blue
        '
        'khgGeneric.Panel
        '
        Me.khgGeneric.Panel.Controls.Add(Me.LabelX1)
        Me.khgGeneric.Panel.Controls.Add(Me.btnBrowseGeneric)
        Me.khgGeneric.Panel.Controls.Add(Me.txtSelectFile)
        Me.khgGeneric.Size = New System.Drawing.Size(682, 214)
        Me.khgGeneric.TabIndex = 5
        Me.khgGeneric.ValuesPrimary.Heading = "MS Excel Worksheet"
        Me.khgGeneric.ValuesPrimary.Image = Nothing
        Me.khgGeneric.ValuesSecondary.Heading = "  "
        '
        'LabelX1
        '
        Me.LabelX1.BackColor = System.Drawing.Color.Transparent
        Me.LabelX1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX1.Location = New System.Drawing.Point(18, 14)
        Me.LabelX1.Name = "LabelX1"
        Me.LabelX1.Size = New System.Drawing.Size(97, 21)
        Me.LabelX1.TabIndex = 7
        Me.LabelX1.Text = "File Location"
        '
        'btnBrowseGeneric
        '
        Me.btnBrowseGeneric.BackColor = System.Drawing.Color.Transparent
        Me.btnBrowseGeneric.Location = New System.Drawing.Point(471, 15)
        Me.btnBrowseGeneric.MaximumSize = New System.Drawing.Size(200, 24)
        Me.btnBrowseGeneric.MinimumSize = New System.Drawing.Size(26, 20)
        Me.btnBrowseGeneric.Name = "btnBrowseGeneric"
        Me.btnBrowseGeneric.Size = New System.Drawing.Size(26, 20)
        Me.btnBrowseGeneric.TabIndex = 6
        '
        'txtSelectFile
        '
        Me.txtSelectFile.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtSelectFile.HiddenValue = Nothing
        Me.txtSelectFile.Location = New System.Drawing.Point(121, 15)
        Me.txtSelectFile.Name = "txtSelectFile"
        Me.txtSelectFile.Size = New System.Drawing.Size(344, 20)
        Me.txtSelectFile.TabIndex = 4
        '
        'khgAccess
        '
        Me.khgAccess.Dock = System.Windows.Forms.DockStyle.Fill
        Me.khgAccess.HeaderVisibleSecondary = False
        Me.khgAccess.Location = New System.Drawing.Point(0, 0)
        Me.khgAccess.Name = "khgAccess"
        Me.khgAccess.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.Office2010Blue
        '
        'khgAccess.Panel
        '
        Me.khgAccess.Panel.Controls.Add(Me.chkHeaderRow)
        Me.khgAccess.Panel.Controls.Add(Me.btnLoadTextColumns)
        Me.khgAccess.Panel.Controls.Add(Me.grdTextColumns)
        Me.khgAccess.Panel.Controls.Add(Me.btnBrowseText)
        Me.khgAccess.Panel.Controls.Add(Me.LabelX9)
        Me.khgAccess.Panel.Controls.Add(Me.LabelX5)
        Me.khgAccess.Panel.Controls.Add(Me.txtFixedText)
        Me.khgAccess.Size = New System.Drawing.Size(682, 193)
        Me.khgAccess.TabIndex = 6
        Me.khgAccess.ValuesPrimary.Description = "Text files containing fixed-length records (space-delimited)"
        Me.khgAccess.ValuesPrimary.Heading = "Fixed-Length Text File"
        Me.khgAccess.ValuesPrimary.Image = Nothing
        Me.khgAccess.ValuesSecondary.Heading = "Text files containing fixed-length records (space-delimited)"
        '
        'chkHeaderRow
        '
        Me.chkHeaderRow.BackColor = System.Drawing.Color.Transparent
        Me.chkHeaderRow.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkHeaderRow.Location = New System.Drawing.Point(471, 73)
        Me.chkHeaderRow.Name = "chkHeaderRow"
        Me.chkHeaderRow.Size = New System.Drawing.Size(89, 32)
        Me.chkHeaderRow.Style = DevComponents.DotNetBar.eDotNetBarStyle.OfficeMobile2014
        Me.chkHeaderRow.TabIndex = 12
        Me.chkHeaderRow.Text = "File will have a Header Row"
        '
        'btnLoadTextColumns
        '
        Me.btnLoadTextColumns.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnLoadTextColumns.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.btnLoadTextColumns.Location = New System.Drawing.Point(471, 42)
        Me.btnLoadTextColumns.Name = "btnLoadTextColumns"
        Me.btnLoadTextColumns.Size = New System.Drawing.Size(89, 25)
        Me.btnLoadTextColumns.Style = DevComponents.DotNetBar.eDotNetBarStyle.OfficeMobile2014
        Me.btnLoadTextColumns.TabIndex = 11
        Me.btnLoadTextColumns.Text = "Load from File"
        '
        'grdTextColumns
        '
        Me.grdTextColumns.AllowAddNew = True
        Me.grdTextColumns.AllowDelete = True
        Me.grdTextColumns.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.Rows
        Me.grdTextColumns.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.grdTextColumns.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.Light3D
        Me.grdTextColumns.ColumnInfo = resources.GetString("grdTextColumns.ColumnInfo")
        Me.grdTextColumns.Location = New System.Drawing.Point(121, 42)
        Me.grdTextColumns.Name = "grdTextColumns"
        Me.grdTextColumns.Rows.Count = 2
        Me.grdTextColumns.Rows.DefaultSize = 19
        Me.grdTextColumns.Size = New System.Drawing.Size(344, 114)
        Me.grdTextColumns.TabIndex = 10
        Me.grdTextColumns.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2007Blue
        '
        'btnBrowseText
        '
        Me.btnBrowseText.BackColor = System.Drawing.Color.Transparent
        Me.btnBrowseText.Location = New System.Drawing.Point(471, 15)
        Me.btnBrowseText.MaximumSize = New System.Drawing.Size(200, 24)
        Me.btnBrowseText.MinimumSize = New System.Drawing.Size(26, 20)
        Me.btnBrowseText.Name = "btnBrowseText"
        Me.btnBrowseText.Size = New System.Drawing.Size(26, 20)
        Me.btnBrowseText.TabIndex = 9
        '
        'LabelX9
        '
        Me.LabelX9.BackColor = System.Drawing.Color.Transparent
        Me.LabelX9.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX9.Location = New System.Drawing.Point(18, 42)
        Me.LabelX9.Name = "LabelX9"
        Me.LabelX9.Size = New System.Drawing.Size(97, 21)
        Me.LabelX9.TabIndex = 8
        Me.LabelX9.Text = "Columns"
        '
        'LabelX5
        '
        Me.LabelX5.BackColor = System.Drawing.Color.Transparent
        Me.LabelX5.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX5.Location = New System.Drawing.Point(18, 14)
        Me.LabelX5.Name = "LabelX5"
        Me.LabelX5.Size = New System.Drawing.Size(97, 21)
        Me.LabelX5.TabIndex = 8
        Me.LabelX5.Text = "File Location"
        '
        'txtFixedText
        '
        Me.txtFixedText.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtFixedText.HiddenValue = Nothing
        Me.txtFixedText.Location = New System.Drawing.Point(121, 15)
        Me.txtFixedText.Name = "txtFixedText"
        Me.txtFixedText.Size = New System.Drawing.Size(344, 20)
        Me.txtFixedText.TabIndex = 1
        '
        'khgOleDB
        '
        Me.khgOleDB.Dock = System.Windows.Forms.DockStyle.Fill
        Me.khgOleDB.Location = New System.Drawing.Point(0, 0)
        Me.khgOleDB.Name = "khgOleDB"
        Me.khgOleDB.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.Office2010Blue
        '
        'khgOleDB.Panel
        '
        Me.khgOleDB.Panel.Controls.Add(Me.txtOleDb)
        Me.khgOleDB.Panel.Controls.Add(Me.btnDatalink)
        Me.khgOleDB.Panel.Controls.Add(Me.Label3)
        Me.khgOleDB.Size = New System.Drawing.Size(682, 214)
        Me.khgOleDB.TabIndex = 7
        Me.khgOleDB.ValuesPrimary.Heading = "OLE DB Database Connection"
        Me.khgOleDB.ValuesPrimary.Image = Nothing
        Me.khgOleDB.ValuesSecondary.Heading = "Connect to a database via OLE DB"
        '
        'txtOleDb
        '
        Me.txtOleDb.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtOleDb.HiddenValue = Nothing
        Me.txtOleDb.Location = New System.Drawing.Point(15, 31)
        Me.txtOleDb.Name = "txtOleDb"
        Me.txtOleDb.Size = New System.Drawing.Size(476, 20)
        Me.txtOleDb.TabIndex = 1
        '
        'btnDatalink
        '
        Me.btnDatalink.ButtonType = BrareNex.SharedControls.DialogButton.ButtonTypeEnum.Open
        Me.btnDatalink.Location = New System.Drawing.Point(401, 57)
        Me.btnDatalink.Name = "btnDatalink"
        Me.btnDatalink.Size = New System.Drawing.Size(90, 28)
        Me.btnDatalink.TabIndex = 2
        Me.btnDatalink.Text = "Datalink"
        Me.tipInfo.SetToolTip(Me.btnDatalink, "Open a Datalink file containing connection information.")
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(15, 15)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(91, 13)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Connection String"
        '
        'khgODBC
        '
        Me.khgODBC.Dock = System.Windows.Forms.DockStyle.Fill
        Me.khgODBC.Location = New System.Drawing.Point(0, 0)
        Me.khgODBC.Name = "khgODBC"
        Me.khgODBC.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.Office2010Blue
        '
        'khgODBC.Panel
        '
        Me.khgODBC.Panel.Controls.Add(Me.txtOdbc)
        Me.khgODBC.Panel.Controls.Add(Me.cboOdbc)
        Me.khgODBC.Panel.Controls.Add(Me.Label4)
        Me.khgODBC.Size = New System.Drawing.Size(682, 214)
        Me.khgODBC.TabIndex = 8
        Me.khgODBC.ValuesPrimary.Heading = "ODBC Database Connection"
        Me.khgODBC.ValuesPrimary.Image = Nothing
        Me.khgODBC.ValuesSecondary.Heading = "Connect to a database using ODBC"
        '
        'txtOdbc
        '
        Me.txtOdbc.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtOdbc.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtOdbc.HiddenValue = Nothing
        Me.txtOdbc.Location = New System.Drawing.Point(15, 68)
        Me.txtOdbc.Name = "txtOdbc"
        Me.txtOdbc.Size = New System.Drawing.Size(648, 20)
        Me.txtOdbc.TabIndex = 3
        '
        'cboOdbc
        '
        Me.cboOdbc.BackColor = System.Drawing.Color.Transparent
        Me.cboOdbc.Location = New System.Drawing.Point(15, 15)
        Me.cboOdbc.Name = "cboOdbc"
        Me.cboOdbc.Size = New System.Drawing.Size(197, 21)
        Me.cboOdbc.Sorted = True
        Me.cboOdbc.TabIndex = 4
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Location = New System.Drawing.Point(15, 49)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(91, 13)
        Me.Label4.TabIndex = 2
        Me.Label4.Text = "Connection String"
        '
        'tipInfo
        '
        Me.tipInfo.IsBalloon = True
        Me.tipInfo.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.tipInfo.ToolTipTitle = "Quick Help"
        '
        'txtSqlSelect
        '
        Me.txtSqlSelect.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSqlSelect.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtSqlSelect.HiddenValue = Nothing
        Me.txtSqlSelect.Location = New System.Drawing.Point(134, 37)
        Me.txtSqlSelect.Multiline = True
        Me.txtSqlSelect.Name = "txtSqlSelect"
        Me.txtSqlSelect.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtSqlSelect.Size = New System.Drawing.Size(535, 112)
        Me.txtSqlSelect.TabIndex = 2
        Me.tipInfo.SetToolTip(Me.txtSqlSelect, resources.GetString("txtSqlSelect.ToolTip"))
        '
        'chkSqlAsIs
        '
        Me.chkSqlAsIs.BackColor = System.Drawing.Color.Transparent
        Me.chkSqlAsIs.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkSqlAsIs.Location = New System.Drawing.Point(365, 10)
        Me.chkSqlAsIs.Name = "chkSqlAsIs"
        Me.chkSqlAsIs.Size = New System.Drawing.Size(57, 21)
        Me.chkSqlAsIs.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.chkSqlAsIs.TabIndex = 2
        Me.chkSqlAsIs.Text = "As Is"
        Me.tipInfo.SetToolTip(Me.chkSqlAsIs, resources.GetString("chkSqlAsIs.ToolTip"))
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.ButtonType = BrareNex.SharedControls.DialogButton.ButtonTypeEnum.Cancel
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(12, 8)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(90, 28)
        Me.btnCancel.TabIndex = 5
        '
        'btnOk
        '
        Me.btnOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOk.ButtonType = BrareNex.SharedControls.DialogButton.ButtonTypeEnum.Ok
        Me.btnOk.Location = New System.Drawing.Point(691, 8)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(90, 28)
        Me.btnOk.TabIndex = 3
        '
        'khgSelect
        '
        Me.khgSelect.Dock = System.Windows.Forms.DockStyle.Fill
        Me.khgSelect.Location = New System.Drawing.Point(0, 224)
        Me.khgSelect.Name = "khgSelect"
        Me.khgSelect.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.Office2010Blue
        '
        'khgSelect.Panel
        '
        Me.khgSelect.Panel.Controls.Add(Me.lblSqlSelect)
        Me.khgSelect.Panel.Controls.Add(Me.lblTableName)
        Me.khgSelect.Panel.Controls.Add(Me.chkSqlAsIs)
        Me.khgSelect.Panel.Controls.Add(Me.cboTableName)
        Me.khgSelect.Panel.Controls.Add(Me.txtSqlSelect)
        Me.khgSelect.Size = New System.Drawing.Size(682, 209)
        Me.khgSelect.StateCommon.HeaderPrimary.Content.ShortText.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.khgSelect.TabIndex = 2
        Me.khgSelect.ValuesPrimary.Heading = "Record Source"
        Me.khgSelect.ValuesPrimary.Image = Nothing
        Me.khgSelect.ValuesSecondary.Heading = "Specify where records will come from (Table, View, Worksheet or SQL Statement)"
        '
        'lblSqlSelect
        '
        Me.lblSqlSelect.BackColor = System.Drawing.Color.Transparent
        Me.lblSqlSelect.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.lblSqlSelect.Location = New System.Drawing.Point(18, 37)
        Me.lblSqlSelect.Name = "lblSqlSelect"
        Me.lblSqlSelect.Size = New System.Drawing.Size(97, 21)
        Me.lblSqlSelect.TabIndex = 10
        Me.lblSqlSelect.Text = "SQL Statement"
        '
        'lblTableName
        '
        Me.lblTableName.BackColor = System.Drawing.Color.Transparent
        Me.lblTableName.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.lblTableName.Location = New System.Drawing.Point(18, 10)
        Me.lblTableName.Name = "lblTableName"
        Me.lblTableName.Size = New System.Drawing.Size(97, 21)
        Me.lblTableName.TabIndex = 10
        Me.lblTableName.Text = "Table / View"
        '
        'cboTableName
        '
        Me.cboTableName.BackColor = System.Drawing.Color.Transparent
        Me.cboTableName.ButtonAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.cboTableName.ButtonContextMenu = Nothing
        Me.cboTableName.ButtonImage = Nothing
        Me.cboTableName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
        Me.cboTableName.Location = New System.Drawing.Point(134, 10)
        Me.cboTableName.Name = "cboTableName"
        Me.cboTableName.Size = New System.Drawing.Size(225, 21)
        Me.cboTableName.TabIndex = 9
        '
        'khgText
        '
        Me.khgText.Dock = System.Windows.Forms.DockStyle.Fill
        Me.khgText.Location = New System.Drawing.Point(0, 0)
        Me.khgText.Name = "khgText"
        Me.khgText.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.Office2010Blue
        '
        'khgText.Panel
        '
        Me.khgText.Panel.Controls.Add(Me.btnBrowseCsv)
        Me.khgText.Panel.Controls.Add(Me.LabelX4)
        Me.khgText.Panel.Controls.Add(Me.LabelX3)
        Me.khgText.Panel.Controls.Add(Me.LabelX2)
        Me.khgText.Panel.Controls.Add(Me.chkText_AutoDetect)
        Me.khgText.Panel.Controls.Add(Me.cboTextColumns)
        Me.khgText.Panel.Controls.Add(Me.txtText_End)
        Me.khgText.Panel.Controls.Add(Me.txtText_Comma)
        Me.khgText.Panel.Controls.Add(Me.txtText_Start)
        Me.khgText.Panel.Controls.Add(Me.txtCsv)
        Me.khgText.Size = New System.Drawing.Size(682, 193)
        Me.khgText.TabIndex = 10
        Me.khgText.ValuesPrimary.Heading = "CSV / Delimited Text File"
        Me.khgText.ValuesPrimary.Image = Nothing
        Me.khgText.ValuesSecondary.Heading = "Connect to a CSV / Delimited file"
        '
        'btnBrowseCsv
        '
        Me.btnBrowseCsv.BackColor = System.Drawing.Color.Transparent
        Me.btnBrowseCsv.Location = New System.Drawing.Point(471, 15)
        Me.btnBrowseCsv.MaximumSize = New System.Drawing.Size(200, 24)
        Me.btnBrowseCsv.MinimumSize = New System.Drawing.Size(26, 20)
        Me.btnBrowseCsv.Name = "btnBrowseCsv"
        Me.btnBrowseCsv.Size = New System.Drawing.Size(26, 20)
        Me.btnBrowseCsv.TabIndex = 11
        '
        'LabelX4
        '
        Me.LabelX4.BackColor = System.Drawing.Color.Transparent
        Me.LabelX4.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX4.Location = New System.Drawing.Point(18, 68)
        Me.LabelX4.Name = "LabelX4"
        Me.LabelX4.Size = New System.Drawing.Size(97, 21)
        Me.LabelX4.TabIndex = 10
        Me.LabelX4.Text = "Delimiters"
        '
        'LabelX3
        '
        Me.LabelX3.BackColor = System.Drawing.Color.Transparent
        Me.LabelX3.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX3.Location = New System.Drawing.Point(18, 41)
        Me.LabelX3.Name = "LabelX3"
        Me.LabelX3.Size = New System.Drawing.Size(97, 21)
        Me.LabelX3.TabIndex = 9
        Me.LabelX3.Text = "Column Dividers"
        '
        'LabelX2
        '
        Me.LabelX2.BackColor = System.Drawing.Color.Transparent
        Me.LabelX2.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX2.Location = New System.Drawing.Point(18, 14)
        Me.LabelX2.Name = "LabelX2"
        Me.LabelX2.Size = New System.Drawing.Size(97, 21)
        Me.LabelX2.TabIndex = 8
        Me.LabelX2.Text = "File Location"
        '
        'chkText_AutoDetect
        '
        Me.chkText_AutoDetect.BackColor = System.Drawing.Color.Transparent
        Me.chkText_AutoDetect.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkText_AutoDetect.Checked = True
        Me.chkText_AutoDetect.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkText_AutoDetect.CheckValue = "Y"
        Me.chkText_AutoDetect.Location = New System.Drawing.Point(374, 68)
        Me.chkText_AutoDetect.Name = "chkText_AutoDetect"
        Me.chkText_AutoDetect.Size = New System.Drawing.Size(91, 20)
        Me.chkText_AutoDetect.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.chkText_AutoDetect.TabIndex = 2
        Me.chkText_AutoDetect.Text = "Auto Detect"
        '
        'cboTextColumns
        '
        Me.cboTextColumns.BackColor = System.Drawing.Color.Transparent
        Me.cboTextColumns.Location = New System.Drawing.Point(121, 41)
        Me.cboTextColumns.Name = "cboTextColumns"
        Me.cboTextColumns.Size = New System.Drawing.Size(344, 21)
        Me.cboTextColumns.TabIndex = 2
        '
        'txtText_End
        '
        Me.txtText_End.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtText_End.HiddenValue = Nothing
        Me.txtText_End.Location = New System.Drawing.Point(219, 68)
        Me.txtText_End.Name = "txtText_End"
        Me.txtText_End.Size = New System.Drawing.Size(43, 20)
        Me.txtText_End.TabIndex = 5
        '
        'txtText_Comma
        '
        Me.txtText_Comma.AcceptsTab = True
        Me.txtText_Comma.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtText_Comma.HiddenValue = Nothing
        Me.txtText_Comma.Location = New System.Drawing.Point(170, 68)
        Me.txtText_Comma.Name = "txtText_Comma"
        Me.txtText_Comma.Size = New System.Drawing.Size(43, 20)
        Me.txtText_Comma.TabIndex = 4
        '
        'txtText_Start
        '
        Me.txtText_Start.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtText_Start.HiddenValue = Nothing
        Me.txtText_Start.Location = New System.Drawing.Point(121, 68)
        Me.txtText_Start.Name = "txtText_Start"
        Me.txtText_Start.Size = New System.Drawing.Size(43, 20)
        Me.txtText_Start.TabIndex = 3
        '
        'txtCsv
        '
        Me.txtCsv.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtCsv.HiddenValue = Nothing
        Me.txtCsv.Location = New System.Drawing.Point(121, 15)
        Me.txtCsv.Name = "txtCsv"
        Me.txtCsv.Size = New System.Drawing.Size(344, 20)
        Me.txtCsv.TabIndex = 0
        '
        'tabSub
        '
        Me.tabSub.BackColor = System.Drawing.Color.White
        '
        '
        '
        Me.tabSub.ControlBox.CloseBox.Name = ""
        '
        '
        '
        Me.tabSub.ControlBox.MenuBox.Name = ""
        Me.tabSub.ControlBox.Name = ""
        Me.tabSub.ControlBox.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.tabSub.ControlBox.MenuBox, Me.tabSub.ControlBox.CloseBox})
        Me.tabSub.Controls.Add(Me.SuperTabControlPanel4)
        Me.tabSub.Controls.Add(Me.SuperTabControlPanel1)
        Me.tabSub.Controls.Add(Me.SuperTabControlPanel3)
        Me.tabSub.Controls.Add(Me.SuperTabControlPanel6)
        Me.tabSub.Controls.Add(Me.SuperTabControlPanel5)
        Me.tabSub.Controls.Add(Me.SuperTabControlPanel2)
        Me.tabSub.Dock = System.Windows.Forms.DockStyle.Top
        Me.tabSub.ForeColor = System.Drawing.Color.Black
        Me.tabSub.Location = New System.Drawing.Point(0, 0)
        Me.tabSub.Name = "tabSub"
        Me.tabSub.ReorderTabsEnabled = False
        Me.tabSub.SelectedTabFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.tabSub.SelectedTabIndex = 0
        Me.tabSub.Size = New System.Drawing.Size(682, 216)
        Me.tabSub.TabFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tabSub.TabIndex = 0
        Me.tabSub.Tabs.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.tpgSQL, Me.tpgCSV, Me.tpgSelectFile, Me.tpgText, Me.tpgOleDB, Me.tpgODBC})
        Me.tabSub.TabStyle = DevComponents.DotNetBar.eSuperTabStyle.Office2010BackstageBlue
        Me.tabSub.TabsVisible = False
        Me.tabSub.Text = "SuperTabControl1"
        '
        'SuperTabControlPanel1
        '
        Me.SuperTabControlPanel1.Controls.Add(Me.khgSQL)
        Me.SuperTabControlPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SuperTabControlPanel1.Location = New System.Drawing.Point(0, 23)
        Me.SuperTabControlPanel1.Name = "SuperTabControlPanel1"
        Me.SuperTabControlPanel1.Size = New System.Drawing.Size(682, 193)
        Me.SuperTabControlPanel1.TabIndex = 1
        Me.SuperTabControlPanel1.TabItem = Me.tpgSQL
        '
        'tpgSQL
        '
        Me.tpgSQL.AttachedControl = Me.SuperTabControlPanel1
        Me.tpgSQL.CanCustomize = False
        Me.tpgSQL.GlobalItem = False
        Me.tpgSQL.Name = "tpgSQL"
        Me.tpgSQL.Text = "SQL Server"
        '
        'SuperTabControlPanel4
        '
        Me.SuperTabControlPanel4.Controls.Add(Me.khgAccess)
        Me.SuperTabControlPanel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SuperTabControlPanel4.Location = New System.Drawing.Point(0, 23)
        Me.SuperTabControlPanel4.Name = "SuperTabControlPanel4"
        Me.SuperTabControlPanel4.Size = New System.Drawing.Size(682, 193)
        Me.SuperTabControlPanel4.TabIndex = 0
        Me.SuperTabControlPanel4.TabItem = Me.tpgText
        '
        'tpgText
        '
        Me.tpgText.AttachedControl = Me.SuperTabControlPanel4
        Me.tpgText.GlobalItem = False
        Me.tpgText.Name = "tpgText"
        Me.tpgText.Text = "Fixed Length Text"
        '
        'SuperTabControlPanel3
        '
        Me.SuperTabControlPanel3.Controls.Add(Me.khgText)
        Me.SuperTabControlPanel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SuperTabControlPanel3.Location = New System.Drawing.Point(0, 23)
        Me.SuperTabControlPanel3.Name = "SuperTabControlPanel3"
        Me.SuperTabControlPanel3.Size = New System.Drawing.Size(682, 193)
        Me.SuperTabControlPanel3.TabIndex = 0
        Me.SuperTabControlPanel3.TabItem = Me.tpgCSV
        '
        'tpgCSV
        '
        Me.tpgCSV.AttachedControl = Me.SuperTabControlPanel3
        Me.tpgCSV.CanCustomize = False
        Me.tpgCSV.GlobalItem = False
        Me.tpgCSV.Name = "tpgCSV"
        Me.tpgCSV.Text = "CSV"
        '
        'SuperTabControlPanel6
        '
        Me.SuperTabControlPanel6.Controls.Add(Me.khgODBC)
        Me.SuperTabControlPanel6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SuperTabControlPanel6.Location = New System.Drawing.Point(0, 23)
        Me.SuperTabControlPanel6.Name = "SuperTabControlPanel6"
        Me.SuperTabControlPanel6.Size = New System.Drawing.Size(682, 214)
        Me.SuperTabControlPanel6.TabIndex = 0
        Me.SuperTabControlPanel6.TabItem = Me.tpgODBC
        '
        'tpgODBC
        '
        Me.tpgODBC.AttachedControl = Me.SuperTabControlPanel6
        Me.tpgODBC.GlobalItem = False
        Me.tpgODBC.Name = "tpgODBC"
        Me.tpgODBC.Text = "ODBC"
        '
        'SuperTabControlPanel5
        '
        Me.SuperTabControlPanel5.Controls.Add(Me.khgOleDB)
        Me.SuperTabControlPanel5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SuperTabControlPanel5.Location = New System.Drawing.Point(0, 23)
        Me.SuperTabControlPanel5.Name = "SuperTabControlPanel5"
        Me.SuperTabControlPanel5.Size = New System.Drawing.Size(682, 214)
        Me.SuperTabControlPanel5.TabIndex = 0
        Me.SuperTabControlPanel5.TabItem = Me.tpgOleDB
        '
        'tpgOleDB
        '
        Me.tpgOleDB.AttachedControl = Me.SuperTabControlPanel5
        Me.tpgOleDB.GlobalItem = False
        Me.tpgOleDB.Name = "tpgOleDB"
        Me.tpgOleDB.Text = "Ole DB"
        '
        'SuperTabControlPanel2
        '
        Me.SuperTabControlPanel2.Controls.Add(Me.khgGeneric)
        Me.SuperTabControlPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SuperTabControlPanel2.Location = New System.Drawing.Point(0, 23)
        Me.SuperTabControlPanel2.Name = "SuperTabControlPanel2"
        Me.SuperTabControlPanel2.Size = New System.Drawing.Size(682, 214)
        Me.SuperTabControlPanel2.TabIndex = 0
        Me.SuperTabControlPanel2.TabItem = Me.tpgSelectFile
        '
        'tpgSelectFile
        '
        Me.tpgSelectFile.AttachedControl = Me.SuperTabControlPanel2
        Me.tpgSelectFile.GlobalItem = False
        Me.tpgSelectFile.Name = "tpgSelectFile"
        Me.tpgSelectFile.Text = "Select File"
        '
        'panSep2
        '
        Me.panSep2.Dock = System.Windows.Forms.DockStyle.Top
        Me.panSep2.Location = New System.Drawing.Point(0, 216)
        Me.panSep2.Name = "panSep2"
        Me.panSep2.Size = New System.Drawing.Size(682, 8)
        Me.panSep2.TabIndex = 13
        '
        'tabMain
        '
        Me.tabMain.AutoSelectAttachedControl = False
        Me.tabMain.BackColor = System.Drawing.Color.White
        Me.tabMain.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.tabMain.ContainerControlProcessDialogKey = True
        '
        '
        '
        Me.tabMain.ControlBox.CloseBox.Name = ""
        '
        '
        '
        Me.tabMain.ControlBox.MenuBox.Name = ""
        Me.tabMain.ControlBox.Name = ""
        Me.tabMain.ControlBox.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.tabMain.ControlBox.MenuBox, Me.tabMain.ControlBox.CloseBox})
        Me.tabMain.ControlBox.Visible = False
        Me.tabMain.Dock = System.Windows.Forms.DockStyle.Left
        Me.tabMain.ForeColor = System.Drawing.Color.Black
        Me.tabMain.Location = New System.Drawing.Point(0, 0)
        Me.tabMain.Name = "tabMain"
        Me.tabMain.ReorderTabsEnabled = False
        Me.tabMain.SelectedTabFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.tabMain.SelectedTabIndex = 0
        Me.tabMain.Size = New System.Drawing.Size(111, 433)
        Me.tabMain.TabAlignment = DevComponents.DotNetBar.eTabStripAlignment.Left
        Me.tabMain.TabCloseButtonHot = Nothing
        Me.tabMain.TabFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tabMain.TabIndex = 0
        Me.tabMain.Tabs.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.tbiSQLServer, Me.tbiExcel, Me.tbiCsv, Me.tbiXml, Me.tbiSqlInsert, Me.tbiText, Me.tbiJson, Me.tbiOleDb, Me.tbiOdbc, Me.tbiAccess})
        Me.tabMain.TabStyle = DevComponents.DotNetBar.eSuperTabStyle.Office2010BackstageBlue
        Me.tabMain.Text = "SuperTabStrip1"
        '
        'tbiSQLServer
        '
        Me.tbiSQLServer.GlobalItem = False
        Me.tbiSQLServer.Name = "tbiSQLServer"
        Me.tbiSQLServer.Text = "SQL Server"
        '
        'tbiExcel
        '
        Me.tbiExcel.GlobalItem = False
        Me.tbiExcel.Name = "tbiExcel"
        Me.tbiExcel.Text = "Excel Workbook"
        '
        'tbiCsv
        '
        Me.tbiCsv.GlobalItem = False
        Me.tbiCsv.Name = "tbiCsv"
        Me.tbiCsv.Text = "Delimited / CSV"
        '
        'tbiXml
        '
        Me.tbiXml.GlobalItem = False
        Me.tbiXml.Name = "tbiXml"
        Me.tbiXml.Text = "XML"
        '
        'tbiSqlInsert
        '
        Me.tbiSqlInsert.GlobalItem = False
        Me.tbiSqlInsert.Name = "tbiSqlInsert"
        Me.tbiSqlInsert.Text = "SQL Insert<br />Statements"
        '
        'tbiText
        '
        Me.tbiText.GlobalItem = False
        Me.tbiText.Name = "tbiText"
        Me.tbiText.Text = "Fixed-Length<br />Text"
        '
        'tbiJson
        '
        Me.tbiJson.GlobalItem = False
        Me.tbiJson.Name = "tbiJson"
        Me.tbiJson.Text = "Json Data"
        '
        'tbiOleDb
        '
        Me.tbiOleDb.GlobalItem = False
        Me.tbiOleDb.Name = "tbiOleDb"
        Me.tbiOleDb.Text = "Ole Db"
        '
        'tbiOdbc
        '
        Me.tbiOdbc.GlobalItem = False
        Me.tbiOdbc.Name = "tbiOdbc"
        Me.tbiOdbc.Text = "ODBC Source"
        '
        'tbiAccess
        '
        Me.tbiAccess.GlobalItem = False
        Me.tbiAccess.Name = "tbiAccess"
        Me.tbiAccess.Text = "Access Database"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.btnOk)
        Me.Panel2.Controls.Add(Me.btnCancel)
        Me.Panel2.Controls.Add(Me.btnTestConnect)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel2.Location = New System.Drawing.Point(0, 433)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(793, 48)
        Me.Panel2.TabIndex = 2
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.khgSelect)
        Me.Panel3.Controls.Add(Me.panSep2)
        Me.Panel3.Controls.Add(Me.tabSub)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(111, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(682, 433)
        Me.Panel3.TabIndex = 1
        '
        'dbConnectionBuilder
        '
        Me.AcceptButton = Me.btnOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(793, 481)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.tabMain)
        Me.Controls.Add(Me.Panel2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "dbConnectionBuilder"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Database Connection Setup"
        CType(Me.khgSQL.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.khgSQL.Panel.ResumeLayout(False)
        CType(Me.khgSQL, System.ComponentModel.ISupportInitialize).EndInit()
        Me.khgSQL.ResumeLayout(False)
        CType(Me.cboSqlDatabase, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboSqlServer, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtSqlPassword, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtSqlUsername, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboSqlNetLib, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboSqlAuth, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.khgGeneric.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.khgGeneric.Panel.ResumeLayout(False)
        CType(Me.khgGeneric, System.ComponentModel.ISupportInitialize).EndInit()
        Me.khgGeneric.ResumeLayout(False)
        CType(Me.btnBrowseGeneric, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtSelectFile, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.khgAccess.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.khgAccess.Panel.ResumeLayout(False)
        CType(Me.khgAccess, System.ComponentModel.ISupportInitialize).EndInit()
        Me.khgAccess.ResumeLayout(False)
        CType(Me.grdTextColumns, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnBrowseText, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtFixedText, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.khgOleDB.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.khgOleDB.Panel.ResumeLayout(False)
        Me.khgOleDB.Panel.PerformLayout()
        CType(Me.khgOleDB, System.ComponentModel.ISupportInitialize).EndInit()
        Me.khgOleDB.ResumeLayout(False)
        CType(Me.txtOleDb, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.khgODBC.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.khgODBC.Panel.ResumeLayout(False)
        Me.khgODBC.Panel.PerformLayout()
        CType(Me.khgODBC, System.ComponentModel.ISupportInitialize).EndInit()
        Me.khgODBC.ResumeLayout(False)
        CType(Me.txtOdbc, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboOdbc, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtSqlSelect, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.khgSelect.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.khgSelect.Panel.ResumeLayout(False)
        CType(Me.khgSelect, System.ComponentModel.ISupportInitialize).EndInit()
        Me.khgSelect.ResumeLayout(False)
        CType(Me.cboTableName, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.khgText.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.khgText.Panel.ResumeLayout(False)
        CType(Me.khgText, System.ComponentModel.ISupportInitialize).EndInit()
        Me.khgText.ResumeLayout(False)
        CType(Me.btnBrowseCsv, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboTextColumns, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtText_End, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtText_Comma, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtText_Start, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtCsv, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tabSub, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabSub.ResumeLayout(False)
        Me.SuperTabControlPanel1.ResumeLayout(False)
        Me.SuperTabControlPanel4.ResumeLayout(False)
        Me.SuperTabControlPanel3.ResumeLayout(False)
        Me.SuperTabControlPanel6.ResumeLayout(False)
        Me.SuperTabControlPanel5.ResumeLayout(False)
        Me.SuperTabControlPanel2.ResumeLayout(False)
        CType(Me.tabMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnOk As BrareNex.SharedControls.DialogButton
    Friend WithEvents btnCancel As BrareNex.SharedControls.DialogButton
    Friend WithEvents dlgOpen As System.Windows.Forms.OpenFileDialog
    Friend WithEvents khgSQL As ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup
    Friend WithEvents khgGeneric As ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup
    Friend WithEvents khgAccess As ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup
    Friend WithEvents khgOleDB As ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup
    Friend WithEvents khgODBC As ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents tipInfo As System.Windows.Forms.ToolTip
    Friend WithEvents cboSqlAuth As PRCombobox
    Friend WithEvents cboSqlNetLib As PRCombobox
    Friend WithEvents btnTestConnect As BrareNex.SharedControls.DialogButton
    Friend WithEvents cboOdbc As PRCombobox
    Friend WithEvents khgSelect As ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup
    Friend WithEvents btnDatalink As BrareNex.SharedControls.DialogButton
    Friend WithEvents txtSqlUsername As PRTextbox
    Friend WithEvents txtSqlPassword As PRTextbox
    Friend WithEvents txtSqlSelect As PRTextbox
    Friend WithEvents txtSelectFile As PRTextbox
    Friend WithEvents txtFixedText As PRTextbox
    Friend WithEvents txtOleDb As PRTextbox
    Friend WithEvents txtOdbc As PRTextbox
    Friend WithEvents khgText As ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup
    Friend WithEvents txtCsv As PRTextbox
    Friend WithEvents cboTextColumns As PRCombobox
    Friend WithEvents txtText_End As PRTextbox
    Friend WithEvents txtText_Comma As PRTextbox
    Friend WithEvents txtText_Start As PRTextbox
    Friend WithEvents tabSub As DevComponents.DotNetBar.SuperTabControl
    Friend WithEvents SuperTabControlPanel1 As DevComponents.DotNetBar.SuperTabControlPanel
    Friend WithEvents tpgSQL As DevComponents.DotNetBar.SuperTabItem
    Friend WithEvents SuperTabControlPanel2 As DevComponents.DotNetBar.SuperTabControlPanel
    Friend WithEvents tpgSelectFile As DevComponents.DotNetBar.SuperTabItem
    Friend WithEvents SuperTabControlPanel3 As DevComponents.DotNetBar.SuperTabControlPanel
    Friend WithEvents tpgCSV As DevComponents.DotNetBar.SuperTabItem
    Friend WithEvents SuperTabControlPanel4 As DevComponents.DotNetBar.SuperTabControlPanel
    Friend WithEvents tpgText As DevComponents.DotNetBar.SuperTabItem
    Friend WithEvents SuperTabControlPanel5 As DevComponents.DotNetBar.SuperTabControlPanel
    Friend WithEvents tpgOleDB As DevComponents.DotNetBar.SuperTabItem
    Friend WithEvents SuperTabControlPanel6 As DevComponents.DotNetBar.SuperTabControlPanel
    Friend WithEvents tpgODBC As DevComponents.DotNetBar.SuperTabItem
    Friend WithEvents panSep2 As System.Windows.Forms.Panel
    Friend WithEvents cboSqlDatabase As PRComboboxExt
    Friend WithEvents cboSqlServer As PRComboboxExt
    Friend WithEvents cboTableName As PRComboboxExt
    Friend WithEvents btnConnectionString As DevComponents.DotNetBar.ButtonX
    Friend WithEvents chkSqlAsIs As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents chkText_AutoDetect As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents tabMain As DevComponents.DotNetBar.SuperTabStrip
    Friend WithEvents tbiSQLServer As DevComponents.DotNetBar.SuperTabItem
    Friend WithEvents tbiCsv As DevComponents.DotNetBar.SuperTabItem
    Friend WithEvents tbiExcel As DevComponents.DotNetBar.SuperTabItem
    Friend WithEvents tbiXml As DevComponents.DotNetBar.SuperTabItem
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents tbiSqlInsert As DevComponents.DotNetBar.SuperTabItem
    Friend WithEvents tbiText As DevComponents.DotNetBar.SuperTabItem
    Friend WithEvents tbiAccess As DevComponents.DotNetBar.SuperTabItem
    Friend WithEvents tbiOleDb As DevComponents.DotNetBar.SuperTabItem
    Friend WithEvents tbiOdbc As DevComponents.DotNetBar.SuperTabItem
    Friend WithEvents LabelX1 As DevComponents.DotNetBar.LabelX
    Friend WithEvents btnBrowseGeneric As EllipsButton
    Friend WithEvents btnBrowseCsv As EllipsButton
    Friend WithEvents LabelX4 As DevComponents.DotNetBar.LabelX
    Friend WithEvents LabelX3 As DevComponents.DotNetBar.LabelX
    Friend WithEvents LabelX2 As DevComponents.DotNetBar.LabelX
    Friend WithEvents btnBrowseText As EllipsButton
    Friend WithEvents LabelX5 As DevComponents.DotNetBar.LabelX
    Friend WithEvents lblSqlSelect As DevComponents.DotNetBar.LabelX
    Friend WithEvents lblTableName As DevComponents.DotNetBar.LabelX
    Friend WithEvents lblSqlUsername As DevComponents.DotNetBar.LabelX
    Friend WithEvents LabelX8 As DevComponents.DotNetBar.LabelX
    Friend WithEvents LabelX7 As DevComponents.DotNetBar.LabelX
    Friend WithEvents LabelX6 As DevComponents.DotNetBar.LabelX
    Friend WithEvents grdTextColumns As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents LabelX9 As DevComponents.DotNetBar.LabelX
    Friend WithEvents tbiJson As DevComponents.DotNetBar.SuperTabItem
    Friend WithEvents btnLoadTextColumns As DevComponents.DotNetBar.ButtonX
    Friend WithEvents chkHeaderRow As DevComponents.DotNetBar.Controls.CheckBoxX

End Class
