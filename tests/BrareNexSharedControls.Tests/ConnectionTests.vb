Imports BrareNex.Libraries
Imports BrareNex.SharedControls.CommonTypes

Public Class ConnectionTests

    ''' <summary>
    ''' Opens the builder through CommonMod the way a program does; the user tests the connection,
    ''' reads the message, then presses OK.
    ''' </summary>
    Private Shared Function TestThenOk(ByVal Open As Action, Optional ByVal Finish As String = "Ok") As String
        Dim Message As String = ""
        ' Open shows the builder, and the outer handler acts on that builder form. The inner
        ' WithModal wraps the Test Connection click, because that click opens its own message box.
        ' That box is read and closed before Finish is pressed on the builder.
        WithModal(Open, Sub(Builder)
                            WithModal(Sub() Press(Builder, "Test Connection"),
                                      Sub(Box)
                                          Message = DialogText(Box)
                                          Press(Box, "OK")
                                      End Sub)
                            ' Finish defaults to "Ok". The unreachable ODBC case passes "Cancel"
                            ' so the builder can close without a working connection.
                            Press(Builder, Finish)
                        End Sub)
        Return Message
    End Function

    <Fact>
    Sub BuilderReadsACsvFile()
        Dim FN = TempFile("people.csv")
        ' Three CRLF lines are written: a quoted header with ID and Name, then the rows for Ada
        ' and Alan. A result of 2 rows shows the header was taken as column names and not as data.
        IO.File.WriteAllText(FN, """ID"",""Name""" & vbCrLf & """1"",""Ada""" & vbCrLf & """2"",""Alan""" & vbCrLf)
        ' The third constructor argument depends on the source type. It is a quoted text here, the
        ' repeated element name for XML, and a SELECT statement for ODBC.
        Dim Cn As New dbConnectionBase(DataSourceTypeEnum.Csv, FN, """__"",""__""")
        Dim Data As DataTable = Nothing
        Dim Msg = TestThenOk(Sub() Data = CommonMod.Show_GetData(Cn))
        Assert.Contains("successful", Msg)
        Assert.Equal({"ID", "Name"}, Data.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName))
        Assert.Equal(2, Data.Rows.Count)
        Assert.Equal("Alan", Data.Rows(1)("Name"))
    End Sub

    <Fact>
    Sub BuilderListsTheFieldsOfAnXmlTable()
        Dim FN = TempFile("staff.xml")
        IO.File.WriteAllText(FN, "<Staff><Person><ID>1</ID><Name>Ada</Name></Person><Person><ID>2</ID><Name>Alan</Name></Person></Staff>")
        ' "Person" names the repeated element. Its child elements ID and Name come back as the
        ' field list, in document order.
        Dim Cn As New dbConnectionBase(DataSourceTypeEnum.XML, FN, "Person")
        Dim Fields As List(Of String) = Nothing
        ' The returned message is ignored. Only the field list, assigned inside the lambda once
        ' the builder closes with OK, is checked.
        TestThenOk(Sub() Fields = CommonMod.Show_GetFieldNames(Cn))
        Assert.Equal({"ID", "Name"}, Fields)
    End Sub

    <Fact>
    Sub BuilderQueriesAnOdbcSource()
        Dim Db = TempFile("people.db")
        ' Deleting the old file keeps the script's CREATE TABLE from meeting a people table left
        ' by an earlier run.
        If IO.File.Exists(Db) Then IO.File.Delete(Db)
        Dim Script = TempFile("makedb.py")
        IO.File.WriteAllText(Script, "import sqlite3, sys" & vbLf & "c = sqlite3.connect(sys.argv[1])" & vbLf &
                             "c.executescript(""CREATE TABLE people(ID INTEGER, Name TEXT); INSERT INTO people VALUES(1, 'Ada'), (2, 'Grace');"")" & vbLf & "c.commit()" & vbLf)
        ' A separate python3 process builds the SQLite file. WaitForExit makes sure the file is
        ' written before the ODBC connection opens it.
        Process.Start(New ProcessStartInfo("/usr/bin/python3", Script & " " & Db) With {.UseShellExecute = False}).WaitForExit()
        ' ORDER BY ID fixes the row order, so Rows(1) is Grace (ID 2).
        Dim Cn As New dbConnectionBase(DataSourceTypeEnum.ODBC, "Driver=SQLite3;Database=" & Db, "SELECT * FROM people ORDER BY ID")
        Dim Data As DataTable = Nothing
        Assert.Contains("successful", TestThenOk(Sub() Data = CommonMod.Show_GetData(Cn)))
        Assert.Equal("Grace", Data.Rows(1)("Name"))
        ' A source that cannot be reached: the test reports the failure.
        Dim Bad As New dbConnectionBase(DataSourceTypeEnum.ODBC, "Driver=NoSuchDriver;Database=" & Db, "SELECT 1")
        ' An unknown driver makes Test Connection report "failed", and Cancel then closes the
        ' builder. The result of Show_GetData is discarded.
        Assert.Contains("failed", TestThenOk(Sub() CommonMod.Show_GetData(Bad), "Cancel"))
    End Sub

    <Fact>
    Sub BuilderBuildsAConnection()
        ' This file is not written here. The test only types a new path into txtCsv and checks
        ' what OK writes back.
        Dim Cn As New dbConnectionBase(DataSourceTypeEnum.Csv, TempFile("people.csv"), """__,__""")
        WithModal(Sub() CommonMod.Show_Build(Cn),
                  Sub(B)
                      Part(Of Control)(B, "txtCsv").Text = TempFile("other.csv")
                      Press(B, "Ok")
                  End Sub)
        ' The builder updates the connection object passed in. ConnectionString becomes the typed
        ' path and ConnectionType stays Csv.
        Assert.Equal(TempFile("other.csv"), Cn.ConnectionString)
        Assert.Equal(DataSourceTypeEnum.Csv, Cn.ConnectionType)
    End Sub

    <Fact>
    Sub BuilderCutsAFixedWidthFileIntoColumns()
        Dim FN = TempFile("fixed.txt")
        ' Each line splits at character positions 4 and 14. For example, "2   Grace     New York"
        ' gives "2   ", "Grace     " and "New York". The breaks are typed as "14, 4", out of
        ' order, yet three columns still result.
        IO.File.WriteAllText(FN, "ID  Name      City    " & vbCrLf & "1   Ada       London" & vbCrLf & "2   Grace     New York" & vbCrLf)
        Dim Cn As New dbConnectionBase(DataSourceTypeEnum.FixedText, FN, "")
        Dim Data As DataTable = Nothing
        ' The user loads the column layout from the file's first line, sets the breaks and keeps
        ' the first line as headings.
        WithModal(Sub() Data = CommonMod.Show_GetData(Cn),
                  Sub(Builder) WithModal(Sub() Press(Builder, "Load from File"),
                                         Sub(Cols)
                                             ' The breaks are typed in descending order; the
                                             ' expected ID, Name, City columns show the order
                                             ' given does not matter.
                                             Part(Of TextBox)(Cols, "txtBreaks").Text = "14, 4"
                                             Part(Of CheckBox)(Cols, "chkHeadings").Checked = True
                                             Press(Cols, "Ok")
                                             ' The builder's Ok is pressed inside the column
                                             ' dialog's handler, right after that dialog's Ok. The
                                             ' builder is still open at that point.
                                             Press(Builder, "Ok")
                                         End Sub))
        Assert.Equal({"ID", "Name", "City"}, Data.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName))
        ' Trim allows for the padding left in a fixed-width slice such as "Grace     ".
        Assert.Equal("Grace", Data.Rows(1)("Name").ToString().Trim())
        Assert.Equal("New York", Data.Rows(1)("City").ToString().Trim())
    End Sub

End Class
