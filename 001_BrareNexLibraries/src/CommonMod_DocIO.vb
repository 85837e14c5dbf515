Imports Syncfusion.DocIO.DLS
Public Module CommonMod_DocIO
    <System.Runtime.CompilerServices.Extension>
    Public Function AddRow(ByRef Table As WTable, ParamArray CellValues() As String) As WTableRow
        ' The new row comes from the table's own AddRow, and the loop below fills its cells by
        ' position.
        Dim rw As WTableRow = Table.AddRow(True, True)
        For xx As Integer = 0 To CellValues.Count - 1
            ' Value N goes into cell N as a new paragraph, so passing more values than the row has
            ' cells fails at this index.
            CType(rw.Cells(xx), WTextBody).AddParagraph.AppendText(CellValues(xx))
        Next
        Return rw
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Sub SetCellValues(ByRef Row As WTableRow, ParamArray Values() As String)
        For xx As Integer = 0 To Values.Count - 1
            ' This adds a paragraph instead of replacing any text, so calling it twice on one row
            ' leaves both values in each cell.
            CType(Row.Cells(xx), WTextBody).AddParagraph.AppendText(Values(xx))
        Next
    End Sub
    <System.Runtime.CompilerServices.Extension>
    Public Sub SetCellWidths(ByRef Row As WTableRow, ParamArray Values() As Single)
        For xx As Integer = 0 To Values.Count - 1
            ' Widths are matched to cells by position, and cells past the last value keep their
            ' current width.
            Row.Cells(xx).Width = Values(xx)
        Next
    End Sub
End Module
