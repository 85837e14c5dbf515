' Implements a modal dialog for choosing a data source type from a tab strip, entering that type's
' settings and returning them as a connection object. The main tab strip fixes the type.
' DataSource_Changed switches to the matching settings page, using the page stored in each tab's
' Tag, and relabels the shared record-selection controls. The ConnectionString and SqlSelect
' properties read and write different controls depending on the current type, so the type must be
' set before either of them; the Connection property follows that order. Show_Build creates the
' dialog, loads an existing connection, shows it and returns the result.
Imports BrareNex.Libraries
Imports BrareNex.Common
Imports BrareNex.Common.Extensions
Imports BrareNex.DataServices
Imports DevComponents.DotNetBar

''' <summary>
''' Most settings controls are shared between several data source types. Their meaning therefore
''' always depends on the currently selected main tab.
''' </summary>
Public Class dbConnectionBuilder

#Region "Member Variables"
    ''' <summary>
    ''' Stays True until every tab has been registered, so DataSource_Changed ignores tab-change
    ''' events raised before DataSourceList and the tab Tags are complete.
    ''' </summary>
    Private IsLoading As Boolean = True
    Private ShowRecordSource As Boolean = False
    ''' <summary>
    ''' Holds a copy of the type taken in DataSource_Changed. cboTableName_SelectedIndexChanged
    ''' reads this copy instead of the selected tab.
    ''' </summary>
    Private _DataSource As DataSourceTypeEnum
    ''' <summary>
    ''' Has the same signature as SqlDataSourceEnumerator.GetDataSources, so the slow network
    ''' enumeration can be started through BeginInvoke.
    ''' </summary>
    Private Delegate Function GetDataSourcesDelegate() As System.Data.DataTable
