''' <summary>
''' Static helpers that load a CSV/text file or an Excel sheet into a DataTable. The overloads that
''' take a dbConnection read the file path from ConnectionString and the sheet name or text
''' splitters from SqlSelect.
''' </summary>
Public Class DataServices

    Public Shared Function FromCSV(Filename As String, Delimiters() As String) As DataTable
        ' The table is named after the file, with dots replaced, e.g. "data.csv" becomes
        ' "data_csv".
        Dim res As New DataTable(IO.Path.GetFileName(Filename).Replace(".", "_"))
        CommonMod_Data.ReadCSV(res, Filename, Delimiters)
        Return res
    End Function

    Public Shared Function FromCSV(Filename As String, Optional Delimiter As String = vbTab, Optional RowStartChar As String = "", Optional RowEndChar As String = "") As DataTable
        Dim res As New DataTable(IO.Path.GetFileName(Filename).Replace(".", "_"))
        CommonMod_Data.ReadCSV(res, Filename, Delimiter, RowStartChar, RowEndChar)
        Return res
    End Function
    Public Shared Function FromCSV(ByVal db As dbConnection) As DataTable
        ' SqlSelect holds the splitters as a "__"-separated string, which GetTextSplitters breaks
        ' into an array.
        Return FromCSV(db.ConnectionString, dbConnection.GetTextSplitters(db.SqlSelect))
    End Function

    Public Shared Function FromExcel(Filename As String, SheetName As String) As DataTable
        Dim res As New DataTable
        CommonMod_Data.ReadExcel(res, Filename, SheetName)
        Return res
    End Function

    Public Shared Function FromExcel(ByVal db As dbConnection) As DataTable
        ' For Excel sources, SqlSelect holds the sheet name.
        Return FromExcel(db.ConnectionString, db.SqlSelect)
    End Function
End Class
