' Builds HTML markup from an in-memory element tree, where BaseElement holds one tag with its
' attributes and text and Element adds an ordered list of child elements and style blocks.
' Rendering always runs in three steps, opening tag, contents and closing tag, and Element
' overrides only the contents step to walk its children in order. The Add methods create a child,
' append it to Children and return either that child or the parent for chaining. Find searches the
' tree depth-first by ID. The CompactMode flag is passed to every helper call and controls line
' breaks after form controls.
Imports BrareNex.Common.Extensions

Namespace Web.HtmlObjects

  <Serializable>
  Public Class BaseElement
    Implements IBaseElement

#Region " Constructors "

    Public Sub New()
    End Sub

    ''' <summary>
    ''' AppendLineAfter comes only from the tag type: the listed tags, div included, get False, and
    ''' every other tag gets True. For example, TagEnum.span gives False and TagEnum.p gives True.
    ''' The parameterless constructor keeps the defaults instead, which are tag "p" and
    ''' AppendLineAfter True.
    ''' </summary>
    Public Sub New(TagType As TagEnum, Optional strID As String = "")
      ' The enum member name becomes the literal tag text, so TagEnum.h2 renders as "<h2". The
      ' assignment is ignored while _CanChangeTag is False.
      Tag = TagType.ToString()

      'Nicht inline?
      AppendLineAfter = Not {TagEnum.a, TagEnum.abbr, TagEnum.b,
                             TagEnum.h1, TagEnum.h2, TagEnum.h3, TagEnum.h4, TagEnum.h5, TagEnum.h6,
                             TagEnum.i, TagEnum.img, TagEnum.input, TagEnum.label, TagEnum.small, TagEnum.span, TagEnum.td, TagEnum.u, TagEnum.th, TagEnum.div
                             }.Contains(TagType)

      ID = strID
    End Sub

#End Region

