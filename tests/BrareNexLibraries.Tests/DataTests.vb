Imports BrareNex.Libraries.DataHelpers

''' <summary> Field descriptions, their SQL parameters and the SELECT builder. </summary>
Public Class DataTests

    <Fact>
    Public Sub DataFields_HoldValuesWithTheirSqlTypes()
        Dim Flds As New DataFields
        ' Add returns the new field, so its Value can be set in the same statement.
        Flds.Add("Name", "Name", SqlDbType.VarChar).Value = "Ann"
        ' AddS takes its type from the value: a DateTime_Nullable gives a field whose parameter is
        ' typed DateTime, as checked below.
        Flds.AddS("Born", New DateTime_Nullable(New Date(1990, 5, 17)))
        ' A Boolean is expected to be held as 1 with type TinyInt.
        Flds.AddS("Active", True)
        ' When the value equals the third argument, the field holds DBNull, so this zero quantity
        ' is stored as null.
        Flds.AddS("Qty", 0L, 0L)
        ' With an explicit Decimal type, the Long 12 is expected to be held as a Decimal.
        Flds.AddS("Price", 12L, Nothing, SqlDbType.Decimal)

        ' Lookups ignore case: NAME and name both find the field added as Name.
        Assert.True(Flds.Contains("NAME"))
        Assert.Equal("Ann", Flds("name").Value)
        Assert.Equal(New Date(1990, 5, 17), Flds("Born").Value)
        Assert.Equal(1, Flds("Active").Value)
        Assert.Equal(SqlDbType.TinyInt, Flds("Active").DataType)
        Assert.True(IsDBNull(Flds("Qty").Value))
        Assert.IsType(Of Decimal)(Flds("Price").Value)
        Assert.True(Flds("Price").IsDataTypeNumeric())

        ' GetParameter names the parameter after the field with an @ prefix.
        Dim Param = Flds("Born").GetParameter()
        Assert.Equal("@Born", Param.ParameterName)
        Assert.Equal(SqlDbType.DateTime, Param.SqlDbType)
    End Sub

    <Fact>
    Public Sub DateField_TakesNoTextAndCopiesKeepEverything()
        Assert.True(IsDBNull(New DataField("Due", SqlDbType.DateTime).Value))
        Dim Fld As New DataField("Due", SqlDbType.DateTime, "Due date", True, DataField.FieldUpdatableEnum.InsertOnly)
        ' Text that is not a date is stored as DBNull rather than raising an error.
        Fld.Value = "not a date"
        Assert.True(IsDBNull(Fld.Value))
        ' Setting the .NET type maps it to the matching SqlDbType, Integer to Int.
        Fld.DataType_AsType = GetType(Integer)
        Assert.Equal(SqlDbType.Int, Fld.DataType)

        ' The clone keeps the caption, which ToString returns, and the Updatable setting.
        Dim Copy = CType(Fld.Clone(), DataField)
        Assert.Equal("Due date", Copy.ToString())
        Assert.Equal(DataField.FieldUpdatableEnum.InsertOnly, Copy.Updatable)
    End Sub

    <Fact>
    Public Sub QueryBuilder_WritesJoinsAndGrouping()
        ' The field list is split on commas and rejoined with a comma and a space; because SUM is
        ' an aggregate, the plain field c.Name is expected in GROUP BY as well.
        Dim Q As New QueryBuilder("Orders o", "c.Name,SUM(o.Total) AS Total")
        ' AddSource returns the join, so AddFieldJoin calls chain; the first condition follows ON
        ' and the later one is prefixed with OR.
        Q.AddSource("Customers c", "", JoinTypeEnum.LEFT_OUTER_JOIN).AddFieldJoin("o.CustomerID", "c.ID").AddFieldJoin("o.Region", "c.Region", JoinPrefixEnum.OR)
        Q.Where = "o.Total > @Min"
        Q.Order_By = "c.Name"
        ' The parameter is named without @, and ToCommand gives it the @ prefix.
        Q.AddParameter("Min", SqlDbType.Money, 10D)

        ' The expected text has two spaces after the WHERE and GROUP BY clauses, so any change in
        ' clause spacing breaks this exact match.
        Assert.Equal("SELECT c.Name, SUM(o.Total) AS Total FROM Orders o LEFT OUTER JOIN Customers c ON o.CustomerID = c.ID OR o.Region = c.Region WHERE o.Total > @Min  GROUP BY c.Name  ORDER BY c.Name", Q.ToString())
        Assert.Equal("@Min", Q.ToCommand().Parameters(0).ParameterName)
        ' A source with no join type is listed after a comma, and a cross join has no ON.
        Dim Plain As New QueryBuilder("Orders o")
        Plain.AddSource("Customers c")
        Plain.AddSource("Regions r", "", JoinTypeEnum.CROSS_JOIN)
        Assert.Equal("SELECT * FROM Orders o, Customers c CROSS JOIN Regions r", Plain.ToString())
    End Sub

    <Fact>
    Public Sub dbConnection_ReadsAnOdbcSource()
        ' A fresh file name per run keeps runs from sharing a database.
        Dim Db As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid.ToString("N") & ".db")
        ' Needs an ODBC driver registered as SQLite3 on the machine that runs the tests.
        Dim Cs As String = "Driver=SQLite3;Database=" & Db
        Try
            ' The seeding connection is closed before dbConnection opens its own.
            Using Cn As New Odbc.OdbcConnection(Cs)
                Cn.Open()
                Call New Odbc.OdbcCommand("CREATE TABLE people(ID INTEGER, Name TEXT)", Cn).ExecuteNonQuery()
                Call New Odbc.OdbcCommand("INSERT INTO people VALUES(1, 'Ada'), (2, 'Grace')", Cn).ExecuteNonQuery()
            End Using
            ' ORDER BY ID fixes the row order, so Rows(1) is the second inserted row.
            Dim Src As New dbConnection(DataSourceTypeEnum.ODBC, Cs) With {.SqlSelect = "SELECT ID, Name FROM people ORDER BY ID"}
            Assert.Equal("Grace", Src.GetDataTable().Rows(1)("Name"))
            Assert.Equal({"ID", "Name"}, Src.GetFieldNames())
        Finally
            IO.File.Delete(Db)
        End Try
    End Sub

    <Fact>
    Public Sub QueryBuilder_WritesHavingAfterGroupBy()
        ' The third and fourth arguments become the condition and ORDER BY; with
        ' HavingInsteadOfWhere the condition is written as HAVING, after the GROUP BY taken from
        ' the plain Region field.
        Dim Q As New QueryBuilder("Orders", "Region,SUM(Total) AS Total", "SUM(Total) > 5", "Region")
        Q.HavingInsteadOfWhere = True
        Assert.Equal("SELECT Region, SUM(Total) AS Total FROM Orders GROUP BY Region  HAVING SUM(Total) > 5  ORDER BY Region", Q.ToString())
    End Sub
End Class
