''' <summary> Compression of text, tables and objects to bytes and back. </summary>
Public Class CompressionTests

    <Fact>
    Public Sub StringAndTable_CompressAndExtract()
        ' Joining 1 to 300 with commas gives 792 digits and 299 commas, 1091 characters of
        ' repetitive text, so the packed bytes are expected to be shorter.
        Dim Text As String = String.Join(",", Enumerable.Range(1, 300))
        Dim Cls As New Compression(True)
        Dim Packed As Byte() = Cls.Compress(Text)
        Assert.True(Packed.Length < Text.Length)
        Assert.Equal(Text, Cls.ExtractString(Packed))

        Dim Tbl As New DataTable("People")
        Tbl.Columns.Add("Name", GetType(String))
        Tbl.Rows.Add("Ann") : Tbl.Rows.Add("Bob")
        ' The shared Extract_AsDataTable reads bytes made by the instance Compress, and the test
        ' expects the table name and row order to survive.
        Dim Back As DataTable = Compression.Extract_AsDataTable(Cls.Compress(Tbl))
        Assert.Equal("People", Back.TableName)
        Assert.Equal("Bob", Back.Rows(1)("Name"))
    End Sub

    <Fact>
    Public Sub Object_CompressedAtAnyLevel_ExtractsTheSame()
        Dim Values As New List(Of String) From {"one", "two", "three"}
        ' Each level, including 0 and -1, must extract to a list equal to the original.
        For Each Level As Integer In {0, 1, 9, -1}
            Dim Back = CType(Compression.Extract(Compression.Compress(Values, Level)), List(Of String))
            Assert.Equal(Values, Back)
        Next
    End Sub
End Class