#Region " Rendering "

    ''' <summary> Gibt Markup für das Element zurück. </summary>
    Public Overridable Function Render() As String

      ' Convenience overload that renders into a new buffer. Derived classes that override the
      ' StringBuilder overload are picked up here as well, because that call is virtual.
      Dim sb As New System.Text.StringBuilder("")
      Render(sb)
      Return sb.ToString()
    End Function

    ''' <summary>
    ''' Every full render goes through these three overridable steps in this order. Subclasses
    ''' change one step without having to reimplement the others.
    ''' </summary>
    Public Overridable Sub Render(ByRef sb As System.Text.StringBuilder)

      Render_Begin(sb)
      Render_Contents(sb)
      Render_End(sb)
    End Sub

    ''' <summary>
    ''' Renders only the parts that are selected. A caller can write the opening tag, insert its own
    ''' markup, and later write the closing tag from a second call on the same element.
    ''' </summary>
    Public Function Render(BeginTag As Boolean, Contents As Boolean, ClosingTag As Boolean) As String

      Dim sb As New System.Text.StringBuilder("")
      Render(sb, BeginTag, Contents, ClosingTag)
      Return sb.ToString()
    End Function

    ''' <summary>
    ''' The flags are independent. Contents can be rendered without any tags, or tags without
    ''' contents.
    ''' </summary>
    Public Sub Render(ByRef sb As System.Text.StringBuilder, BeginTag As Boolean, Contents As Boolean, ClosingTag As Boolean)

      If BeginTag Then Render_Begin(sb)
      If Contents Then Render_Contents(sb)
      If ClosingTag Then Render_End(sb)
    End Sub

    ''' <summary>
    ''' When AddClosingBracket is False, the tag is left open after the attributes, so an override
    ''' can append more attributes and then write the "&gt;" itself.
    ''' </summary>
    Protected Overridable Sub Render_Begin(ByRef sb As System.Text.StringBuilder, Optional AddClosingBracket As Boolean = True)
      ' An empty Tag suppresses both the opening and the closing tag, but Render_Contents still
      ' runs. An element with Tag "" therefore renders as plain content.
      If Tag = "" Then Exit Sub

      sb.Append("<" & Tag)

      'Attributes
      If Title.Trim() <> "" Then
        ' Title is emitted trimmed, while ID, CssClass, Style and OnClick below are only trimmed
        ' for the emptiness test and are written exactly as stored.
        sb.AppendFormat(" title=""{0}""", Title.Trim())
      End If
      ' Attributes are fetched by position through ElementAtOrDefault on the key collection, so
      ' the loop visits keys in the dictionary's enumeration order.
      Dim Count As Integer = Attributes.Count - 1
      For iAttrib As Integer = 0 To Count
        Dim OneAttrib As String = Attributes.Keys.ElementAtOrDefault(iAttrib)
        ' Only values from Attributes get double quotes replaced by &quot;. Title, ID, CssClass,
        ' Style and OnClick are written as given. The output order is title, then Attributes in
        ' dictionary order, then id, class, style and onclick.
        sb.AppendFormat(" {0}=""{1}""", OneAttrib, Attributes(OneAttrib).Replace("""", "&quot;"))
      Next

      'ID
      If ID.Trim() <> "" Then
        ' A blank or whitespace-only ID is skipped, so elements without an ID produce no id
        ' attribute.
        sb.AppendFormat(" id=""{0}""", ID)
      End If

      'Css klassen zuweisen
      If CssClass.Trim() <> "" Then
        sb.AppendFormat(" class=""{0}""", CssClass)
      End If

      'CSS-Style von StyleBuilder laden
      If Style.Content.Trim <> "" Then
        ' Style is written only when the StyleBuilder's Content is non-blank.
        sb.AppendFormat(" style=""{0}""", Style.Content)
      End If

      If OnClick.Trim() <> "" Then
        sb.AppendFormat(" onclick=""{0}""", OnClick)
      End If

      If AddClosingBracket Then
        ' Void tags such as br and img are closed in XHTML style, giving for example "<img
        ' src=\"x\" />".
        If IsSoloTag Then sb.Append(" /")
        sb.Append(">")
      End If

    End Sub

    ''' <summary>
    ''' Void tags get no closing tag, only the optional line break. Other tags get "&lt;/tag&gt;",
    ''' followed by a newline when AppendLineAfter is True.
    ''' </summary>
    Protected Overridable Sub Render_End(ByRef sb As System.Text.StringBuilder)

      If Tag = "" Then Exit Sub
      If IsSoloTag Then
        'No closing Tag
        If AppendLineAfter Then sb.AppendLine()
      Else
        If AppendLineAfter Then
          sb.AppendLine(FormatStr("</{0}>", Tag))
        Else
          sb.Append(FormatStr("</{0}>", Tag))
        End If
      End If

    End Sub

    ''' <summary>
    ''' The base class writes Content unchanged; any encoding has to be done before it is stored,
    ''' for example through SetContent or the EncodeContent parameters.
    ''' </summary>
    Protected Overridable Sub Render_Contents(ByRef sb As System.Text.StringBuilder)
      sb.Append(Content)
    End Sub

#End Region

#Region " Properties "

    ''' <summary>
    ''' Setting Tag is ignored while _CanChangeTag is False, which lets a subclass fix its tag name
    ''' against later assignment.
    ''' </summary>
    Public Overridable Property Tag() As String
      Get
        Return _Tag
      End Get
      Set(ByVal value As String)
        If _CanChangeTag Then _Tag = value
      End Set
    End Property
    Protected _CanChangeTag As Boolean = True
    ''' <summary>
    ''' "p" is the tag used when the parameterless constructor is called.
    ''' </summary>
    Protected _Tag As String = "p"

    Public Property ID As String = ""
    Public Property CssClass As String = ""
    Public Property Title As String = ""
    Public Property Style As StyleBuilder = New StyleBuilder With {.Tag = ""}
    ''' <summary>
    ''' Keys are case-sensitive and unique. Adding an existing key through Attributes.Add or
    ''' AddAttrPlus throws ArgumentException instead of overwriting the value.
    ''' </summary>
    Public Property Attributes As New Dictionary(Of String, String)
    Public Property Content As String = ""
    Public Property OnClick As String = ""
    ''' <summary> Soll nach dem Schliesstag noch ein Zeilenumbruch ausgegeben werden? </summary>
    Public Property AppendLineAfter As Boolean = True

    ''' <summary>
    ''' The comparison is case-insensitive, so "IMG" and "img" are both treated as void tags and
    ''' never get a closing tag.
    ''' </summary>
    Protected Overridable ReadOnly Property IsSoloTag As Boolean
      Get
        Return Tag.ToLower.IsIn("br", "hr", "meta", "img")
      End Get
    End Property

#End Region

#Region " Properties verändern die Dateneingabe "

    ''' <summary> Fügt ein nicht in der Klassenstruktur enthaltenes Attribut hinzu. </summary>
    Public Function AddAttrPlus(ByVal Attrib As String, ByVal Value As String) As BaseElement
      ' Returns the element itself, so several calls can be chained. A duplicate attribute name
      ' throws instead of replacing the value.
      Attributes.Add(Attrib, Value)
      Return Me
    End Function

    ''' <summary> Adds a data-xxx attribute. The data-prefix will be added automatically if not given. </summary>
    Public Function AddData(Name As String, value As String) As BaseElement

      ' The prefix test is case-sensitive. "id" becomes "data-id", "data-id" stays as it is, and
      ' "Data-id" becomes "data-Data-id".
      If Not Name.StartsWith("data-") Then Name = "data-" & Name

      Return AddAttrPlus(Name, value)
    End Function

    ''' <summary> Erzeugt einen 100% kopie des aktuellen Elements. Neue Instanz; Clone-Methode ausgeführt. </summary>
    ''' <param name="NewID"> Id des neuen Elements </param>
    Public Function Copy(ByVal NewID As String) As BaseElement
      ' The new element gets all its properties through Clone_, and only its ID is then replaced,
      ' so two elements in one tree do not share an ID.
      Dim mNew = Me.Clone_()    'Eigenschaften kopieren
      mNew.ID = NewID
      Return mNew
    End Function

    ''' <summary>
    ''' Content is set to the raw value first and replaced when encoding is requested. The method
    ''' returns the value that was actually stored.
    ''' </summary>
    Public Overridable Function SetContent(ByVal value As String, Optional ByVal EncodeToHtml As Boolean = False) As String
      Content = value
      If EncodeToHtml Then
        ' HtmlEncode leaves line breaks as they are, so the Replace afterwards can turn each CR+LF
        ' pair into "<br />". A lone LF is not converted.
        Content = System.Web.HttpUtility.HtmlEncode(value).Replace(vbCrLf, "<br />")
      End If
      Return Content
    End Function

#End Region

#Region " Find Methods "

    ''' <summary>
    ''' Leaf version of Find, which matches only this element. IDs are compared trimmed and
    ''' case-insensitively, and a blank elementID never matches, even against a blank ID.
    ''' </summary>
    Public Overridable Function Find(ByVal elementID As String) As BaseElement

      'Search for a BASE_ELEMENT in tree based in a given ID.
      If elementID.Trim() = "" Then
      ElseIf elementID.Trim.ToLower = ID.Trim.ToLower Then 'Can this be found in me?
        Return Me
      End If

      Return Nothing    'Not Found
    End Function

#End Region

#Region " CssClass Helper "

    ''' <summary> Fügt die übergebene Css-Klasse an, falls sie noch nicht vorhanden ist. </summary>
    ''' <param name="strClassName"> Zu verändernde Css-Klasse </param>
    Public Function AddCssClass(ByVal strClassName As String) As BaseElement

      'Split theexisting CssClass string into a List
      Dim CssList = CssClass.Split({" "}, StringSplitOptions.RemoveEmptyEntries).ToList

      'Add new Class if it is not already there
      If Not CssList.Contains(strClassName) Then CssList.Add(strClassName)
      'Wieder zu String zusammenbauen
      CssClass = CssList.ToString(" ")

      Return Me
    End Function

    ''' <summary> Entfernt die übergebene Css-Klasse. </summary>
    ''' <param name="strClassName"> Zu verändernde Css-Klasse </param>
    Public Function RemoveCssClass(ByVal strClassName As String) As BaseElement

      'Split theexisting CssClass string into a List
      Dim CssList = CssClass.Split({" "}, StringSplitOptions.RemoveEmptyEntries).ToList

      'Remove the Class wherever it occurs
      For i As Integer = CssList.Count - 1 To 0 Step -1
        ' The loop runs backwards so that RemoveAt does not shift entries that have not been
        ' checked yet, which allows every occurrence to be removed.
        If CssList(i).ToLower.Trim() = strClassName.ToLower.Trim() Then
          CssList.RemoveAt(i)
        End If
      Next

      'Wieder zu String zusammenbauen
      CssClass = CssList.ToString(" ")

      Return Me
    End Function

#End Region

  End Class

  ''' <summary>
  ''' Container element whose output is its own Content, then every child in list order, then its
  ''' style blocks. Most builder methods delegate to AddActions_Helper with the Children list and
  ''' CompactMode.
  ''' </summary>
  <Serializable>
  Public Class Element
    Inherits BaseElement
    Implements IAddActions