#End Region
#Region "Enums / Private Functions"
    ''' <summary>
    ''' Maps each type to its main tab; the DataSource setter selects tabs through it. Setting a
    ''' type that was never registered throws from the dictionary lookup.
    ''' </summary>
    Private DataSourceList As New Dictionary(Of DataSourceTypeEnum, DevComponents.DotNetBar.SuperTabItem)
    ''' <summary>
    ''' Registers a type. The tab's Tag holds the settings page to show, and CommandParameter holds
    ''' the type, which the DataSource getter reads back. Registering the same type twice makes
    ''' Dictionary.Add throw. Several file-based types share the tpgSelectFile page.
    ''' </summary>
    Private Sub AddDataSource(ByVal Src As DataSourceTypeEnum, ByVal Tab As Global.DevComponents.DotNetBar.SuperTabItem, ByVal LinkedSubTab As Global.DevComponents.DotNetBar.SuperTabItem)
        DataSourceList.Add(Src, Tab)
        Tab.Tag = LinkedSubTab
        Tab.CommandParameter = Src
    End Sub
    Public Sub New(Optional ByVal mShowRecordSource As Boolean = False)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Each icon is converted at 32 pixels so that all main tabs show images of the same size.
        tbiSQLServer.Image = GetIconImage(My.Resources.SqlServer_Icon, 32)
        tbiAccess.Image = GetIconImage(My.Resources.AccessFile_Icon, 32)
        tbiExcel.Image = GetIconImage(My.Resources.ExcelFile_Icon, 32)
        tbiCsv.Image = Images.Csv(32)
        tbiJson.Image = GetIconImage(My.Resources.json, 32)
        tbiOleDb.Image = GetIconImage(My.Resources.Database_Icon, 32)
        tbiOdbc.Image = GetIconImage(My.Resources.OleDB_Icon, 32)
        tbiXml.Image = GetIconImage(My.Resources.XML_Icon, 32)
        tbiSqlInsert.Image = My.Resources.SqlFile_32b
        tbiText.Image = Images.TextFile(32)

        AddDataSource(DataSourceTypeEnum.SqlServer, tbiSQLServer, tpgSQL)
        AddDataSource(DataSourceTypeEnum.Csv, tbiCsv, tpgCSV)
        AddDataSource(DataSourceTypeEnum.Excel, tbiExcel, tpgSelectFile)
        AddDataSource(DataSourceTypeEnum.XML, tbiXml, tpgSelectFile)
        AddDataSource(DataSourceTypeEnum.SqlScript, tbiSqlInsert, tpgSelectFile)
        AddDataSource(DataSourceTypeEnum.FixedText, tbiText, tpgText)
        AddDataSource(DataSourceTypeEnum.Json, tbiJson, tpgSelectFile)
        AddDataSource(DataSourceTypeEnum.OleDB, tbiOleDb, tpgOleDB)
        AddDataSource(DataSourceTypeEnum.ODBC, tbiOdbc, tpgODBC)
        AddDataSource(DataSourceTypeEnum.Access, tbiAccess, tpgSelectFile)
        ' Cleared before the final DataSource assignment, so that assignment actually runs
        ' DataSource_Changed and shows the SQL Server page.
        IsLoading = False

        ' The button's Tag carries the textbox to fill. btnBrowseGeneric_ItemClick passes
        ' sender.Tag straight to Browse, so the generic and fixed-text buttons need no separate
        ' handlers.
        btnBrowseGeneric.Tag = txtSelectFile
        btnBrowseCsv.Tag = txtCsv
        btnBrowseText.Tag = txtFixedText

        ShowRecordSource = mShowRecordSource

        ' The record-selection group is hidden unless requested. btnOk_Click checks table names
        ' and statements only in that same case.
        khgSelect.Visible = ShowRecordSource

        Dim reg As Microsoft.Win32.RegistryKey
        Dim values() As String
        Dim i As Integer
        cboSqlServer.Items.Clear()
        cboSqlServer.Text = "(local)"

        ' IDs 1 and 0 stand for integrated security on and off. The ConnectionString getter
        ' assigns the ID to IntegratedSecurity, and the setter selects 1 or 0 back.
        cboSqlAuth.Items.Add(New ComboItem(1, "Windows Credentials"))
        cboSqlAuth.Items.Add(New ComboItem(0, "SQL Username and Password"))
        cboSqlAuth.SelectedIndex = 0

        cboSqlNetLib.Items.Clear()
        ' Each Code is a network library name written into NetworkLibrary. The first item has an
        ' empty Code, which means no library is set at all.
        cboSqlNetLib.Items.Add(New ComboItem("", "<Net Lib>"))
        cboSqlNetLib.Items.Add(New ComboItem("dbmssocn", "TCP/IP"))
        cboSqlNetLib.Items.Add(New ComboItem("dbnmpntw", "Named Pipes"))
        cboSqlNetLib.Items.Add(New ComboItem("dbmslpcn", "Shared Memory"))
        cboSqlNetLib.Items.Add(New ComboItem("dbmsgnet", "VIA"))
        cboSqlNetLib.SelectedIndex = 0

        cboTextColumns.Items.Clear()
        ' The item Codes are delimiter triples joined by "__". Selecting one makes
        ' cboTextColumns_SelectedIndexChanged split it into the three delimiter boxes.
        cboTextColumns.Items.AddRange(BrareNex.DataServices.ConnectionTypes.Csv.ListStandardDelimiters.ToArray)
        cboTextColumns.SelectedIndex = 0

        ' From here on, any error is skipped, for example a missing ODBC key, where OpenSubKey
        ' returns Nothing. The constructor therefore still reaches the final DataSource
        ' assignment.
        On Error Resume Next
        cboOdbc.Items.Clear()

        ' User DSNs get the prefix "U" in their Code and system DSNs get "S". The display text
        ' stays the bare DSN name, which BuildOdbcString uses. Both keys are opened read-only.
        reg = My.Computer.Registry.CurrentUser.OpenSubKey("SOFTWARE\ODBC\ODBC.INI\ODBC Data Sources", False)
        values = reg.GetValueNames()
        For i = 0 To values.GetUpperBound(0)
            cboOdbc.Items.Add(New ComboItem("U" & values(i), values(i)))
        Next
        reg = Nothing
        reg = My.Computer.Registry.LocalMachine.OpenSubKey("SOFTWARE\ODBC\ODBC.INI\ODBC Data Sources", False)
        values = reg.GetValueNames()
        For i = 0 To values.GetUpperBound(0)
            cboOdbc.Items.Add(New ComboItem("S" & values(i), values(i)))
        Next
        reg = Nothing
        ' Going through the property selects the SQL Server tab and, because IsLoading is now
        ' False, refreshes the shared controls.
        DataSource = DataSourceTypeEnum.SqlServer

    End Sub

    Private Sub dbConnectionBuilder_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub
#End Region
#Region "Datasource Property / Events"
    Private Sub tabMain_SelectedTabChanged(sender As Object, e As SuperTabStripSelectedTabChangedEventArgs) Handles tabMain.SelectedTabChanged
        If e.NewValue Is Nothing Then Exit Sub
        DataSource_Changed()
    End Sub
    ''' <summary>
    ''' First resets the shared controls to their SQL defaults, then adjusts them for the file-based
    ''' and text types. Layout is suspended so that the many visibility changes cause only one
    ''' re-layout.
    ''' </summary>
    Private Sub DataSource_Changed()
        If Me.IsLoading Then Exit Sub
        Me.SuspendLayout()
        txtSqlSelect.Visible = True
        lblSqlSelect.Visible = True
        lblTableName.Text = "Table / View name"
        cboTableName.DropDownStyle = ComboBoxStyle.DropDownList
        khgSelect.Enabled = True

        ' The Tag was set by AddDataSource. Excel, XML, Json, SQL script and Access all land on
        ' the same file-selection page.
        tabSub.SelectedTab = tabMain.SelectedTab.Tag
        ' Tab captions may contain "<br />" line breaks, which are flattened to spaces for the
        ' heading.
        khgGeneric.ValuesPrimary.Heading = tabMain.SelectedTab.Text.Replace("<br />", " ")

        ' The file path is cleared on every switch because several types share txtSelectFile. The
        ' Connection setter sets DataSource first, so the clear happens before the new path is
        ' written.
        txtSelectFile.Text = ""

        _DataSource = DataSource

        Select Case DataSource
            ' These types pick a table, worksheet or element by name instead of by SQL statement.
            ' The combo becomes editable (DropDown) so that a name can be typed without listing.
            Case DataSourceTypeEnum.Excel, DataSourceTypeEnum.XML, DataSourceTypeEnum.Json, DataSourceTypeEnum.SqlScript
                txtSqlSelect.Visible = False
                lblSqlSelect.Visible = False
                If DataSource = DataSourceTypeEnum.Excel Then
                    lblTableName.Text = "Worksheet name"
                Else
                    lblTableName.Text = "Table name"
                End If
                cboTableName.DropDownStyle = ComboBoxStyle.DropDown

            ' CSV and fixed-width text take their retrieval settings from the delimiter boxes or
            ' the column grid, so the selection group is disabled.
            Case DataSourceTypeEnum.Csv, DataSourceTypeEnum.FixedText
                khgSelect.Enabled = False
        End Select
        Me.ResumeLayout(True)
    End Sub


