''' <summary> The nullable date: parsing, arithmetic, null handling and SQL values. </summary>
Public Class DateTimeNullableTests

    <Fact>
    Public Sub ParsesFormatsAndAddsAcrossLeapDay()
        Dim d As New DateTime_Nullable("2024-02-28")
        Assert.False(d.IsNull)
        ' Crossing the leap day: one day after the 28th is the 29th, while one year later lands on
        ' the 28th of the next February.
        Assert.Equal(New Date(2024, 2, 29), d.AddDays(1).Value)
        Assert.Equal(New Date(2025, 2, 28), d.AddYears(1).Value)
        ' The dd-MM-yyyy format accepts a one-digit day.
        Assert.Equal(New Date(2024, 3, 5), New DateTime_Nullable("5-3-2024", "dd-MM-yyyy").Value)
        Assert.Equal(New Date(2024, 3, 5, 14, 30, 0), DateTime_Nullable.GetDateFromString("2024-03-05 14:30", "yyyy-MM-dd HH:mm").Value)
        ' A two-digit year, here this year's, is read into the default window around today.
        Assert.Equal(New Date(Today.Year, 3, 5), New DateTime_Nullable("5-3-" & Today.ToString("yy"), "dd-MM-yy").Value)
        ' Subtract returns a TimeSpan; from the 28th to the first of March in a leap year is 2
        ' days.
        Assert.Equal(TimeSpan.FromDays(2), New DateTime_Nullable("2024-03-01").Subtract(d.Value))
        Assert.True(d < d.AddHours(1))
    End Sub

    <Fact>
    Public Sub NullDate_StaysNullAndGoesToSqlAsDBNull()
        ' DBNull converts implicitly to a null date.
        Dim n As DateTime_Nullable = DBNull.Value
        Assert.True(n.IsNull)
        ' Arithmetic on a null date stays null instead of throwing.
        Assert.True(n.AddDays(3).IsNull)
        Assert.True(IsDBNull(n.ToSqlValue()))
        ' The second argument is the text written for a null date.
        Assert.Equal("-", n.ToString("yyyy", "-"))
        Assert.Equal(New Date(2020, 1, 1), n.OnNull(New Date(2020, 1, 1)).Value)
        ' Unparsable text gives a null date rather than an exception.
        Assert.True(New DateTime_Nullable("not a date").IsNull)
    End Sub
End Class