#Region " Ctor "

    Public Sub New()
      MyBase.New()
    End Sub

    ''' <summary>
    ''' The base constructor is called without an ID, so elements built here start with an empty ID.
    ''' </summary>
    Public Sub New(TagType As TagEnum, Optional mContent As String = "")
      MyBase.New(TagType)
      Content = mContent
    End Sub

#End Region

    'Property-Kopie der Basiseigenschaften
    Public Overloads Function Copy(ByVal NewID As String) As Element
      ' The cast succeeds only when the object returned by the base Copy is an Element. Otherwise
      ' CType throws InvalidCastException.
      Return CType(MyBase.Copy(NewID), Element)
    End Function

    ''' <summary> Importiert alle Inhalte und Tags von der Result-Klasse in diese Instanz und ihre Nachkommen. </summary>
    Public Overridable Sub ImportFrom(Res As HtmlResult)

      ' Merges a result object into this element. Style blocks join StyleBlock, while scripts,
      ' then one combined document-ready script, then the result's elements are appended to
      ' Children in that order.
      If Res.StyleBlock.Any Then
        StyleBlock.AddRange(Res.StyleBlock)
      End If

      If Res.Scripts.Any Then
        Children.AddRange(Res.Scripts)
      End If

      If Res.DocumentReady_Script.Any Then
        ' All document-ready lines are joined with CR+LF into a single Script child, so they
        ' render as one script block and not one block per line.
        Children.Add(New Script(Res.DocumentReady_Script.ToString(vbCrLf), "", True, "text/javascript"))
      End If

      Children.AddRange(Res.Elements)

    End Sub