#End Region
#Region "SQL Connection Management"

    ''' <summary>
    ''' Enumerates SQL Server instances on the network. GetDataSources runs through BeginInvoke
    ''' while DoEvents keeps the form painting until the call completes. EndInvoke then returns the
    ''' table, or rethrows any error into the Catch.
    ''' </summary>
    Private Sub cboSqlServer_ButtonClicked(sender As Object, e As System.EventArgs) Handles cboSqlServer.ButtonClicked
        Dim sdse As System.Data.Sql.SqlDataSourceEnumerator
        Dim dt As DataTable
        Try
            Me.Cursor = Cursors.WaitCursor
            sdse = System.Data.Sql.SqlDataSourceEnumerator.Instance
            Dim Deleg As New GetDataSourcesDelegate(AddressOf sdse.GetDataSources)

            Dim Ar As IAsyncResult = Deleg.BeginInvoke(Nothing, Nothing)
            Do While Not Ar.IsCompleted
                Application.DoEvents()
            Loop
            dt = Deleg.EndInvoke(Ar)

            If cboSqlServer Is Nothing Then Exit Sub
            cboSqlServer.Items.Clear()
            For x As Integer = 0 To dt.Rows.Count - 1
                Dim SqlName As String = dt.Rows(x).Item("ServerName").ToString
                ' Named instances are joined to the server name, for example ServerName "SRV1"
                ' with InstanceName "SQLEXPRESS" gives "SRV1\SQLEXPRESS". An empty instance leaves
                ' just "SRV1". Code and text are both set to the joined name.
                If dt.Rows(x).Item("InstanceName").ToString <> "" Then SqlName &= "\" & dt.Rows(x).Item("InstanceName").ToString
                cboSqlServer.Items.Add(New BrareNex.Libraries.ComboItem(SqlName, SqlName))
            Next
        Catch ex As Exception
            ErrorBox.Show(ex, "Error Listing SQL Servers", Nothing)
        Finally
            sdse = Nothing
            dt = Nothing
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' The current string, which may include a password, is only pre-filled when
    ''' AllowViewConnectionString is True. A blank entry, which InputBox also returns on Cancel,
    ''' leaves the settings unchanged. Exceptions are caught with no action, so the dialog stays
    ''' open.
    ''' </summary>
    Private Sub btnConnectionString_Click(sender As Object, e As EventArgs) Handles btnConnectionString.Click
        Try
            Dim CS As String = ""
            If AllowViewConnectionString Then CS = ConnectionString
            Dim NewString As String = InputBox("Please enter a SQL Connection String...", "Modify Connection String", CS)
            If NewString.Trim <> "" Then
                ConnectionString = NewString
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Builds on the current SQL settings but forces the catalog to master. Listing therefore works
    ''' even when the typed database name does not exist. Names come from sysdatabases, and the
    ''' connection is closed in Finally whether or not the query succeeded.
    ''' </summary>
    Private Sub cboSqlDatabase_ButtonClicked(sender As Object, e As System.EventArgs) Handles cboSqlDatabase.ButtonClicked
        Dim cn As System.Data.SqlClient.SqlConnection = Nothing
        Dim dt As System.Data.DataTable
        Try
            Me.Cursor = Cursors.WaitCursor
            Dim ScsB As New System.Data.SqlClient.SqlConnectionStringBuilder(ConnectionString)
            ScsB.InitialCatalog = "master"
            cn = New System.Data.SqlClient.SqlConnection(ScsB.ConnectionString)
            cn.Open()
            dt = SQLRead("SELECT name FROM sysdatabases", cn)
            cboSqlDatabase.Items.Clear()
            For x As Integer = 0 To dt.Rows.Count - 1
                cboSqlDatabase.Items.Add(New BrareNex.Libraries.ComboItem(dt.Rows(x).Item("Name").ToString, dt.Rows(x).Item("Name").ToString))
            Next
        Catch ex As Exception
            ErrorBox.Show(ex, "Error Loading Database List", Nothing)
        Finally
            If Not cn Is Nothing Then
                If cn.State = ConnectionState.Open Then cn.Close()
            End If
            dt = Nothing
            cn = Nothing
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' ID 1 (Windows credentials) disables the username and password fields. ID 0 enables them.
    ''' </summary>
    Private Sub cboSqlAuth_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboSqlAuth.SelectedIndexChanged
        txtSqlUsername.Enabled = Not CBool(CType(cboSqlAuth.SelectedItem, LookupValue).ID)
        txtSqlPassword.Enabled = txtSqlUsername.Enabled
        lblSqlUsername.Enabled = txtSqlUsername.Enabled
    End Sub
    ''' <summary>
    ''' Each selection rebuilds txtOdbc from the chosen DSN, overwriting any hand-edited ODBC
    ''' string.
    ''' </summary>
    Private Sub cboOdbc_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboOdbc.SelectedIndexChanged
        txtOdbc.Text = BuildOdbcString()
    End Sub

    ''' <summary>
    ''' Uses the item's display text, the bare DSN name without its U/S prefix, as the only keyword
    ''' of the string.
    ''' </summary>
    Private Function BuildOdbcString() As String
        Dim odbc As New System.Data.Odbc.OdbcConnectionStringBuilder
        odbc.Dsn = cboOdbc.SelectedItem.Text
        Return odbc.ConnectionString
    End Function

    ''' <summary>
    ''' The filter comes from the provider of the connection as currently configured, so it matches
    ''' the selected type. The existing path preselects the file. Returns True only when the user
    ''' confirms with OK.
    ''' </summary>
    Private Function Browse(Txt As PRTextbox) As Boolean
        dlgOpen.Filter = Connection.GetProvider.FileFilter
        dlgOpen.FileName = Txt.Text
        If dlgOpen.ShowDialog() = DialogResult.OK Then
            Txt.Text = dlgOpen.FileName
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Produces an OLE DB string whose File Name keyword points at the chosen .udl file. The filter
    ''' set here is replaced the next time Browse runs.
    ''' </summary>
    Private Sub btnDatalink_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDatalink.Click
        Dim cs As New System.Data.OleDb.OleDbConnectionStringBuilder
        dlgOpen.Filter = "Datalink Files|*.udl"
        If dlgOpen.ShowDialog = DialogResult.OK Then
            cs.FileName = dlgOpen.FileName
            txtOleDb.Text = cs.ConnectionString
        End If
    End Sub

    Private Sub btnBrowseGeneric_ItemClick(sender As Object, e As System.EventArgs) Handles btnBrowseGeneric.Click, btnBrowseText.Click
        Browse(sender.Tag)
    End Sub

    ''' <summary>
    ''' Reads the first line of the fixed-width file and opens the column editor on it. On OK, the
    ''' grid gets one row per column below the header row 0. Each length is the length of that
    ''' column's text, for example pieces "ID  " and "Name      " give 4 and 10. Names default to
    ''' Column_1, Column_2, and so on, unless headings were ticked. An empty file makes the
    ''' first-line index throw, which lands in the Catch.
    ''' </summary>
    Private Sub btnLoadTextColumns_Click(sender As Object, e As System.EventArgs) Handles btnLoadTextColumns.Click
        Try
            Dim Cols As New FixedTextColumns(System.IO.File.ReadAllLines(Connection.AsFixedText.Filename)(0))
            If Cols.ShowDialog() = DialogResult.OK Then
                Dim ColList As List(Of String) = Cols.GetColumns
                ' Adding rows is turned off while the row count is forced. Finally turns it back
                ' on even when loading fails.
                grdTextColumns.AllowAddNew = False
                grdTextColumns.Rows.Count = 1 + ColList.Count
                For i As Integer = 0 To ColList.Count - 1
                    Dim ColName As String = "Column_" & (i + 1).ToString.Trim
                    If Cols.chkHeadings.Checked Then ColName = ColList(i)
                    chkHeaderRow.Checked = Cols.chkHeadings.Checked
                    grdTextColumns.SetData(i + 1, 1, ColName)
                    grdTextColumns.SetData(i + 1, 2, ColList(i).Length)
                Next
            End If
            Cols.Close()
            Cols = Nothing
        Catch ex As Exception
            ErrorBox.Show(ex, "Error Opening Editor", Nothing)
        Finally
            grdTextColumns.AllowAddNew = True
        End Try
    End Sub
    ''' <summary>
    ''' After a file is chosen, delimiters can be detected automatically. The detected triple,
    ''' joined with "__", is selected only if it equals one of the listed presets; otherwise the
    ''' current choice is kept.
    ''' </summary>
    Private Sub btnBrowseCsv_Click(sender As Object, e As EventArgs) Handles btnBrowseCsv.Click
        If Browse(txtCsv) Then
            txtCsv.Text = dlgOpen.FileName
            If chkText_AutoDetect.Checked Then
                Try
                    Dim Dlm As String() = ConnectionTypes.Csv.DetectDelimiters(txtCsv.Text, "__,__", False, 4)
                    Dim Fin As String = ConnectionTypes.Csv.DelimitersToString(Dlm, "__")
                    If cboTextColumns.Items.IndexOf(Fin) >= 0 Then _
                        cboTextColumns.SelectItem(Fin, False)
                Catch ex As Exception
                    ErrorBox.Show(ex, "Error Detecting Settings", Nothing)
                End Try
            End If
        End If

    End Sub
    ''' <summary>
    ''' Splits the selected preset's Code on "__" into start, divider and end delimiters. Errors are
    ''' skipped, such as a Code with fewer than three parts.
    ''' </summary>
    Private Sub cboTextColumns_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboTextColumns.SelectedIndexChanged
        On Error Resume Next
        Dim Dlm As String() = ConnectionTypes.Csv.DelimitersFromString(cboTextColumns.SelectedItem.Code, "__")
        txtText_Start.Text = Dlm(0)
        txtText_Comma.Text = Dlm(1)
        txtText_End.Text = Dlm(2)

    End Sub
