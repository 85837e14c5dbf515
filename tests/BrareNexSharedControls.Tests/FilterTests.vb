Imports BrareNex.Libraries
Imports BrareNex.Libraries.TransportObjects
Imports BrareNex.SharedControls.FilterEngines

Public Class FilterTests

    Private Shared Function Statuses() As DataTable
        Dim T As New DataTable
        T.Columns.Add("ID", GetType(Integer)) : T.Columns.Add("Name", GetType(String))
        ' The status IDs are 3, 5 and 7, so unticking one shows up as a missing number in the IN
        ' list.
        T.Rows.Add(3, "Open") : T.Rows.Add(5, "Closed") : T.Rows.Add(7, "On hold")
        Return T
    End Function

    <Fact>
    Sub FilterEngineBuildsSqlFromTickedValues()
        Dim E As New FilterEngine
        Dim F = Host(E)
        Dim Status As New FilterEngineField With {.FieldName = "StatusID", .DataType = SqlDbType.Int, .Text = "Status"}
        Status.PopulateValues(Statuses(), "ID", "Name")
        Dim StatusExt = E.Fields.Add(Status)
        ' The user unticks "Closed" (value 0 is the hidden placeholder row).
        StatusExt.FieldValues(2).Checked = False
        Dim Name = E.Fields.Add(New FilterEngineField With {.FieldName = "Name", .DataType = SqlDbType.VarChar, .Text = "Name",
                                                            .FieldType = FilterFieldTypeEnum.Custom})
        ' AddString returns the new text condition. StartsWith with "Ad" becomes LIKE @Name_0 with
        ' the parameter value "Ad%".
        With CType(Name.FieldValues, FilterEngine.FilterEngineFieldValueCollectionExt).AddString()
            .Operator = OperatorExt.StartsWith
            .Value = "Ad"
        End With
        Dim Req As New DataListRequest
        E.BuildSQL(Req)
        Assert.Equal("((StatusID IN (-1, 3, 7))) AND ((Name LIKE @Name_0))", Req.FilterString)
        Assert.Equal("Ad%", Req.Parameters(0).Value)
        ' The exclusion list matches " name " to Name, ignoring case and spaces. The same request
        ' is rebuilt, so the filter and the parameter list both lose the Name condition.
        E.BuildSQL(Req, ExcludeFields:={" name "})
        Assert.Equal("((StatusID IN (-1, 3, 7)))", Req.FilterString)
        Assert.Equal(0, Req.Parameters.Count)
        F.Close()
    End Sub

    <Fact>
    Sub PRFilterEngineBuildsSqlFromTickedValues()
        Dim E As New PRFilterEngine
        Dim F = Host(E)
        Dim Status As New FilterField(FilterFieldTypeEnum.StandardLookup) With {.FieldName = "StatusID", .DataType = SqlDbType.Int, .Text = "Status"}
        E.Fields.Add(Status)
        Status.PopulateValues(Statuses(), "ID", "Name")
        ' Unticking ID 3 (Open) leaves 5 and 7 after the placeholder -1.
        Status.FieldValues.ItemByValue(3).Checked = False
        Dim Name As New FilterField(FilterFieldTypeEnum.Custom) With {.FieldName = "Name", .DataType = SqlDbType.VarChar, .Text = "Name"}
        E.Fields.Add(Name)
        Dim Contains = Name.FieldValues.Add("O'Brien", FilterEngines.FilterFieldValueTypes.OperatorTypeEnum.s_Contains)
        ' Its editor shows the text and operator that the filter applies.
        Assert.Equal("O'Brien", Part(Of Control)(Contains.Node.CustomControl, "txtData").Text)
        Assert.Equal(FilterEngines.FilterFieldValueTypes.OperatorTypeEnum.s_Contains, Part(Of OperatorSelector)(Contains.Node.CustomControl, "OperatorSelector1").ToOperatorEnum())
        ' Without a parameter list the value is inlined. Its quote is doubled and % is added on
        ' both sides.
        Assert.Equal("((StatusID IN (-1, 5, 7))) AND ((Name LIKE '%O''Brien%'))", E.BuildSQL())
        Dim Params As DataFields = Nothing
        ' With a parameter list the SQL uses @Name_0, and the parameter holds the raw text
        ' "%O'Brien%" with a single quote.
        Assert.Equal("((StatusID IN (-1, 5, 7))) AND ((Name LIKE @Name_0))", E.BuildSQL(Params))
        Assert.Equal("%O'Brien%", Params(0).Value)
        ' Text codes of a lookup go into the IN list quoted.
        Dim Region As New FilterField(FilterFieldTypeEnum.StandardLookup) With {.FieldName = "Region", .DataType = SqlDbType.VarChar, .Text = "Region", .InvisibleValue = "-"}
        E.Fields.Add(Region)
        Dim Codes As New DataTable
        Codes.Columns.Add("Code", GetType(String)) : Codes.Columns.Add("Name", GetType(String))
        Codes.Rows.Add("N", "North") : Codes.Rows.Add("O'S", "Outer South")
        Region.PopulateValues(Codes, "Code", "Name")
        ' Text keys are quoted and inner quotes doubled, so O'S becomes 'O''S'.
        Assert.Equal("((Region IN ('-', 'N', 'O''S')))", Region.BuildSQL())
        ' A new date condition starts as "Is on" today, which covers the whole day of a date-time column.
        Dim Due As New FilterField(FilterFieldTypeEnum.Custom) With {.FieldName = "Due", .DataType = SqlDbType.DateTime, .Text = "Due"}
        E.Fields.Add(Due)
        Due.FieldValues.AddDateRange()
        ' Both bounds use today's midnight. The condition covers the half-open range from that
        ' midnight to the same moment one day later.
        Dim Day As String = Today.ToString("yyyyMMdd 00:00:00.000")
        Assert.Equal("(((Due >= '" & Day & "') AND (Due < DATEADD(day, 1, '" & Day & "'))))", Due.BuildSQL())
        F.Close()
    End Sub

End Class