#Region " Writing Methods "

    ''' <summary>
    ''' Content is written before the children, and the style blocks come last, inside this
    ''' element's tags and after all child markup.
    ''' </summary>
    Protected Overrides Sub Render_Contents(ByRef sb As System.Text.StringBuilder)

      MyBase.Render_Contents(sb)

      'Add all children and render it
      If Children.Count > 0 Then
        For i As Integer = 0 To Children.Count - 1
          ' Each child's own Render(sb) overload is called, so nested Elements recurse and
          ' subclasses use their own rendering.
          Children(i).Render(sb)
        Next
      End If

      If StyleBlock.Count > 0 Then
        CommonMod_Web.Render(StyleBlock, sb)
      End If

    End Sub

#End Region

#Region " Adding related "

#Region "Properties to manipulate"

    ''' <summary>
    ''' These lists are created per instance. The Add methods below only append to them, so render
    ''' order is insertion order.
    ''' </summary>
    Public Property StyleBlock() As New List(Of StyleBuilder)
    Public Property Children() As New List(Of BaseElement)
    ''' <summary>
    ''' True by default. It is forwarded to every AddActions_Helper call, and several form-control
    ''' methods use it to set AppendLineAfter to False so that controls stay on one line.
    ''' </summary>
    Public Property CompactMode As Boolean = True

#End Region

#Region " Script "

    ''' <summary>
    ''' The script body is added unencoded (EncodeContent False), because HTML-escaping would change
    ''' code such as "a &lt; b". The id is applied only when it is non-empty.
    ''' </summary>
    Public Function AddScript(ByVal Script As String, Optional ByVal sType As String = "text/javascript", Optional ByVal id As String = "") As Element
      'id in addelement filtern...
      Dim _script As Element = AddElement(TagEnum.script, Script, "", "", False)

      _script.AddAttrPlus("type", sType)
      If id <> "" Then _script.ID = id

      Return _script
    End Function

#End Region

#Region " AddBreak "

    ''' <summary>
    ''' Unlike AddElement, this returns the parent and not the new break element, so calls can keep
    ''' chaining on the same container.
    ''' </summary>
    Public Function AddBreak(Optional ByVal NrOfBreaks As Integer = 1) As Element

      AddActions_Helper.AddBreak(Children, NrOfBreaks, CompactMode)

      Return Me    'Für Method Chaining...?
    End Function

#End Region

#Region " AddElement: "

    ''' <summary>
    ''' The new child is returned, so chained calls nest inside it. Encoding is done here, before
    ''' the helper receives the content.
    ''' </summary>
    Public Function AddElement(ByVal mTag As TagEnum,
                               Optional ByVal mContent As String = "",
                               Optional ByVal mCssClass As String = "",
                               Optional ByVal mStyle As String = "",
                               Optional EncodeContent As Boolean = False) As Element

      If EncodeContent Then mContent = System.Web.HttpUtility.HtmlEncode(mContent).Replace(vbCrLf, "<br />")

      Dim mNew As Element = AddActions_Helper.AddElement(Children, mTag, mContent, mCssClass, mStyle, CompactMode)

      Return mNew 'Add another children to me...(functions chaining!) Return Children
    End Function

    ''' <summary>
    ''' Same as the enum overload but takes any tag name as text, for tags that TagEnum does not
    ''' list.
    ''' </summary>
    Public Function AddElement(ByVal strTag As String,
                               Optional ByVal mContent As String = "",
                               Optional ByVal mCssClass As String = "",
                               Optional ByVal mStyle As String = "",
                               Optional EncodeContent As Boolean = False) As Element

      If EncodeContent Then mContent = System.Web.HttpUtility.HtmlEncode(mContent).Replace(vbCrLf, "<br />")

      Return AddActions_Helper.AddElement(Children, strTag, mContent, mCssClass, mStyle, CompactMode)
    End Function

#End Region

#Region " AddTag: "

    Public Function AddInput(ByVal mType As InputTypeEnum,
                             Optional ByVal mName As String = "",
                             Optional ByVal mValue As String = "",
                             Optional ByVal mCssClass As String = "",
                             Optional ByVal mStyle As String = "") As Input

      'Eingabeelement der Childrenliste zufügen
      Return AddActions_Helper.AddInput(Children, mType, mName, mValue, mCssClass, mStyle, CompactMode)

    End Function

    Public Function AddList(Optional ByVal ListType As ListEnum = ListEnum.Unordered,
                            Optional ByVal mCssClass As String = "",
                            Optional ByVal mStyle As String = "") As TreeList

      'Liste hinzufügen
      Return AddActions_Helper.AddList(Children, ListType, mCssClass, mStyle, CompactMode)
    End Function

    Public Function AddSelect(Optional ByVal mName As String = "",
                              Optional ByVal mCssClass As String = "",
                              Optional ByVal mStyle As String = "") As [Select]

      Return AddActions_Helper.AddSelect(Children, mName, mCssClass, mStyle, CompactMode)
    End Function

    Public Function AddTable(Optional ByVal mCssClass As String = "",
                             Optional ByVal mStyle As String = "") As Table

      Return AddActions_Helper.AddTable(Children, mCssClass, mStyle, CompactMode)
    End Function