#End Region
#Region "Properties"
    ''' <summary>
    ''' The getter reads the type from the selected tab's CommandParameter. The setter runs
    ''' DataSource_Changed itself rather than relying only on the tab event.
    ''' </summary>
    Public Property DataSource() As DataSourceTypeEnum
        Get
            Return CType(tabMain.SelectedTab.CommandParameter, DataSourceTypeEnum)
        End Get
        Set(ByVal value As DataSourceTypeEnum)
            tabMain.SelectedTab = DataSourceList(value)
            DataSource_Changed()
        End Set
    End Property
    ''' <summary>
    ''' Each type reads its own control. File-based types and CSV or text return the raw path, and
    ''' SQL Server is assembled from the individual fields. OLE DB and ODBC text is passed through
    ''' their builders, so malformed syntax throws to the caller.
    ''' </summary>
    Public Property ConnectionString() As String
        Get
            Select Case DataSource
                Case DataSourceTypeEnum.Excel, DataSourceTypeEnum.Access, DataSourceTypeEnum.Json, DataSourceTypeEnum.XML, DataSourceTypeEnum.SqlScript
                    Return txtSelectFile.Text
                Case DataSourceTypeEnum.SqlServer
                    Dim scsb As New System.Data.SqlClient.SqlConnectionStringBuilder

                    ' Server, user and catalog are trimmed. The password is not trimmed, so
                    ' leading or trailing spaces in it are kept.
                    scsb.DataSource = cboSqlServer.Text.Trim
                    ' The ComboItem ID (1 or 0) is converted to the Boolean IntegratedSecurity, so
                    ' 1 gives True.
                    scsb.IntegratedSecurity = CType(cboSqlAuth.SelectedItem, ComboItem).ID
                    scsb.UserID = txtSqlUsername.Text.Trim
                    scsb.Password = txtSqlPassword.Text
                    scsb.InitialCatalog = cboSqlDatabase.Text.Trim
                    If cboSqlNetLib.SelectedItem.Code <> "" Then scsb.NetworkLibrary = cboSqlNetLib.SelectedItem.Code

                    Return scsb.ConnectionString
                Case DataSourceTypeEnum.OleDB
                    Dim osb As New System.Data.OleDb.OleDbConnectionStringBuilder(txtOleDb.Text)
                    Return osb.ConnectionString
                Case DataSourceTypeEnum.ODBC
                    Dim osb As New System.Data.Odbc.OdbcConnectionStringBuilder(txtOdbc.Text)
                    Return osb.ConnectionString
                Case DataSourceTypeEnum.Csv
                    Return txtCsv.Text
                Case DataSourceTypeEnum.FixedText
                    Return txtFixedText.Text
            End Select
        End Get
        Set(ByVal value As String)
            ' Writes into the controls of whatever type is current, so DataSource must be set
            ' first. Errors are skipped, which means a string that cannot be parsed leaves the
            ' fields unchanged or partly filled.
            On Error Resume Next
            Select Case DataSource
                Case DataSourceTypeEnum.SqlServer

                    Dim scsb As New System.Data.SqlClient.SqlConnectionStringBuilder(value)

                    cboSqlServer.Text = scsb.DataSource
                    ' IIf maps the Boolean back to the ComboItem IDs, with True giving 1 for
                    ' Windows credentials.
                    cboSqlAuth.SelectItem(IIf(scsb.IntegratedSecurity, 1, 0))
                    txtSqlUsername.Text = scsb.UserID
                    txtSqlPassword.Text = scsb.Password
                    cboSqlDatabase.Text = scsb.InitialCatalog
                    On Error Resume Next
                    cboSqlNetLib.SelectItem(scsb.NetworkLibrary, False)

                Case DataSourceTypeEnum.Excel,
                     DataSourceTypeEnum.Json,
                     DataSourceTypeEnum.XML,
                     DataSourceTypeEnum.SqlScript
                    txtSelectFile.Text = value

                ' Accepts either a plain path or a full OLE DB string. For example,
                ' "Provider=X;Data Source=C:\data\a.accdb" contains "provider=" once lowercased,
                ' so only "C:\data\a.accdb" is kept.
                Case DataSourceTypeEnum.Access
                    If Not value.ToLower.Contains("provider=") Then
                        txtSelectFile.Text = value
                    Else
                        Dim osb As New System.Data.OleDb.OleDbConnectionStringBuilder(value)
                        txtSelectFile.Text = osb.DataSource
                    End If

                Case DataSourceTypeEnum.OleDB
                    Dim osb As New System.Data.OleDb.OleDbConnectionStringBuilder(value)
                    txtOleDb.Text = osb.ConnectionString

                Case DataSourceTypeEnum.ODBC
                    Dim osb As New System.Data.Odbc.OdbcConnectionStringBuilder(value)
                    txtOdbc.Text = osb.ConnectionString

                ' Values of three characters or fewer leave the CSV path empty.
                Case DataSourceTypeEnum.Csv
                    txtCsv.Text = ""
                    If value.Length > 3 Then
                        txtCsv.Text = value
                    End If
                Case DataSourceTypeEnum.FixedText
                    txtFixedText.Text = value
            End Select
        End Set
    End Property

    ''' <summary>
    ''' Gets/Sets the data retrieval statement to use based on the connection type selected
    ''' </summary>
    ''' <value>
    ''' If Excel/XML = Worksheet/Element name to use for data retrieval
    ''' If CSV = Column Starter, Divider and Column End delimiters
    ''' If FixedText = Column names and lengths listed in a grid
    ''' ELSE = SQL Statement that will retrieve records
    ''' </value>
    Public Property SqlSelect() As String
        Get
            If DataSource.IsIn(DataSourceTypeEnum.Excel, DataSourceTypeEnum.XML, DataSourceTypeEnum.SqlScript, DataSourceTypeEnum.Json) Then
                Return cboTableName.Text
            ElseIf DataSource = DataSourceTypeEnum.Csv Then
                ' Joins the three delimiters with "__". For example start `"`, divider `,` and end
                ' `"` give `"__,__"`, the same format the preset Codes use.
                Return String.Format("{0}__{1}__{2}", txtText_Start.Text, txtText_Comma.Text, txtText_End.Text)
            ElseIf DataSource = DataSourceTypeEnum.FixedText Then
                ' Rows 1 to Count-2 are read, which skips header row 0 and the last grid row. Rows
                ' with a blank length are ignored. A blank name becomes Column_ plus the row
                ' number. Commas are removed from names because the names are joined with commas.
                ' For example, rows (ID, 4) and (blank, 10) give names "ID,Column_2" and lengths
                ' "4,10".
                Dim ft As New ConnectionTypes.FixedText(ConnectionString, "")
                Dim Names As New List(Of String)
                Dim Lengths As New List(Of Integer)

                For xr As Integer = 1 To grdTextColumns.Rows.Count - 2
                    If grdTextColumns.GetDataDisplay(xr, 2).Trim = "" Then Continue For
                    Dim Name As String = grdTextColumns.GetDataDisplay(xr, 1).Trim
                    If Name = "" Then Name = "Column_" & xr.ToString.Trim
                    Names.Add(Name.Replace(",", ""))
                    Lengths.Add(CInt(grdTextColumns.GetData(xr, 2)))
                Next
                ft.ColumnNames = Names.ToString(",", "", "", "", "", "")
                ft.ColumnLengths = Lengths.ToString(",", "")
                ft.HasHeaderRow = chkHeaderRow.Checked

                Return ft.DataSource
            Else
                Return txtSqlSelect.Text
            End If
        End Get
        Set(ByVal value As String)
            If DataSource.IsIn(DataSourceTypeEnum.Excel, DataSourceTypeEnum.XML, DataSourceTypeEnum.SqlScript, DataSourceTypeEnum.Json) Then
                cboTableName.Text = value
            ElseIf DataSource = DataSourceTypeEnum.Csv Then
                ' Splits the stored triple into the three boxes. The matching preset is selected
                ' only when the whole value is one of the listed items.
                Dim Dlm As String() = ConnectionTypes.Csv.DelimitersFromString(value, "__")

                If cboTextColumns.Items.IndexOf(value) >= 0 Then _
                    cboTextColumns.SelectItem(value, False)
                txtText_Start.Text = Dlm(0)
                txtText_Comma.Text = Dlm(1)
                txtText_End.Text = Dlm(2)
            ElseIf DataSource = DataSourceTypeEnum.FixedText Then
                ' Parsing needs the file path from ConnectionString, so ConnectionString must
                ' already be set. The grid gets one row per length, and names are filled only for
                ' as many rows as names exist.
                Dim ft As New ConnectionTypes.FixedText(ConnectionString, value)
                Dim Names As String() = ft.GetColumnNames
                Dim Lengths As Integer() = ft.GetColumnLengths

                grdTextColumns.AllowAddNew = False
                grdTextColumns.Rows.Count = 1 + Lengths.Length
                For i As Integer = 0 To Lengths.Length - 1
                    grdTextColumns.SetData(i + 1, 2, Lengths(i))
                    If Names.Length > i Then
                        grdTextColumns.SetData(i + 1, 1, Names(i))
                    End If
                Next
                grdTextColumns.AllowAddNew = True
                chkHeaderRow.Checked = ft.HasHeaderRow
            Else
                txtSqlSelect.Text = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' When set to True, every settings page is hidden and then the SQL page alone is made visible
    ''' again.
    ''' </summary>
    Public Property AllowSqlOnly() As Boolean
        Get
            Return Not Me.tpgOleDB.Enabled
        End Get
        Set(ByVal value As Boolean)
            For i As Integer = 0 To Me.tabSub.Tabs.Count - 1
                Me.tabSub.Tabs(i).Visible = Not value
            Next
            tpgSQL.Visible = True
        End Set
    End Property
    ''' <summary>
    ''' The getter builds a new object from the three properties on each read, so every read re-runs
    ''' the SqlSelect logic. The setter's order matters: the type first, because the other setters
    ''' write to type-specific controls and the type switch clears txtSelectFile. SqlSelect comes
    ''' last, because fixed-text parsing reads ConnectionString.
    ''' </summary>
    Public Property Connection As BrareNex.Libraries.dbConnectionBase
        Get
            Return New BrareNex.Libraries.dbConnectionBase(Me.DataSource, Me.ConnectionString, Me.SqlSelect)
        End Get
        Set(ByVal value As BrareNex.Libraries.dbConnectionBase)
            Me.DataSource = value.ConnectionType
            Me.ConnectionString = value.ConnectionString
            Me.SqlSelect = value.DataSource
        End Set
    End Property

