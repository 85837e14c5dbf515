' Reads the data source described by a dbConnection and returns its rows or its column names.
' ToDataTable and ToFieldNameList pick a reader by DataSourceType: Excel, CSV and XML files are
' loaded whole, and other sources run SqlSelect over a connection from CreateConnection. Each
' reader stores its result in the shared _tblResults or _FieldNames fields, and the public method
' returns that field once the reader reports True. A reader's exception is passed on to the
' caller, while a False result makes the public method return Nothing.
Partial Public Class dbConnection
    Friend Class dbConnectionActions

        ''' <summary>
        ''' The connection settings this helper reads; they are never changed here.
        ''' </summary>
        Private db As dbConnection
        Public Sub New(ByVal DataCn As dbConnection)
            db = DataCn
        End Sub

        Public Overrides Function ToString() As String
            Return db.ToString
        End Function

        Public Function ToDataTable() As DataTable
            ' A connection string or path shorter than 3 characters counts as not configured.
            If db.ConnectionString.Length < 3 Then Return Nothing
            If (db.DataSourceType = DataSourceTypeEnum.Excel) Then
                If Not GetDataOrFieldnamesExcel(ObjectiveEnum.ReturnDataTable) Then Return Nothing
            ElseIf (db.DataSourceType = DataSourceTypeEnum.Csv) Then
                If Not GetDataOrFieldnamesText(ObjectiveEnum.ReturnDataTable) Then Return Nothing
            ElseIf (db.DataSourceType = DataSourceTypeEnum.XML) Then
                If Not GetDataOrFieldnamesXml(ObjectiveEnum.ReturnDataTable) Then Return Nothing
            Else
                If Not GetDataOrFieldnames(ObjectiveEnum.ReturnDataTable) Then Return Nothing
            End If
            Return _tblResults
        End Function

        ''' <summary>
        ''' Splits the table into several tables. Before each import a new table starts once the
        ''' current one holds more than MaxRecordsPerTable rows and more than 200 rows remain. With
        ''' 2500 rows and the default 1000, this gives tables of 1001, 1001 and 498 rows, named with
        ''' the original name, then the name plus "1", then the name plus "2".
        ''' </summary>
        Public Function ToDataSet(Optional ByVal MaxRecordsPerTable As Integer = 1000) As DataSet
            Dim tbl As DataTable = ToDataTable()
            If tbl Is Nothing Then Return Nothing
            Dim Res As New DataSet("ExternalData")
            Dim r As DataTable = tbl.Clone
            Res.Tables.Add(r)
            For i As Integer = 0 To tbl.Rows.Count - 1
                If r.Rows.Count > MaxRecordsPerTable AndAlso tbl.Rows.Count > 200 Then
                    r = tbl.Clone : r.TableName = tbl.TableName & Res.Tables.Count.ToString.Trim : Res.Tables.Add(r)
                End If
                ' Rows move one at a time from the front, so the source table ends empty; the loop
                ' bound is fixed at the start, so the shrinking count does not cut the loop short.
                r.ImportRow(tbl.Rows(0)) : tbl.Rows.RemoveAt(0)
            Next
            Return Res
        End Function

        ''' <summary>
        ''' UseSqlAsIs applies only to query-based sources.
        ''' </summary>
        Public Function ToFieldNameList(Optional UseSqlAsIs As Boolean = False) As List(Of String)
            If db.ConnectionString.Length < 3 Then Return Nothing
            If (db.DataSourceType = DataSourceTypeEnum.Excel) Then
                If Not GetDataOrFieldnamesExcel(ObjectiveEnum.GetFieldNames) Then Return Nothing
            ElseIf (db.DataSourceType = DataSourceTypeEnum.Csv) Then
                If Not GetDataOrFieldnamesText(ObjectiveEnum.GetFieldNames) Then Return Nothing
            ElseIf (db.DataSourceType = DataSourceTypeEnum.XML) Then
                If Not GetDataOrFieldnamesXml(ObjectiveEnum.GetFieldNames) Then Return Nothing
            Else
                If Not GetDataOrFieldnames(ObjectiveEnum.GetFieldNames, UseSqlAsIs) Then Return Nothing
            End If
            Return _FieldNames
        End Function


        ''' <summary>
        ''' Filled by the reader functions and read right after they return True. The file readers
        ''' fill both fields whatever the objective.
        ''' </summary>
        Private _FieldNames As List(Of String)
        Private _tblResults As DataTable

        ''' <summary>
        ''' To get field names, the query is rewritten to return no rows but keep its columns. For
        ''' example, "SELECT a FROM t WHERE x=1" becomes "SELECT a FROM t WHERE (1=0) AND  x=1", and
        ''' "SELECT a FROM t GROUP BY a" becomes "SELECT a FROM t WHERE (1=0) GROUP BY a". Queries
        ''' starting with "exec " and UseAsIs leave the query unchanged.
        ''' </summary>
        Private Function GetDataOrFieldnames(ByVal myObjective As ObjectiveEnum, Optional ByVal UseAsIs As Boolean = False) As Boolean
            ' A query shorter than 3 characters returns False, so the caller returns Nothing.
            If db.SqlSelect.Trim.Length < 3 Then Return False
            Dim cn As System.Data.Common.DbConnection = Nothing
            Dim tbl As DataTable
            Try
                Dim sSql As String = db.SqlSelect
                If myObjective = ObjectiveEnum.GetFieldNames AndAlso Not (UseAsIs Or sSql.ToLower.StartsWith("exec ")) Then
                    If (sSql.ToLower.Contains(" where")) Then
                        sSql = sSql.Insert(sSql.ToLower.IndexOf(" where") + " where".Length, " (1=0) AND ")
                    ElseIf (sSql.ToLower.Contains(" having")) Then
                        sSql = sSql.Insert(sSql.ToLower.IndexOf(" having") + " having".Length, " (1=0) AND ")
                    ElseIf (sSql.ToLower.Contains("group by")) Then
                        sSql = sSql.Insert(sSql.ToLower.IndexOf("group by"), "WHERE (1=0) ")
                    ElseIf (sSql.ToLower.Contains("order by")) Then
                        sSql = sSql.Insert(sSql.ToLower.IndexOf("order by"), "WHERE (1=0) ")
                    Else
                        sSql &= " WHERE (1=0)"
                    End If
                End If

                cn = CreateConnection()

                ' Timeout is 200 seconds. The command comes from the connection, so OleDb and ODBC
                ' sources are read through their own command type.
                Dim cmd As System.Data.Common.DbCommand = cn.CreateCommand() : cmd.CommandText = sSql : cmd.CommandTimeout = 200
                ' Only the first result table is kept.
                tbl = cmd.SQLReadDS().Tables(0)

                If (myObjective = ObjectiveEnum.GetFieldNames) Then
                    _FieldNames = New List(Of String)
                    For i As Integer = 0 To tbl.Columns.Count - 1
                        _FieldNames.Add(tbl.Columns(i).ColumnName)
                    Next
                ElseIf myObjective = ObjectiveEnum.ReturnDataTable Then
                    _tblResults = tbl
                End If
                Return True

            Catch ex As Exception
                Throw ex
            Finally
                ' The connection is closed on success and on failure alike.
                If (cn IsNot Nothing) AndAlso (cn.State = ConnectionState.Open) Then cn.Close()
                cn = Nothing : tbl = Nothing
            End Try

        End Function

        ''' <summary>
        ''' ConnectionString is the XML file path and SqlSelect names the table to take from the
        ''' loaded DataSet; the copy is kept after the DataSet goes out of scope.
        ''' </summary>
        Private Function GetDataOrFieldnamesXml(ByVal myObjective As ObjectiveEnum) As Boolean
            Try
                Dim ds As New DataSet
                ds.ReadXml(db.ConnectionString)
                _tblResults = ds.Tables(db.SqlSelect).Copy

                _FieldNames = New List(Of String)
                For i As Integer = 0 To _tblResults.Columns.Count - 1
                    _FieldNames.Add(_tblResults.Columns(i).ColumnName)
                Next
                Return True

            Catch ex As Exception
                Throw ex
            End Try
        End Function

        Private Function GetDataOrFieldnamesExcel(ByVal myObjective As ObjectiveEnum) As Boolean
            Try
                _tblResults = DataServices.FromExcel(db)
                _FieldNames = New List(Of String)
                For i As Integer = 0 To _tblResults.Columns.Count - 1
                    _FieldNames.Add(_tblResults.Columns(i).ColumnName)
                Next
                Return True

            Catch ex As Exception
                Throw ex
            End Try
        End Function

        Private Function GetDataOrFieldnamesText(ByVal myObjective As ObjectiveEnum) As Boolean
            Try
                _tblResults = DataServices.FromCSV(db)
                _FieldNames = New List(Of String)
                For i As Integer = 0 To _tblResults.Columns.Count - 1
                    _FieldNames.Add(_tblResults.Columns(i).ColumnName)
                Next
                Return True

            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Returns an open connection for SQL Server, Access, OLE DB and ODBC, and the caller must
        ''' close it. For Excel, CSV and XML it only checks the file and returns Nothing. For
        ''' Access, ConnectionString is a database file path, wrapped here with the ACE provider.
        ''' </summary>
        Friend Function CreateConnection() As System.Data.Common.DbConnection
            Dim res As System.Data.Common.DbConnection = Nothing
            Select Case db.DataSourceType
                Case DataSourceTypeEnum.SQLServer
                    res = New SqlClient.SqlConnection(db.ConnectionString)
                Case DataSourceTypeEnum.Access
                    res = New OleDb.OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & db.ConnectionString)
                Case DataSourceTypeEnum.OleDB
                    res = New OleDb.OleDbConnection(db.ConnectionString)
                Case DataSourceTypeEnum.ODBC
                    res = New Odbc.OdbcConnection(db.ConnectionString)
                Case DataSourceTypeEnum.Excel
                    If (Not System.IO.File.Exists(db.ConnectionString)) Then Throw New System.IO.FileNotFoundException("The Excel Workbook could not be found.", db.ConnectionString) Else Return Nothing
                Case DataSourceTypeEnum.Csv
                    If (Not System.IO.File.Exists(db.ConnectionString)) Then Throw New System.IO.FileNotFoundException("The Text File could not be found.", db.ConnectionString) Else Return Nothing
                Case DataSourceTypeEnum.XML
                    If (Not System.IO.File.Exists(db.ConnectionString)) Then Throw New System.IO.FileNotFoundException("The XML File could not be found.", db.ConnectionString)
                    ' Loading the XML makes a file that cannot be read or parsed fail here, before
                    ' Nothing is returned.
                    Dim ds As New DataSet : ds.ReadXml(db.ConnectionString)
                    Return Nothing
            End Select

            res.Open()
            Return res
        End Function

    End Class
End Class