#End Region

#Region "AddQuick: "

    ''' <summary>
    ''' Returns the new heading element so the caller can style it further.
    ''' </summary>
    Public Function AddHeading(Nr As Byte, mContent As String) As BaseElement

      Return AddActions_Helper.AddHeading(Children, Nr, mContent, CompactMode)
    End Function

    Public Function AddImage(ByVal Src As String,
                             Optional ByVal mCssClass As String = "",
                             Optional ByVal mStyle As String = "") As BaseElement

      Return AddActions_Helper.AddImage(Children, Src, mCssClass, mStyle, CompactMode)
    End Function

    ''' <summary>
    ''' "Plus" variants add the same child as their counterparts but return this container. For
    ''' example, AddImagePlus("a.png").AddTextPlus("x") puts both into one parent.
    ''' </summary>
    Public Function AddImagePlus(ByVal Src As String,
                                 Optional ByVal mCssClass As String = "",
                                 Optional ByVal mStyle As String = "") As Element

      AddActions_Helper.AddImage(Children, Src, mCssClass, mStyle, CompactMode)
      Return Me
    End Function

    ''' <summary> Fügt einen neuen Link vom Typ <c>Hyperlink</c> hinzu und gibt diesen zurück. </summary>
    ''' <returns> Die Referenz auf die hinzugefügte Instanz. </returns>
    Public Function AddLink(ByVal Url As String, ByVal Text As String,
                            Optional ByVal Target As Hyperlink.TargetEnum = Hyperlink.TargetEnum.empty,
                            Optional ByVal mCssClass As String = "",
                            Optional ByVal mStyle As String = "") As Hyperlink

      Return AddActions_Helper.AddLink(Children, Url, Text, Target, mCssClass, mStyle, CompactMode)
    End Function

    ''' <summary>
    ''' The returned element is the new text child, while AddTextPlus returns the container.
    ''' </summary>
    Public Function AddText(ByVal Text As String,
                            Optional ByVal EncodeText As Boolean = False, Optional ByVal Tag As TextTagEnum = TextTagEnum.none) As BaseElement
      If EncodeText Then Text = System.Web.HttpUtility.HtmlEncode(Text).Replace(vbCrLf, "<br />")

      Return AddActions_Helper.AddText(Children, Text, Tag, CompactMode)
    End Function

    Public Function AddTextPlus(ByVal Text As String,
                            Optional ByVal EncodeText As Boolean = False, Optional ByVal Tag As TextTagEnum = TextTagEnum.none) As Element
      If EncodeText Then Text = System.Web.HttpUtility.HtmlEncode(Text).Replace(vbCrLf, "<br />")

      AddActions_Helper.AddText(Children, Text, Tag, CompactMode)
      Return Me
    End Function

    Public Function AddSpacePlus(Optional ByVal NrOfSpaces As Integer = 1,
                                 Optional ByVal Tag As TextTagEnum = TextTagEnum.none) As Element

      ' EncodeText is False so "&nbsp;" reaches the output as an entity instead of being escaped
      ' to "&amp;nbsp;".
      Return AddTextPlus(Repeat("&nbsp;", NrOfSpaces), False, Tag)

    End Function

    Public Function AddAbbr(ByVal Title As String, Optional ByVal Content As String = "", Optional ByVal EncodeContent As Boolean = False) As Element

      If EncodeContent Then Content = System.Web.HttpUtility.HtmlEncode(Content).Replace(vbCrLf, "<br />")

      Return AddActions_Helper.AddAbbr(Children, Title, Content, CompactMode)
    End Function

#End Region