#End Region
#Region "Test Connection + OK"
    ''' <summary>
    ''' DoEvents lets the wait cursor appear before the test blocks. A False result is turned into
    ''' an exception so that both failure paths show the same message box.
    ''' </summary>
    Private Sub btnTestConnect_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnTestConnect.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            Application.DoEvents()

            Dim db As New BrareNex.Libraries.dbConnectionBase(Me.DataSource, Me.ConnectionString, Me.SqlSelect)
            If db.GetProvider.TestConnection(db, True) Then
                MsgBox("The test connection to the database was successful.", (MsgBoxStyle.OkOnly + MsgBoxStyle.Information), "Test SQL Connection")
            Else
                Throw New Exception("Test failed")
            End If
        Catch ex As Exception
            MsgBox("The test connection to the database failed:" + Chr(13) & Chr(10) & ex.Message, MsgBoxStyle.Exclamation, "Test SQL Connection")
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Asks the provider of the current connection for its table or object names. Finally clears
    ''' the table and statement text even on success, so the user must choose from the freshly
    ''' loaded list.
    ''' </summary>
    Private Sub ListTableNames()
        Try
            Me.Cursor = Cursors.WaitCursor
            Application.DoEvents()
            cboTableName.Items.Clear()
            Dim lst As List(Of String) = Connection.ToStrongType.GetProvider.ListDataSources(Connection)
            For i As Integer = 0 To lst.Count - 1
                cboTableName.Items.Add(lst(i), lst(i), -1)
            Next

        Catch ex As Exception
            ErrorBox.Show(ex, "Error Retrieving Tables", Nothing)
        Finally
            cboTableName.Text = ""
            txtSqlSelect.Text = ""
            Me.Cursor = Cursors.Default
        End Try
    End Sub
    Private Sub cboTableName_ButtonClicked(sender As Object, e As System.EventArgs) Handles cboTableName.ButtonClicked
        ListTableNames()
    End Sub

    ''' <summary>
    ''' For SQL Server, OLE DB and ODBC, a chosen name is wrapped in a query, for example "Orders"
    ''' gives "SELECT * FROM Orders". Entries starting with "EXEC ", and all other types, are copied
    ''' unchanged.
    ''' </summary>
    Private Sub cboTableName_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboTableName.SelectedIndexChanged
        If Not cboTableName.Text.StartsWith("EXEC ") AndAlso
            _DataSource.IsIn(DataSourceTypeEnum.SqlServer, DataSourceTypeEnum.OleDB, DataSourceTypeEnum.ODBC) Then
            txtSqlSelect.Text = "SELECT * FROM " & cboTableName.Text
        Else
            txtSqlSelect.Text = cboTableName.Text
        End If
    End Sub

    ''' <summary>
    ''' An empty connection string keeps the dialog open without a message. The table-name and
    ''' statement checks apply only when the record-selection group is shown.
    ''' </summary>
    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        If Me.ConnectionString = "" Then Exit Sub

        Dim cn As New BrareNex.Libraries.dbConnectionBase(DataSource, ConnectionString, SqlSelect)
        If ShowRecordSource Then
            If DataSource.IsIn(DataSourceTypeEnum.Excel, DataSourceTypeEnum.XML, DataSourceTypeEnum.SqlScript, DataSourceTypeEnum.Json) Then
                If cboTableName.Text.Trim = "" Then
                    MsgBox("You must specify a Table / Worksheet / Object name that contains the data.", MsgBoxStyle.Exclamation, "Invalid Object Name")
                    Exit Sub
                End If
            End If

            If DataSource.IsIn(DataSourceTypeEnum.SqlServer, DataSourceTypeEnum.ODBC, DataSourceTypeEnum.OleDB, DataSourceTypeEnum.Access) Then
                If txtSqlSelect.Text.Trim = "" Then
                    MsgBox("You must specify a SQL Statement to retrieve the data.", MsgBoxStyle.Exclamation, "Invalid SQL Statement")
                    Exit Sub
                End If
            End If
        End If

        ' Setting DialogResult closes the modal dialog and makes ShowDialog return OK to
        ' Show_Build.
        Me.DialogResult = DialogResult.OK

    End Sub
    ''' <summary>
    ''' Shows the dialog, modally and with an owner if one is given, and loads CurCN into it first
    ''' when CurCN is not Nothing. On OK, returns a new connection built from the controls. On
    ''' cancel, returns Nothing when ReturnNothingOnCancel is True, or else the CurCN that was
    ''' passed in.
    ''' </summary>
    Public Shared Function Show_Build(ByVal CurCN As BrareNex.Libraries.dbConnectionBase, Optional ByVal ShowRecordSource As Boolean = False, Optional SQLOnly As Boolean = False, Optional Owner As IWin32Window = Nothing, Optional ReturnNothingOnCancel As Boolean = True, Optional ViewConnectionString As Boolean = False) As BrareNex.Libraries.dbConnectionBase
        Dim ds As New dbConnectionBuilder(ShowRecordSource) With {.AllowSqlOnly = SQLOnly}

        If CurCN Is Nothing Then
            '' Do nothing
        Else
            ds.Connection = CurCN
        End If

        ds.AllowSqlOnly = SQLOnly
        ds.AllowViewConnectionString = ViewConnectionString

        Dim Res As DialogResult = DialogResult.Cancel
        If Owner Is Nothing Then
            Res = ds.ShowDialog
        Else
            Res = ds.ShowDialog(Owner)
        End If

        If Res = DialogResult.OK Then
            CurCN = ds.Connection
        ElseIf ReturnNothingOnCancel Then
            CurCN = Nothing
        End If

        ds.Close()
        ds = Nothing
        Return CurCN
    End Function

#End Region

    ''' <summary>
    ''' Decides whether btnConnectionString_Click pre-fills the input box with the current string.
    ''' Show_Build sets it from its ViewConnectionString argument.
    ''' </summary>
    Public Property AllowViewConnectionString As Boolean = False

End Class
