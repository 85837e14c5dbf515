Imports BrareNex.Libraries.Web.HtmlObjects

''' <summary> HTML elements built with the Add... methods and rendered to text. </summary>
Public Class HtmlTests

    <Fact>
    Public Sub FormWithFieldsTableAndList_RendersMarkup()
        Dim Doc As New Document
        Doc.Header.AddTitle("Sign up")
        ' The arguments become action, id and name; the test expects method post to be added and
        ' the attributes in the order id, action, method, name.
        Dim Frm As Form = Doc.Body.AddForm("/save", "f1", "signup")
        Frm.AddControl_Label("Name", "name")
        ' A row count of 1 gives an input, the length and placeholder become attributes and the
        ' last argument the id, and the ampersand in the value is written as &amp;.
        Frm.AddControl_Textbox("name", "Ann & Bob", 40, "Your name", 1, "name")
        ' Three rows give a textarea, the zero length and empty placeholder add no attributes, and
        ' < in the text is encoded.
        Frm.AddControl_Textbox("notes", "a<b", 0, "", 3)
        ' A checkbox with label text is wrapped inside a label whose For names the id.
        Frm.AddControl_Checkbox("agree", "1", True, "I agree", "agree")
        ' AddTable, AddRow and AddCell each return the new element, so the chain ends at the cell.
        Dim Cell = Frm.AddTable("grid").AddRow().AddCell()
        Cell.AddText("cell")
        Frm.AddList(ListEnum.Ordered).AddElement("li", "first")
        Frm.AddControl_InputButton(True, "Send")

        Dim Html As String = Doc.Render()
        Assert.StartsWith("<!DOCTYPE html>", Html)
        Assert.Contains("<title>Sign up</title>", Html)
        Assert.Contains("<form id=""f1"" action=""/save"" method=""post"" name=""signup"">", Html)
        ' The attribute is written as For with a capital F, and the test matches it exactly.
        Assert.Contains("<label For=""name"">Name</label>", Html)
        Assert.Contains("<input maxlength=""40"" placeholder=""Your name"" id=""name"" type=""text"" name=""name"" value=""Ann &amp; Bob"" />", Html)
        Assert.Contains("<textarea rows=""3"" name=""notes"">a&lt;b</textarea>", Html)
        Assert.Contains("<label For=""agree""><input checked=""checked"" id=""agree"" type=""checkbox"" name=""agree"" value=""1"" />I agree</label>", Html)
        Assert.Contains("<table class=""grid""><tr><td>cell</td></tr></table>", Html)
        Assert.Contains("<ol><li>first</li></ol>", Html)
        Assert.Contains("<input type=""submit"" value=""Send"" />", Html)
        Assert.EndsWith("</html>" & Environment.NewLine, Html)
    End Sub

    <Fact>
    Public Sub AjaxFormAndStyles_Render()
        Dim Root As New Element(TagEnum.div)
        ' The update target gets a # prefix, and AddBsCol joins size and width as col-md-6 before
        ' the extra class.
        Root.AddFormAjax("/list", FormAjax.InsertionModeEnum.after, "results", "done()").AddBsRow().AddBsCol(BsColSizeEnum.md, 6, "x")
        ' The rule is written inside braces with a semicolon added.
        Root.AddStyleBlock("p.note", "color: red")
        Dim Html As String = Root.Render()
        Assert.Contains("<form action=""/list"" method=""post"" data-ajax=""true"" data-ajax-method=""post"" data-ajax-mode=""after"" data-ajax-update=""#results"" data-ajax-complete=""done()"">", Html)
        Assert.Contains("<div class=""row""><div class=""col-md-6 x""></div></div>", Html)
        Assert.Contains("p.note {color: red;}", Html)
    End Sub
End Class