#Region " Form Related "

    Public Function AddFormAjax(ByVal mUrl As String, ByVal InsertMode As FormAjax.InsertionModeEnum, Optional ByVal mUpdateTargetID As String = "", Optional ByVal mOnComplete As String = "") As FormAjax

      Return AddActions_Helper.AddFormAjax(Children, mUrl, InsertMode, mUpdateTargetID, mOnComplete, CompactMode)
    End Function

    Public Function AddForm(Optional ByVal mAction As String = "",
                            Optional ByVal m_ID As String = "",
                            Optional ByVal mName As String = "",
                            Optional ByVal mMethod As Form.MethodEnum = Form.MethodEnum.post) As Form

      Return AddActions_Helper.AddForm(Children, mAction, m_ID, mName, mMethod, CompactMode)
    End Function

    Public Function AddControl_Hidden(ByVal Name As String, ByVal Value As String, Optional strID As String = "") As Input
      Dim mInput = AddInput(InputTypeEnum.hidden, Name, Value)
      If strID.Trim <> "" Then mInput.ID = strID
      If CompactMode Then mInput.AppendLineAfter = False
      Return mInput
    End Function

    Public Function AddControl_Textbox(ByVal Name As String, ByVal Value As String,
                                       Optional ByVal MaxLen As Integer = 0,
                                       Optional ByVal mWatermarkText As String = "",
                                       Optional ByVal TextRows As Integer = 1, Optional strID As String = "", Optional ByVal mCssClass As String = "") As Input

      ' TextRows selects the control type: exactly 1 gives a text input, more than 1 gives a
      ' textarea, and 0 or any negative value gives a password field.
      Dim mType As InputTypeEnum = DirectCast(If(TextRows > 0, If(TextRows = 1, InputTypeEnum.text, InputTypeEnum.textarea), InputTypeEnum.password), InputTypeEnum) '-1:Password
      Dim mNew As Input = AddInput(mType, Name, Value, mCssClass)
      ' rows is written only for multi-line boxes. TextRows = 3 produces a textarea with rows="3".
      If TextRows > 1 Then
        mNew.Attributes.Add("rows", TextRows.ToString.Trim)
      End If

      ' MaxLen 0, the default, means no maxlength attribute.
      If MaxLen > 0 Then
        mNew.Attributes.Add("maxlength", MaxLen.ToString.Trim)
      End If

      If mWatermarkText.Trim <> "" Then
        mNew.Attributes.Add("placeholder", mWatermarkText)
      End If

      If strID.Trim <> "" Then mNew.ID = strID
      If CompactMode Then mNew.AppendLineAfter = False
      Return mNew
    End Function

    Public Function AddControl_Number(ByVal Name As String, ByVal Value As String,
                                      ByVal Min As String,
                                      ByVal Max As String, Optional strID As String = "",
                                      Optional ByVal mWatermarkText As String = "",
                                      Optional ByVal mCssClass As String = "", Optional ByVal mStyle As String = "") As Input

      ' Min and Max are passed as strings and written unchanged, and blank values leave the bound
      ' out.
      Dim mNew As Input = AddInput(InputTypeEnum.number, Name, Value, mCssClass, mStyle)
      If Min.Trim <> "" Then
        mNew.Attributes.Add("min", Min)
      End If

      If Max.Trim <> "" Then
        mNew.Attributes.Add("max", Max)
      End If

      If mWatermarkText.Trim <> "" Then
        mNew.Attributes.Add("placeholder", mWatermarkText)
      End If

      If strID.Trim <> "" Then mNew.ID = strID
      If CompactMode Then mNew.AppendLineAfter = False
      Return mNew
    End Function

    Public Function AddControl_Combobox(ByVal Name As String, Optional strID As String = "",
                                        Optional ByVal mCssClass As String = "",
                                        Optional ByVal mStyle As String = "") As [Select]

      Dim mSelect As [Select] = AddSelect(Name, mCssClass, mStyle)
      ' ID is assigned even when strID is empty. Blank IDs are not rendered, because Render_Begin
      ' skips them.
      mSelect.ID = strID
      Return mSelect
    End Function

    ''' <summary>
    ''' Items is indexed by position. In Visual Basic, indexing an IEnumerable resolves to
    ''' ElementAtOrDefault, so any sequence type works here.
    ''' </summary>
    Public Function AddControl_Combobox(ByVal Name As String, ByVal Items As IEnumerable(Of [Select].OptionItem), Optional strID As String = "", Optional ByVal mCssClass As String = "", Optional ByVal mStyle As String = "") As [Select]
      Dim mSelect As [Select] = AddSelect(Name, mCssClass, mStyle)
      mSelect.ID = strID
      For i As Integer = 0 To Items.Count - 1
        ' Each option's line break follows CompactMode: compact output keeps all options on one
        ' line.
        mSelect.AddOption(Items(i).Content, Items(i).Value, Items(i).Selected, Items(i).GroupID).AppendLineAfter = Not CompactMode
      Next

      Return mSelect
    End Function

    ''' <summary>
    ''' The option groups are created before any option, so that every option's GroupID can refer to
    ''' a group that already exists.
    ''' </summary>
    Public Function AddControl_Combobox(ByVal Name As String, ByVal Groups As IEnumerable(Of [Select].OptGroup), ByVal Items As IEnumerable(Of [Select].OptionItem), Optional strID As String = "", Optional ByVal mCssClass As String = "", Optional ByVal mStyle As String = "") As [Select]
      Dim mSelect As [Select] = AddSelect(Name, mCssClass, mStyle)
      mSelect.ID = strID

      'Optgroups:
      For i As Integer = 0 To Groups.Count - 1
        mSelect.AddOptGroup(Groups(i).Label, Groups(i).ID)
      Next

      'OptionItems:
      For i As Integer = 0 To Items.Count - 1
        mSelect.AddOption(Items(i).Content, Items(i).Value, Items(i).Selected, Items(i).GroupID).AppendLineAfter = Not CompactMode
      Next

      Return mSelect
    End Function

    ''' <summary>
    ''' ItemNames and ItemValues are parallel sequences read by the same index, so ItemValues needs
    ''' at least as many entries as ItemNames.
    ''' </summary>
    Public Function AddControl_Combobox(ByVal Name As String, ByVal ItemNames As IEnumerable(Of String), ByVal ItemValues As IEnumerable(Of String),
                                        Optional ByVal SelectedValue As String = "", Optional strID As String = "",
                                        Optional ByVal mCssClass As String = "",
                                        Optional ByVal mStyle As String = "") As [Select]

      Dim mSelect As [Select] = AddSelect(Name, mCssClass, mStyle)
      mSelect.ID = strID

      'OptionItems:
      For i As Integer = 0 To ItemNames.Count - 1
        ' An option is selected when its value equals SelectedValue exactly. With the default
        ' SelectedValue "", every option whose value is "" is marked selected.
        mSelect.AddOption(ItemNames(i), ItemValues(i), ItemValues(i) = SelectedValue, "").AppendLineAfter = Not CompactMode
      Next

      Return mSelect
    End Function

    Public Function AddControl_FileUpload(ByVal Name As String, Optional strID As String = "", Optional ByVal mCssClass As String = "", Optional ByVal mStyle As String = "") As Input

      Dim mInput As Input = AddInput(InputTypeEnum.file, Name, "", mCssClass, mStyle)
      If strID.Trim <> "" Then mInput.ID = strID
      If CompactMode Then mInput.AppendLineAfter = False
      Return mInput
    End Function

    Public Function AddControl_Label(ByVal Text As String, Optional ByVal strFor As String = "", Optional ByVal mCssClass As String = "", Optional ByVal mStyle As String = "") As Element

      ' The attribute is named "For", and the name is written unchanged in the output. It is added
      ' only when strFor is non-empty.
      Dim mNew As Element = AddElement(TagEnum.label, Text, mCssClass, mStyle)
      If strFor <> "" Then mNew.AddAttrPlus("For", strFor)
      If CompactMode Then mNew.AppendLineAfter = False
      Return mNew
    End Function

    ''' <summary>
    ''' If Label is set and PutCheckboxInLabel is True, the checkbox and its text go inside one
    ''' label element, giving label &gt; input + text. If PutCheckboxInLabel is False, a separate
    ''' label follows the checkbox as a sibling. Either way the label's for attribute is strID.
    ''' </summary>
    Public Function AddControl_Checkbox(ByVal Name As String,
                                        ByVal Value As String,
                                        Optional ByVal Checked As Boolean = False,
                                        Optional ByVal Label As String = "",
                                        Optional ByVal strID As String = "",
                                        Optional ByVal mCssClass As String = "",
                                        Optional ByVal mStyle As String = "",
                                        Optional ByVal PutCheckboxInLabel As Boolean = True) As Input

      Dim mParent As Element = Me
      ' mParent becomes the wrapping label, so the input and the text added below both land inside
      ' it.
      If Label.Trim <> "" AndAlso PutCheckboxInLabel Then mParent = AddControl_Label("", strID)

      'Checkbox im Label?
      Dim mNew = mParent.AddInput(InputTypeEnum.checkbox, Name, Value, mCssClass, mStyle)

      'ID setzen und checked-status festlegen
      mNew.ID = strID
      If Checked Then
        ' Boolean HTML attribute in the form checked="checked", so any value marks the box as
        ' checked.
        mNew.Attributes.Add("checked", "checked")
      End If

      'Labeltext anhängen
      If Label.Trim <> "" AndAlso PutCheckboxInLabel Then
        mParent.AddText(Label)
      ElseIf Label.Trim <> "" Then
        mParent.AddControl_Label(Label, strID)
      End If

      Return mNew
    End Function

    ''' <summary>
    ''' Same layout rules as AddControl_Checkbox, but it creates a radio input. Radios that share a
    ''' Name form one group in the browser.
    ''' </summary>
    Public Function AddControl_Radio(ByVal Name As String,
                                        ByVal Value As String,
                                        Optional ByVal Checked As Boolean = False,
                                        Optional ByVal Label As String = "",
                                        Optional ByVal strID As String = "",
                                        Optional ByVal mCssClass As String = "",
                                        Optional ByVal mStyle As String = "",
                                        Optional ByVal PutCheckboxInLabel As Boolean = True) As Input

      Dim mParent As Element = Me
      If Label.Trim <> "" AndAlso PutCheckboxInLabel Then mParent = AddControl_Label("", strID)

      'Checkbox im Label?
      Dim mNew = mParent.AddInput(InputTypeEnum.radio, Name, Value, mCssClass, mStyle)

      'ID setzen und checked-status festlegen
      mNew.ID = strID
      If Checked Then
        mNew.Attributes.Add("checked", "checked")
      End If

      'Labeltext anhängen
      If Label.Trim <> "" AndAlso PutCheckboxInLabel Then
        mParent.AddText(Label)
      ElseIf Label.Trim <> "" Then
        mParent.AddControl_Label(Label, strID)
      End If

      Return mNew
    End Function

    ''' <summary>
    ''' Text becomes the button's value attribute, which is the caption that browsers show on input
    ''' buttons. No name is given.
    ''' </summary>
    Public Function AddControl_InputButton(ByVal IsSubmit As Boolean,
                                           ByVal Text As String,
                                           Optional ByVal OnClick As String = "",
                                           Optional ByVal strID As String = "",
                                           Optional ByVal mCssClass As String = "",
                                           Optional ByVal mStyle As String = "") As Input

      Dim mNew As Input
      If IsSubmit Then
        mNew = AddInput(InputTypeEnum.submit, "", Text, mCssClass, mStyle)
      Else
        mNew = AddInput(InputTypeEnum.button, "", Text, mCssClass, mStyle)
      End If
      mNew.ID = strID
      mNew.OnClick = OnClick
      If CompactMode Then mNew.AppendLineAfter = False
      Return mNew
    End Function

    Public Function AddValidationMessage(ByVal ForName As String,
                                              Optional ByVal CurrentState As FieldValidationState = FieldValidationState.field_validation_valid,
                                              Optional ByVal ErrorMsg As String = "") As Element

      ' The CSS class is taken from the enum member name with underscores turned into hyphens. For
      ' example, field_validation_valid becomes "field-validation-valid".
      Dim mNew As Element = AddElement(TagEnum.span, "", CurrentState.ToString.Replace("_", "-"), "", False)

      ' data-valmsg-for and data-valmsg-replace="true" name the field this message belongs to and
      ' let client-side validation replace the span's contents.
      mNew.AddAttrPlus("data-valmsg-for", ForName).AddAttrPlus("data-valmsg-replace", "true")
      If ErrorMsg <> "" Then
        ' The error text is always HTML-encoded and placed in an inner span.
        mNew.AddElement(TagEnum.span, ErrorMsg, "", "", True)
      End If

      Return mNew
    End Function

#End Region

#Region " StyleBlock "

    ''' <summary> Adds a block of styles. </summary>
    ''' <param name="value"> Die Style-Definitionen als Text. </param>
    ''' <returns> Die Liste der hinzugefügten StyleBuilder-Objekte. </returns>
    Public Function AddStyleBlocks(ByVal value As String) As List(Of StyleBuilder)

      'String splitten
      Dim Lines = value.Split({"}"}, StringSplitOptions.RemoveEmptyEntries)

      Dim mList As New List(Of StyleBuilder)

      'Durch dies Array iterieren
      For i As Integer = 0 To Lines.Count - 1
        Dim mNew As New StyleBuilder(Lines(i))
        StyleBlock.Add(mNew)
        mList.Add(mNew)
      Next

      Return mList
    End Function

    ''' <summary>
    ''' The block is rendered after the children, inside this element, as the last step of
    ''' Render_Contents.
    ''' </summary>
    Public Function AddStyleBlock(ByVal TagName As String, ByVal Style As String) As StyleBuilder

      Dim mNew As New StyleBuilder(TagName, Style)

      StyleBlock.Add(mNew)

      Return mNew
    End Function

    Public Function AddStyleBlock(ByVal TagName As String) As StyleBuilder

      Return AddStyleBlock(TagName, "")

    End Function

