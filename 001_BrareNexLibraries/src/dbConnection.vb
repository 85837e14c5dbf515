''' <summary>
''' Describes a data source as three values: a DataSourceType, a ConnectionString and a SqlSelect.
''' Their meaning depends on the type: for Access, Excel, CSV and XML, ConnectionString is a file
''' path, and SqlSelect is a query, a sheet name, an XML table name or a "__"-separated splitter
''' string. ToOneString and FromOneString convert the settings to and from one line-separated text.
''' The Get methods each build a new dbConnectionActions to do the reading, so no results are kept
''' between calls.
''' </summary>
<Serializable()> _
Public Class dbConnection

    Public Property DataSourceType As DataSourceTypeEnum = DataSourceTypeEnum.SQLServer
    Public Property ConnectionString As String = ""
    Public Property SqlSelect As String = ""

    Public Sub New()
        _DataSourceType = DataSourceTypeEnum.SQLServer
        _ConnectionString = "" : _SqlSelect = ""
    End Sub

    Public Sub New(ByVal DataSrc As DataSourceTypeEnum, Optional ByVal cnStr As String = "")
        _DataSourceType = DataSrc
        _ConnectionString = cnStr
        _SqlSelect = ""
    End Sub

    Public Sub New(ByVal cnSrc As dbConnection)
        _DataSourceType = cnSrc.DataSourceType
        _ConnectionString = cnSrc.ConnectionString
        _SqlSelect = cnSrc.SqlSelect
    End Sub

    ''' <summary>
    ''' Three lines: the type as a number, the connection string, then the query, e.g. a type of
    ''' value 3 gives "3", a newline, the connection string, a newline, and the query.
    ''' </summary>
    Public Function ToOneString() As String
        Return CByte(DataSourceType).ToString.Trim & vbNewLine & ConnectionString & vbNewLine & SqlSelect
    End Function

    ''' <summary>
    ''' Empty parts are dropped, so an empty connection string or query leaves fewer than 3 parts
    ''' and gives False, as does a query that contains line breaks. Val turns non-numeric text into
    ''' 0, and a number above 255 fails in CByte and is caught as False.
    ''' </summary>
    Public Function FromOneString(ByVal strConn As String) As Boolean
        Dim astr = strConn.Split(New String() {vbNewLine}, StringSplitOptions.RemoveEmptyEntries)
        If astr.Count <> 3 Then Return False
        Try
            DataSourceType = CByte(Val(astr(0))) : ConnectionString = astr(1) : SqlSelect = astr(2)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Builds a label such as "SQL Server - [server].catalog", or for file sources the quoted file
    ''' name after the last backslash. A backslash only at position 0 keeps the whole string. The
    ''' connection string builders throw if the stored string is malformed.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim res As String = ""
        Select Case _DataSourceType
            Case DataSourceTypeEnum.Access
                res = "Access Database"
            Case DataSourceTypeEnum.Excel
                res = "Excel Workbook"
            Case DataSourceTypeEnum.ODBC
                res = "ODBC"
            Case DataSourceTypeEnum.OleDB
                res = "OLE DB"
            Case DataSourceTypeEnum.Csv
                res = "Text / CSV"
            Case DataSourceTypeEnum.XML
                res = "XML"
            Case Else
                res = "SQL Server"
        End Select

        If _ConnectionString <> "" Then
            Select Case _DataSourceType
                Case DataSourceTypeEnum.SQLServer
                    Dim cn As New System.Data.SqlClient.SqlConnectionStringBuilder(_ConnectionString)
                    res &= " - [" & cn.DataSource & "]." & cn.InitialCatalog
                Case DataSourceTypeEnum.OleDB
                    Dim cn As New System.Data.OleDb.OleDbConnectionStringBuilder(_ConnectionString)
                    If cn.Provider <> "" Then
                        res &= " - " & cn.Provider
                    Else
                        If cn.DataSource <> "" Then res &= " - " & cn.DataSource
                    End If
                Case DataSourceTypeEnum.ODBC
                    Dim cn As New System.Data.Odbc.OdbcConnectionStringBuilder(_ConnectionString)
                    If cn.Dsn <> "" Then
                        res &= " - " & cn.Dsn
                    Else
                        If cn.Driver <> "" Then res &= " - " & cn.Driver
                    End If
                Case DataSourceTypeEnum.Access
                    Dim cn As New System.Data.OleDb.OleDbConnectionStringBuilder(_ConnectionString)
                    cn.Provider = "Microsoft.ACE.OLEDB.12.0"
                    Dim f As String = cn.DataSource
                    Dim Pos As Integer = f.LastIndexOf("\")
                    If Pos > 0 Then f = f.Substring(Pos + 1)
                    res &= " - " & """" & f & """"
                Case DataSourceTypeEnum.Excel, DataSourceTypeEnum.Csv, DataSourceTypeEnum.XML
                    Dim f As String = _ConnectionString
                    Dim Pos As Integer = f.LastIndexOf("\")
                    If Pos > 0 Then f = f.Substring(Pos + 1)
                    res &= " - " & """" & f & """"
            End Select
        End If


        Return res
    End Function

    ''' <summary>
    ''' dbConnectionActions passes GetFieldNames or ReturnDataTable to choose what its readers
    ''' return.
    ''' </summary>
    Public Enum ObjectiveEnum As Byte
        BuildConnectionString = 0
        ConnectionString_SqlSelect = 1
        GetFieldNames = 2
        ReturnDataTable = 3
    End Enum

    ''' <summary>
    ''' Returns Nothing for Excel, CSV and XML sources; otherwise the caller owns the open
    ''' connection and must close it.
    ''' </summary>
    Public Function GetOpenConnection() As System.Data.Common.DbConnection
        Dim db As dbConnectionActions
        Try
            db = New dbConnectionActions(Me)
            Return db.CreateConnection
        Catch ex As Exception
            Throw ex
        Finally
            db = Nothing
        End Try
    End Function

    Public Function GetDataTable() As DataTable
        Dim db As dbConnectionActions
        Try
            db = New dbConnectionActions(Me)
            Return db.ToDataTable
        Catch ex As Exception
            Throw ex
        Finally
            db = Nothing
        End Try
    End Function

    Public Function GetFieldNames() As List(Of String)
        Dim db As dbConnectionActions
        Try
            db = New dbConnectionActions(Me)
            Return db.ToFieldNameList
        Catch ex As Exception
            Throw ex
        Finally
            db = Nothing
        End Try
    End Function

    ''' <summary>
    ''' MaxRecordsPerTable controls how the rows are split into tables, as ToDataSet describes.
    ''' </summary>
    Public Function GetDataSet(Optional ByVal MaxRecordsPerTable As Integer = 1000) As DataSet
        Dim db As dbConnectionActions
        Try
            db = New dbConnectionActions(Me)
            Return db.ToDataSet(MaxRecordsPerTable)
        Catch ex As Exception
            Throw ex
        Finally
            db = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Splits on "__", e.g. "|__,__|" gives {"|", ",", "|"}. With fewer than three parts the
    ''' default {"", ",", ""} is used; more than three are passed through unchanged.
    ''' </summary>
    Public Shared Function GetTextSplitters(ByVal strTextInfo As String) As String()
        Dim res As String() = Split(strTextInfo, "__")
        If res.Count < 3 Then res = {"", ",", ""}
        Return res
    End Function
End Class
