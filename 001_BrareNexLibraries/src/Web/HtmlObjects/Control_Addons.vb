' Builds HTML element trees and turns them into markup. The shared helpers in AddActions_Helper
' each create one element, append it to a caller's list and return it so the caller can keep
' configuring it. HtmlResult holds a fragment: elements plus the scripts, style blocks and
' document-ready snippets they need. HtmlResultSet pools those head-level parts from several
' results and keeps each result's elements under a name. Document models a full page with header,
' body and footer, can render it, and converts to and from HtmlResult and a single wrapping
' element.
Imports BrareNex.Common
Imports BrareNex.Common.Extensions

Namespace Web.HtmlObjects

    ''' <summary>
    ''' Each helper appends the new element to the end of Lst, so elements render in the order the
    ''' helpers are called. In compact mode most helpers set AppendLineAfter to False so no line
    ''' break follows the element's markup.
    ''' </summary>
    Friend Class AddActions_Helper

#Region "AddElement"
        ''' <summary>
        ''' Adds NrOfBreaks separate br elements; a value of 0 or less adds none, because the loop
        ''' runs from 1.
        ''' </summary>
        Public Shared Sub AddBreak(ByRef Lst As List(Of BaseElement), Optional NrOfBreaks As Integer = 1, Optional CompactMode As Boolean = False)
            For i As Integer = 1 To NrOfBreaks
                Dim x As New BaseElement(TagEnum.br, "")
                If CompactMode Then x.AppendLineAfter = False
                Lst.Add(x)
            Next
        End Sub
        ''' <summary>
        ''' Sets CompactMode on the element itself as well as clearing AppendLineAfter, so the
        ''' compact setting also reaches the element's own rendering.
        ''' </summary>
        Public Shared Function AddElement(ByRef Lst As List(Of BaseElement), mTag As TagEnum, Optional mContent As String = "", Optional mCssClass As String = "", Optional mStyle As String = "", Optional CompactMode As Boolean = False) As Element
            Dim x As New Element(mTag, "")
            x.CssClass = mCssClass
            x.Style = New StyleBuilder(mStyle)
            x.Content = mContent
            x.CompactMode = CompactMode
            Lst.Add(x)
            If CompactMode Then x.AppendLineAfter = False
            Return x
        End Function
        ''' <summary>
        ''' Same as the TagEnum overload, but takes any tag name as text. The element is built empty
        ''' and the tag is set afterwards.
        ''' </summary>
        Public Shared Function AddElement(ByRef Lst As List(Of BaseElement), strTag As String, Optional mContent As String = "", Optional mCssClass As String = "", Optional mStyle As String = "", Optional CompactMode As Boolean = False) As Element
            Dim x As New Element
            x.Tag = strTag
            x.CssClass = mCssClass
            x.Style = New StyleBuilder(mStyle)
            x.Content = mContent
            x.CompactMode = CompactMode
            Lst.Add(x)
            If CompactMode Then x.AppendLineAfter = False
            Return x
        End Function
        ''' <summary>
        ''' The name, value, class and style go straight to the Input constructor. Only
        ''' AppendLineAfter is changed for compact mode; the input's own CompactMode is not set
        ''' here.
        ''' </summary>
        Public Shared Function AddInput(ByRef Lst As List(Of BaseElement), mType As InputTypeEnum, Optional mName As String = "", Optional mValue As String = "", Optional mCssClass As String = "", Optional mStyle As String = "", Optional CompactMode As Boolean = False) As Input
            Dim x As New Input(mType, mName, mValue, mCssClass, mStyle)
            Lst.Add(x)
            If CompactMode Then x.AppendLineAfter = False
            Return x
        End Function
        Public Shared Function AddList(ByRef Lst As List(Of BaseElement), Optional ByVal ListType As ListEnum = ListEnum.Unordered, Optional mCssClass As String = "", Optional mStyle As String = "", Optional CompactMode As Boolean = False) As TreeList
            Dim x As New TreeList(ListType, mCssClass, mStyle)
            x.CompactMode = CompactMode
            Lst.Add(x)
            If CompactMode Then x.AppendLineAfter = False
            Return x
        End Function
        Public Shared Function AddSelect(ByRef Lst As List(Of BaseElement), Optional ByVal mName As String = "", Optional mCssClass As String = "", Optional mStyle As String = "", Optional CompactMode As Boolean = False) As [Select]
            Dim x As New [Select](mName, mCssClass, mStyle)
            x.CompactMode = CompactMode
            Lst.Add(x)
            If CompactMode Then x.AppendLineAfter = False
            Return x
        End Function
        Public Shared Function AddTable(ByRef Lst As List(Of BaseElement), Optional mCssClass As String = "", Optional mStyle As String = "", Optional CompactMode As Boolean = False) As Table
            Dim x As New Table(mCssClass, mStyle)
            x.CompactMode = CompactMode
            Lst.Add(x)
            If CompactMode Then x.AppendLineAfter = False
            Return x
        End Function
        ''' <summary>
        ''' The tag is "h" followed by Nr, so Nr = 2 gives "h2". Nr is not range-checked, so 7 would
        ''' produce "h7". Line breaking is set once through AppendLineAfter = Not CompactMode rather
        ''' than by a later test.
        ''' </summary>
        Public Shared Function AddHeading(ByRef Lst As List(Of BaseElement), ByVal Nr As Byte, mContent As String, Optional CompactMode As Boolean = False) As BaseElement
            Dim x As New BaseElement With {
                .Tag = "h" & Nr.ToString.Trim,
                .Content = mContent,
                .AppendLineAfter = Not CompactMode
            }
            Lst.Add(x)
            Return x
        End Function
        ''' <summary>
        ''' The style text is written into the existing Style object's Content instead of replacing
        ''' Style, and Src becomes the only added attribute.
        ''' </summary>
        Public Shared Function AddImage(ByRef Lst As List(Of BaseElement), Src As String, Optional mCssClass As String = "", Optional mStyle As String = "", Optional CompactMode As Boolean = False) As BaseElement
            Dim bsImg As New BaseElement(TagEnum.img, "") With {
                .CssClass = mCssClass,
                .AppendLineAfter = Not CompactMode
            }
            bsImg.Style.Content = mStyle
            bsImg.Attributes.Add("src", Src)
            Lst.Add(bsImg)
            Return bsImg
        End Function
        Public Shared Function AddLink(ByRef Lst As List(Of BaseElement), ByVal Url As String, ByVal Text As String, Optional Target As Hyperlink.TargetEnum = Hyperlink.TargetEnum.empty, Optional mCssClass As String = "", Optional mStyle As String = "", Optional CompactMode As Boolean = False) As Hyperlink
            Dim x As New Hyperlink(Url, Text, Target, mCssClass, mStyle) With {
                .CompactMode = CompactMode,
                .AppendLineAfter = Not CompactMode
            }
            Lst.Add(x)
            Return x
        End Function
        ''' <summary>
        ''' With TextTagEnum.none the tag is empty and a plain BaseElement holds the text. Any other
        ''' value uses the enum member's name as the tag, e.g. a member named b gives "b". Only in
        ''' that second case does the element receive CompactMode.
        ''' </summary>
        Public Shared Function AddText(ByRef Lst As List(Of BaseElement), Txt As String, Optional Tag As TextTagEnum = TextTagEnum.none, Optional ByVal CompactMode As Boolean = False) As BaseElement
            Dim x As BaseElement = Nothing
            Dim TagTxt As String = Tag.ToString
            If Tag = TextTagEnum.none Then TagTxt = ""
            If Tag = TextTagEnum.none Then
                x = New BaseElement With {.Tag = TagTxt, .Content = Txt}
            Else
                x = New Element With {.Tag = TagTxt, .Content = Txt, .CompactMode = CompactMode}
            End If
            If CompactMode Then x.AppendLineAfter = False
            Lst.Add(x)
            Return x
        End Function
        ''' <summary>
        ''' Unlike most helpers here, compact mode is on by default, so an abbreviation stays inline
        ''' with the text around it.
        ''' </summary>
        Public Shared Function AddAbbr(ByRef Lst As List(Of BaseElement), Title As String, Optional Content As String = "", Optional CompactMode As Boolean = True) As Element
            Dim x As New Element(TagEnum.abbr, Content) With {.Title = Title, .CompactMode = CompactMode}
            Lst.Add(x)
            If CompactMode Then x.AppendLineAfter = False
            Return x
        End Function
        ''' <summary>
        ''' Compact mode is on by default. The ID is assigned only when m_ID is not blank after
        ''' trimming, so "  " leaves the form's ID untouched.
        ''' </summary>
        Public Shared Function AddForm(ByRef Lst As List(Of BaseElement), Optional mAction As String = "", Optional m_ID As String = "", Optional mName As String = "", Optional mMethod As Form.MethodEnum = Form.MethodEnum.post, Optional CompactMode As Boolean = True) As Form
            Dim x As New Form(mAction, mName, mMethod) With {.CompactMode = CompactMode}
            If m_ID.Trim <> "" Then x.ID = m_ID
            Lst.Add(x)
            If CompactMode Then x.AppendLineAfter = False
            Return x
        End Function
        Public Shared Function AddFormAjax(ByRef Lst As List(Of BaseElement), ByVal mUrl As String, ByVal InsertMode As FormAjax.InsertionModeEnum, Optional ByVal mUpdateTargetID As String = "", Optional ByVal mOnComplete As String = "", Optional CompactMode As Boolean = True) As FormAjax
            Dim x As New FormAjax(mUrl, InsertMode, mUpdateTargetID, mOnComplete) With {.CompactMode = CompactMode}
            Lst.Add(x)
            If CompactMode Then x.AppendLineAfter = False
            Return x
        End Function