#End Region

#Region " Bootstrap related "

    Public Function AddBsRow(Optional ByVal CssClass As String = "", Optional ByVal Style As String = "") As Element

      ' Trim removes the separator when CssClass is empty, so the result is just "row".
      Return AddElement(TagEnum.div, "", ("row " & CssClass).Trim, Style, False)

    End Function

    Public Function AddBsCol(ByVal SizeMode As BsColSizeEnum, ByVal Size As Byte, Optional ByVal CssClass As String = "", Optional ByVal Style As String = "") As Element

      ' The class is "col-", the SizeMode member name, "-" and the Size number, followed by any
      ' extra CssClass. For example, Size 6 with CssClass "x" gives "col-<name>-6 x".
      Return AddElement(TagEnum.div, "", (FormatStr("col-{0}-{1}", SizeMode.ToString, Size.ToString.Trim) & " " & CssClass).Trim, Style, False)

    End Function

#End Region

#End Region

#Region " Find Methods "

    ''' <summary>
    ''' Depth-first search in pre-order. This element is checked first, then each child subtree in
    ''' list order, and the first match is returned.
    ''' </summary>
    Public Overrides Function Find(ByVal elementID As String) As BaseElement

      'Search for a BASE_ELEMENT in tree based in a given ID.
      elementID = elementID.Trim()

      If elementID = "" Then
        Return Nothing
      ElseIf elementID.ToLower = ID.ToLower Then     'Can this be found in me?
        Return Me
      End If

      'Not found in me, search in my children...
      For i As Integer = 0 To Children.Count - 1
        ' Find is called through the virtual method, so an Element child searches its own subtree
        ' while other BaseElement children match only themselves.
        Dim Found As BaseElement = Children(i).Find(elementID)
        If Found IsNot Nothing Then Return Found 'Found in a child
      Next

      Return Nothing    'Not Found in myself nor in my children...
    End Function

    Public Function FindEx(ByVal elementID As String) As Element
      ' A Nothing result is passed through. A match that is not an Element makes CType throw
      ' InvalidCastException.
      Return CType(Find(elementID), Element)
    End Function

#End Region

  End Class

End Namespace
