Imports Syncfusion.DocIO.DLS
Imports DocumentFormat.OpenXml.Packaging

''' <summary> Table rows written with the CommonMod_DocIO helpers and saved as a Word document. </summary>
Public Class WordExportTests

    <Fact>
    Public Sub TableRows_AreSavedToDocx()
        Dim Doc As New WordDocument
        Dim Tbl As WTable = Doc.AddSection().Body.AddTable()
        ' One row of two cells serves as the header row.
        Tbl.ResetCells(1, 2)
        Tbl.Rows(0).SetCellValues("Name", "Qty")
        Tbl.Rows(0).SetCellWidths(120, 40)
        ' AddRow appends a row after the header, giving three rows in total.
        Tbl.AddRow("Apples", "3")
        Tbl.AddRow("Pears", "5")

        Dim Fn As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString("N") & ".docx")
        Doc.Save(Fn, Syncfusion.DocIO.FormatType.Docx)
        Try
            ' Reopened read-only through the Open XML SDK, so the check does not depend on the
            ' writing library to read its own output.
            Using Word = WordprocessingDocument.Open(Fn, False)
                Dim Rows = Word.MainDocumentPart.Document.Body.Descendants(Of DocumentFormat.OpenXml.Wordprocessing.TableRow)().ToList()
                Assert.Equal(3, Rows.Count)
                Assert.Equal({"Name", "Qty"}, Rows(0).Descendants(Of DocumentFormat.OpenXml.Wordprocessing.TableCell)().Select(Function(c) c.InnerText).ToArray())
                Assert.Equal({"Pears", "5"}, Rows(2).Descendants(Of DocumentFormat.OpenXml.Wordprocessing.TableCell)().Select(Function(c) c.InnerText).ToArray())
                ' Word stores cell widths in twentieths of a point: 120 × 20 = 2400, so a row
                ' added later is expected to carry the header's widths.
                Assert.Equal("2400", Rows(2).Descendants(Of DocumentFormat.OpenXml.Wordprocessing.TableCellWidth)().First().Width.Value)
            End Using
        Finally
            IO.File.Delete(Fn)
        End Try
    End Sub
End Class
