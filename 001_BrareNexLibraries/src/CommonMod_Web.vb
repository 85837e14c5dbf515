' Helpers for building ASP.NET table rows and CSS style blocks. One Add overload wraps cells in a
' new row and appends it to a row collection. The other creates a StyleBuilder for a tag and
' appends it to a list. Render emits each builder's output inside one style element, and the
' string overload delegates to the StringBuilder overload.
Imports BrareNex.Libraries.Web
Public Module CommonMod_Web
    Public Function Add(ByRef Src As System.Web.UI.WebControls.TableRowCollection, ParamArray Cells() As System.Web.UI.WebControls.TableCell) As System.Web.UI.WebControls.TableRow
        Dim htr As New System.Web.UI.WebControls.TableRow
        htr.Cells.AddRange(Cells)
        ' The new row is returned after it is added, so callers can keep setting its properties.
        Src.Add(htr)
        Return htr
    End Function
    Public Function Render(StyleBlock As List(Of HtmlObjects.StyleBuilder)) As String
        Dim sb As New Text.StringBuilder("")
        Render(StyleBlock, sb)
        Return sb.ToString
    End Function
    Public Sub Render(StyleBlock As List(Of HtmlObjects.StyleBuilder), ByRef sb As Text.StringBuilder)
        ' A Nothing or empty list writes nothing, not even empty style tags, so the string
        ' overload returns "".
        If StyleBlock Is Nothing OrElse StyleBlock.Count = 0 Then Exit Sub
        sb.AppendLine("<style type=""text/css"">")
        For i As Integer = 0 To StyleBlock.Count - 1
            sb.AppendLine(StyleBlock(i).Render)
        Next
        sb.AppendLine("</style>")
    End Sub
    Public Function Add(ByRef StyleBlock As List(Of HtmlObjects.StyleBuilder), Tag As String) As HtmlObjects.StyleBuilder
        Dim Style As New HtmlObjects.StyleBuilder With {.Tag = Tag}
        StyleBlock.Add(Style)
        Return Style
    End Function

End Module