#End Region

    End Class

    ''' <summary>
    ''' A self-contained fragment. Render writes its parts in a fixed order: scripts first, then
    ''' style blocks, then elements.
    ''' </summary>
    <Serializable>
    Public Class HtmlResult
        Property Elements As New List(Of BaseElement)
        Property StyleBlock As New List(Of StyleBuilder)
        Property Scripts As New List(Of Script)
        Property DocumentReady_Script As New List(Of String)

        ''' <summary>
        ''' Each flag turns one part off independently. An empty result, or one with all flags
        ''' False, returns an empty string.
        ''' </summary>
        Public Function Render(Optional RenderScripts As Boolean = True, Optional RenderStyles As Boolean = True, Optional RenderElements As Boolean = True) As String
            Dim sb As New Text.StringBuilder

            ' All Script objects and the document-ready snippets share a single script tag. The
            ' tag is written only when at least one of those two lists is non-empty.
            If RenderScripts AndAlso (Scripts.Count > 0 OrElse DocumentReady_Script.Count > 0) Then
                sb.Append("<script type=""text/javascript"">")

                For i As Integer = 0 To Scripts.Count - 1
                    Scripts(i).Render(sb, False, True, False)
                Next

                If DocumentReady_Script.Count > 0 Then
                    ' The document-ready lines are joined with vbCrLf into one new Script whose
                    ' third constructor argument is True. They are rendered after all other
                    ' scripts.
                    Dim scrFromDocReady As New Script(DocumentReady_Script.ToString(vbCrLf), "", True, "text/javascript")
                    scrFromDocReady.Render(sb, False, True, False)
                End If

                sb.Append("</script>")
            End If

            If RenderStyles AndAlso StyleBlock.Count > 0 Then CommonMod_Web.Render(StyleBlock, sb)
            If RenderElements Then
                For i As Integer = 0 To Elements.Count - 1
                    Elements(i).Render(sb)
                Next
            End If

            Return sb.ToString
        End Function

        ''' <summary>
        ''' Empty CssClass, Style or ID arguments are skipped rather than assigned. Style is added
        ''' to the element's existing style instead of replacing it. The element goes to the end of
        ''' Elements.
        ''' </summary>
        Public Function AddElement(ByVal Tag As TagEnum, Optional CssClass As String = "", Optional Style As String = "", Optional ID As String = "") As Element
            Dim x As New Element(Tag, "")
            If CssClass <> "" Then x.CssClass = CssClass
            If Style <> "" Then x.Style.Add(Style)
            If ID <> "" Then x.ID = ID
            Elements.Add(x)
            Return x
        End Function

    End Class

    ''' <summary>
    ''' Merges several results for one page. Style blocks, scripts and document-ready snippets are
    ''' pooled into shared lists. Each result's elements stay separate under the name given, so
    ''' RenderHeader emits the shared parts once and RenderElements places each set where it is
    ''' needed.
    ''' </summary>
    <Serializable>
    Public Class HtmlResultSet
        Property StyleBlock As New List(Of StyleBuilder)
        Property Scripts As New List(Of Script)
        Property DocumentReady_Script As New List(Of String)
        Property ElementSets As New NameValueCollection(Of List(Of BaseElement))

        ''' <summary>
        ''' Shared parts are appended in call order, so results added earlier also render their
        ''' scripts and styles earlier.
        ''' </summary>
        Public Sub AddResult(Name As String, Res As HtmlResult)

            If Res.StyleBlock.Count > 0 Then StyleBlock.AddRange(Res.StyleBlock)
            If Res.Scripts.Count > 0 Then Scripts.AddRange(Res.Scripts)
            If Res.DocumentReady_Script.Count > 0 Then DocumentReady_Script.AddRange(Res.DocumentReady_Script)

            ElementSets.Add(Name, Res.Elements, "")
        End Sub
        Public Sub AddResult(Name As String, Res As Document)
            If Res.Header.StyleBlock.Count > 0 Then StyleBlock.AddRange(Res.Header.StyleBlock)
            ' Takes every header child whose tag is "script". Children that are already Script
            ' objects are kept as they are. Any other script element is rebuilt as a new Script
            ' from its Content alone, so its attributes are not carried over.
            Dim LstScripts = (From Item In Res.Header.Children Where Item.Tag = "script").Select(Function(Item) If(TypeOf Item Is Script, CType(Item, Script), New Script(Item.Content, "", False, "text/javascript"))).ToList
            If LstScripts.Count > 0 Then Scripts.AddRange(LstScripts)
            If Res.Header.DocumentReady_Script.Count > 0 Then DocumentReady_Script.AddRange(Res.Header.DocumentReady_Script)

            ElementSets.Add(Name, Res.Body.Children, "")
        End Sub
        ''' <summary>
        ''' Same layout as HtmlResult.Render's script and style part, except that document-ready
        ''' snippets are joined with "; " instead of vbCrLf.
        ''' </summary>
        Public Function RenderHeader(Optional RenderScripts As Boolean = True, Optional RenderStyles As Boolean = True) As String
            Dim sb As New Text.StringBuilder

            If RenderScripts AndAlso (Scripts.Count > 0 OrElse DocumentReady_Script.Count > 0) Then
                sb.Append("<script type=""text/javascript"">")

                For i As Integer = 0 To Scripts.Count - 1
                    Scripts(i).Render(sb, False, True, False)
                Next

                If DocumentReady_Script.Count > 0 Then
                    Dim scrFromDocReady As New Script(DocumentReady_Script.ToString("; "), "", True, "text/javascript")
                    scrFromDocReady.Render(sb, False, True, False)
                End If

                sb.Append("</script>")
            End If

            If RenderStyles AndAlso StyleBlock.Count > 0 Then CommonMod_Web.Render(StyleBlock, sb)

            Return sb.ToString
        End Function
        ''' <summary>
        ''' A non-empty Name renders only that set. An empty Name renders every set in the order
        ''' they were added.
        ''' </summary>
        Public Function RenderElements(Optional Name As String = "") As String
            Dim sb As New Text.StringBuilder

            If Name <> "" Then
                Dim Elms = ElementSets(Name).Value
                For i As Integer = 0 To Elms.Count - 1
                    Elms(i).Render(sb)
                Next

            Else
                For x As Integer = 0 To ElementSets.Count - 1
                    Dim Elms = ElementSets(x).Value
                    For i As Integer = 0 To Elms.Count - 1
                        Elms(i).Render(sb)
                    Next
                Next

            End If

            Return sb.ToString
        End Function

    End Class

    ''' <summary>
    ''' A full page made of a head section, a body element and a footer element, each created when
    ''' the Document is constructed.
    ''' </summary>
    <Serializable>
    Public Class Document
        Property Header As New HeaderSection
        Property Body As New Element With {.Tag = "body"}
        Property Footer As New Element With {.Tag = "footer"}

        ''' <summary>
        ''' A head element whose tag is fixed to "head" and cannot be changed. It also carries
        ''' document-ready snippets that render after its other children.
        ''' </summary>
        <Serializable>
        Public Class HeaderSection
            Inherits Element

            Property DocumentReady_Script As New List(Of String)

            Public Sub New()
                MyBase.New()
                _Tag = "head"
                _CanChangeTag = False
            End Sub
            ''' <summary>
            ''' The snippets are wrapped in a jQuery $(document).ready call, so the page must load
            ''' jQuery. They are joined by single spaces, so each snippet must be complete on its
            ''' own: "a()" and "b()" would become "a() b()", which does not parse.
            ''' </summary>
            Protected Overrides Sub Render_Contents(ByRef sb As System.Text.StringBuilder)
                MyBase.Render_Contents(sb)
                If DocumentReady_Script.Count > 0 Then
                    sb.AppendLine()
                    sb.AppendLine("<script type=""text/javascript"">")
                    sb.AppendLine("$(document).ready(function() {")
                    sb.Append(DocumentReady_Script.ToString(" "))
                    sb.AppendLine("});")
                    sb.AppendLine("</script>")
                End If
            End Sub

            ''' <summary>
            ''' The second field/value pair is optional, which lets one helper cover both
            ''' two-attribute and single-attribute meta tags.
            ''' </summary>
            Public Function AddMeta(Field1 As String, Value1 As String, Optional Field2 As String = "", Optional Value2 As String = "") As Meta
                Dim x As New Meta(Field1, Value1, Field2, Value2)
                Children.Add(x)
                Return x
            End Function
            Public Function AddMeta_IE_edge() As Meta
                Return AddMeta("http-equiv", "X-UA-Compatible", "content", "IE=edge")
            End Function
            ''' <summary>
            ''' Passes only the first pair, so the default produces a meta element with charset set
            ''' to utf-8.
            ''' </summary>
            Public Function AddMeta_Charset(Optional value As String = "utf-8") As Meta
                Return AddMeta("charset", value)
            End Function
            Public Function AddTitle(ByVal Title As String) As BaseElement
                Dim x As New BaseElement With {
                    .Tag = "title",
                    .Content = Title
                }
                Children.Add(x)
                Return x
            End Function
            Public Function IncludeStylesheet(ByVal Location As String) As Meta
                Dim x As New Meta(IncludeTagEnum.stylesheet, Location)
                Children.Add(x)
                Return x
            End Function
            Public Function IncludeScript(ByVal Location As String) As Meta
                Dim x As New Meta(IncludeTagEnum.script, Location)
                Children.Add(x)
                Return x
            End Function
            ''' <summary>
            ''' The ID argument is always assigned, even when it is empty. The type attribute is
            ''' fixed to text/javascript.
            ''' </summary>
            Public Function AddJavaScript(ByVal mScriptContent As String, Optional ByVal ID As String = "") As BaseElement
                Dim x As New BaseElement(TagEnum.script, "") With {
                    .Content = mScriptContent,
                    .ID = ID
                }
                x.Attributes.Add("type", "text/javascript")
                Children.Add(x)
                Return x
            End Function

        End Class

        Public Function Render() As String
            Return Render(DocRenderStyleEnum.Complete)
        End Function
        ''' <summary>
        ''' Only DocRenderStyleEnum.Complete writes the doctype and the html element, with lang set
        ''' to en. ContainerTags is True only in that mode and is passed as both the second and
        ''' fourth arguments to Render for the header and the body.
        ''' </summary>
        Public Function Render(How As DocRenderStyleEnum) As String
            Dim Html As New Text.StringBuilder

            Dim ContainerTags As Boolean = How = DocRenderStyleEnum.Complete
            If How = DocRenderStyleEnum.Complete Then
                Html.AppendLine("<!DOCTYPE html>")
                Html.AppendLine("<html lang=""en"">")
            End If
            If Header IsNot Nothing Then
                Header.Render(Html, ContainerTags, True, ContainerTags)
            End If
            If Body IsNot Nothing Then
                Body.Render(Html, ContainerTags, True, ContainerTags)
            End If
            ' The footer is rendered only when it has content or children, and always through the
            ' default Render overload, whatever How is.
            If Footer IsNot Nothing AndAlso (Footer.Content <> "" OrElse Footer.Children.Count > 0) Then
                Footer.Render(Html)
            End If
            If How = DocRenderStyleEnum.Complete Then Html.AppendLine("</html>")

            Return Html.ToString
        End Function

        ''' <summary>
        ''' Reading returns only the body's setting. Writing applies the same value to the header,
        ''' body and footer.
        ''' </summary>
        Public Property CompactMode As Boolean
            Get
                Return Body.CompactMode
            End Get
            Set(value As Boolean)
                Body.CompactMode = value
                Header.CompactMode = value
                Footer.CompactMode = value
            End Set
        End Property
        ''' <summary>
        ''' Searches the header, then the body, then the footer, and returns the first match. When
        ''' nothing matches, the footer search's result is returned.
        ''' </summary>
        Public Function Find(elementID As String) As BaseElement
            Dim Item = Header.Find(elementID)
            If Item IsNot Nothing Then Return Item
            Item = Body.Find(elementID)
            If Item IsNot Nothing Then Return Item
            Return Footer.Find(elementID)
        End Function
        ''' <summary>
        ''' The BaseElement from Find is converted to Element. A match that is not an Element raises
        ''' InvalidCastException.
        ''' </summary>
        Public Function FindEx(elementID As String) As Element
            Return Find(elementID)
        End Function

        ''' <summary>
        ''' Appends the other document's style blocks, document-ready snippets and the children of
        ''' its header, body and footer. The footer's own Content is not copied.
        ''' </summary>
        Public Sub ImportFrom(OtherDoc As Document)
            If OtherDoc.Header.StyleBlock.Count > 0 Then Header.StyleBlock.AddRange(OtherDoc.Header.StyleBlock)
            If OtherDoc.Header.DocumentReady_Script.Count > 0 Then Header.DocumentReady_Script.AddRange(OtherDoc.Header.DocumentReady_Script)
            If OtherDoc.Header.Children.Count > 0 Then Header.Children.AddRange(OtherDoc.Header.Children)
            If OtherDoc.Body.Children.Count > 0 Then Body.Children.AddRange(OtherDoc.Body.Children)
            If OtherDoc.Footer.Children.Count > 0 Then Footer.Children.AddRange(OtherDoc.Footer.Children)
        End Sub
        ''' <summary>
        ''' Scripts become header children. Elements go to AddElementsTo, or to the body when it is
        ''' Nothing. Because the parameter is ByRef, a caller's variable that held Nothing points to
        ''' the body afterwards. That reassignment happens only when Res has elements.
        ''' </summary>
        Public Sub ImportFrom(Res As HtmlResult, Optional ByRef AddElementsTo As Element = Nothing)
            If Res.StyleBlock.Count > 0 Then Header.StyleBlock.AddRange(Res.StyleBlock)
            If Res.DocumentReady_Script.Count > 0 Then Header.DocumentReady_Script.AddRange(Res.DocumentReady_Script)
            If Res.Scripts.Count > 0 Then Header.Children.AddRange(Res.Scripts)
            If Res.Elements.Count > 0 Then
                If AddElementsTo Is Nothing Then AddElementsTo = Body
                AddElementsTo.Children.AddRange(Res.Elements)
            End If
        End Sub
        ''' <summary>
        ''' Packs the page into one element, so it can be embedded in another tree. The footer is
        ''' left out.
        ''' </summary>
        Public Function ExportToSingleElement(Optional ElementType As TagEnum = TagEnum.div, Optional id As String = "") As Element
            Dim Result As New Element(ElementType, "")
            If id <> "" Then Result.ID = id
            If Header.StyleBlock.Count > 0 Then Result.StyleBlock.AddRange(Header.StyleBlock)
            ' Document-ready snippets are joined with vbCrLf into one Script that becomes the
            ' wrapper's first child.
            If Header.DocumentReady_Script.Count > 0 Then Result.Children.Add(New Script(Header.DocumentReady_Script.ToString(vbCrLf), "", True, "text/javascript"))
            If Header.Children.Count > 0 Then
                For i = 0 To Header.Children.Count - 1
                    ' Header children are filtered by their tag text, so only those tagged "meta"
                    ' are dropped. A title element, for example, is still copied into the wrapper.
                    If Header.Children(i).Tag <> "meta" Then Result.Children.Add(Header.Children(i))
                Next
            End If
            Result.Children.AddRange(Body.Children)
            Return Result
        End Function
        ''' <summary>
        ''' The reverse of ImportFrom(HtmlResult): style blocks and document-ready snippets carry
        ''' over directly.
        ''' </summary>
        Public Function ExportToHtmlResult() As HtmlResult
            Dim Result As New HtmlResult
            If Header.StyleBlock.Count > 0 Then Result.StyleBlock.AddRange(Header.StyleBlock)
            If Header.DocumentReady_Script.Count > 0 Then Result.DocumentReady_Script.AddRange(Header.DocumentReady_Script)

            For i = 0 To Header.Children.Count - 1
                ' Every header child tagged "script" is rebuilt as a new Script from its Content,
                ' including children that are already Script objects. Other header children, such
                ' as title or meta, are not exported.
                If Header.Children(i).Tag = "script" Then
                    Result.Scripts.Add(New Script(Header.Children(i).Content, "", False, "text/javascript"))
                End If
            Next

            ' Body children come first, then footer children, in one flat Elements list. The body
            ' and footer container tags themselves are not kept.
            If Body.Children.Count > 0 Then Result.Elements.AddRange(Body.Children)
            If Footer.Children.Count > 0 Then Result.Elements.AddRange(Footer.Children)

            Return Result
        End Function

    End Class


End Namespace
