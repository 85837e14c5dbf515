Public Module CommonMod_Text

#Region "Format / ToStringI / ToStringC / OnEqual / Repeat"
    ''' <summary>
    ''' Formats with the current thread culture. Use ToStringI when the output must not depend on
    ''' the culture.
    ''' </summary>
    Public Function FormatStr(ByVal Source As String, ParamArray Params() As Object) As String
        Return String.Format(Source, Params)
    End Function

    ''' <summary>
    ''' The formatted result is written back into the caller's variable and also returned.
    ''' </summary>
    Public Function FormatStrByRef(ByRef Source As String, ParamArray Params() As Object) As String
        Source = String.Format(Source, Params)
        Return Source
    End Function

    Public Function ToProper(ByVal Source As String) As String
        ' Proper case capitalises the first letter of each word and lowercases the rest.
        Return StrConv(Source, vbProperCase)
    End Function

    Public Function ToStringI(ByVal Source As Decimal, Optional ByVal sFormat As String = "") As String

        ' The invariant culture always uses "." as the decimal separator, so 1234.5 gives "1234.5"
        ' on any machine. An empty format uses the general format.
        If sFormat = "" Then Return Source.ToString(Globalization.CultureInfo.InvariantCulture)
        Return Source.ToString(sFormat, Globalization.CultureInfo.InvariantCulture)
    End Function

    Public Function ToStringI(ByVal Source As Single, Optional ByVal sFormat As String = "") As String

        If sFormat = "" Then Return Source.ToString(Globalization.CultureInfo.InvariantCulture)
        Return Source.ToString(sFormat, Globalization.CultureInfo.InvariantCulture)
    End Function

    Public Function ToStringI(ByVal Source As Double, Optional ByVal sFormat As String = "") As String

        If sFormat = "" Then Return Source.ToString(Globalization.CultureInfo.InvariantCulture)
        Return Source.ToString(sFormat, Globalization.CultureInfo.InvariantCulture)
    End Function

    Public Function ToStringI(ByVal Source As Date, Optional ByVal sFormat As String = "") As String

        ' With no format, the invariant general pattern "MM/dd/yyyy HH:mm:ss" is used.
        If sFormat = "" Then Return Source.ToString(Globalization.CultureInfo.InvariantCulture)
        Return Source.ToString(sFormat, Globalization.CultureInfo.InvariantCulture)
    End Function

    Public Function OnEqual(ByVal Source As String, ByVal Expression As String, ByVal ReturnValueIfTrue As String) As String
        ' Returns the replacement only when Source equals Expression. Otherwise Source comes back
        ' unchanged.
        If Source = Expression Then Return ReturnValueIfTrue
        Return Source
    End Function

    Public Function Repeat(ByVal Source As String, ByVal NrOfRepeats As Integer) As String
        ' A count of 0 gives "". A negative count throws ArgumentOutOfRangeException.
        Return String.Concat(Linq.Enumerable.Repeat(Source, NrOfRepeats))
    End Function
#End Region

#Region "Build In Regex Patterns"
    ''' <summary>
    ''' Each member name is also the resource key, so renaming a member breaks GetRegExPattern.
    ''' </summary>
    Public Enum RegExPatternEnum
        DateTime__yyyyMMdd_HHmm
        Date__yyyyMMdd
        Time__HHmm
        Date__ddMMyyyy
        DateTime__ddMMyyyy_HHmm
        [Float]
        [Int]
        Positive_Int
        Positive_Float
    End Enum

    Public Function GetRegExPattern(ByVal Pattern As RegExPatternEnum) As String
        ' GetString returns Nothing when no resource exists for the key.
        Return My.Resources.Resources.ResourceManager.GetString(Pattern.ToString().Trim)
    End Function
#End Region

#Region "Between / From / Into HTML"
    ''' <summary>
    ''' Haalt de tekst uit de source tussen 2 tag's. <br />
    ''' Als er voor of na de opgezochte tags nog tag's staan, worden deze ook meegenomen
    ''' </summary>
    Public Function Between(ByVal Source As String, ByVal OpenTag As String, ByVal CloseTag As String, Optional ByVal IncludeTags As Boolean = False) As String

        ' Both searches ignore case and find the first match from the start of Source. CloseTag
        ' must first occur after OpenTag, or Substring gets a negative length and throws.
        Dim StartPos As Integer = Source.ToLower.IndexOf(OpenTag.ToLower)
        Dim EndPos As Integer = Source.ToLower.IndexOf(CloseTag.ToLower)

        ' Source is returned unchanged when a tag is missing. FromHtml relies on this equality to
        ' stop its loop.
        If StartPos < 0 OrElse EndPos < 0 Then Return Source

        ' For "a<b>x</b>" with "<b>" and "</b>", StartPos is 1 and EndPos is 5. Without tags this
        ' gives "x". With tags it gives "<b>x</b>".
        If IncludeTags Then EndPos += CloseTag.Length Else StartPos += OpenTag.Length
        Return Source.Substring(StartPos, EndPos - StartPos)
    End Function

    ''' <summary>
    ''' Haalt de tekst uit de source tussen de begin en eindtag van de gegeven TagName. <br />
    ''' Als er voor of na de opgezochte tags nog tag's staan, worden deze ook meegenomen
    ''' </summary>
    Public Function BetweenHtml(ByVal Source As String, ByVal TagName As String, Optional ByVal IncludeTags As Boolean = False) As String

        Dim StartPos As Integer = Source.ToLower.IndexOf("<" & TagName.ToLower)
        Dim EndPos As Integer = Source.ToLower.IndexOf("</" & TagName.ToLower)
        If StartPos < 0 OrElse EndPos < 0 Then Return Source

        ' Takes the complete opening tag, attributes included, so Between can match it literally.
        Dim CloseTagPos As Integer = Source.IndexOf(">", StartPos)
        Dim OpenTag As String = Source.Substring(StartPos, CloseTagPos - StartPos + 1)
        CloseTagPos = Source.IndexOf(">", EndPos)
        Dim CloseTag As String = Source.Substring(EndPos, CloseTagPos - EndPos + 1)

        Return Between(Source, OpenTag, CloseTag, IncludeTags)
    End Function

    ''' <param name="pStyle">
    ''' Note that the pStyle attribute may contain many style properties as a single string, separated with a semicolon (;). 
    ''' For example: "color:red; font-size:12;" />
    ''' </param>
    Public Function ToHtmlParagraph(ByVal Source As String, Optional pStyle As String = "FONT-FAMILY: arial; FONT-SIZE: 9pt") As String
        ' Without a style, {1} sits after the text and receives the blank pStyle, so both
        ' templates take the same arguments.
        Dim HtmlTemplate As String = "<p style=""{1}"">{0}</p>"
        If pStyle.Trim = "" Then HtmlTemplate = "<p>{0}{1}</p>"

        'Replace invalid html signs
        Source = System.Web.HttpUtility.HtmlEncode(Source).Replace(vbCrLf & vbCrLf, "</p><p>").Replace(vbCrLf, "<br />")

        'Insert the paragraphs into the template
        Return String.Format(HtmlTemplate, Source, pStyle)
    End Function

    ''' <summary>Removes all HTML tags from the string and converts the BR's back to vbCrLf </summary>
    Public Function FromHtml(ByVal Source As String) As String

        'Remove all Html Tags
        Dim ClearSource As String = Source
        ' Replaces each img element with "[Image]" until BetweenHtml finds no more and returns the
        ' text unchanged.
        Dim ImgBody As String = BetweenHtml(ClearSource, "img", True)
        Do Until ClearSource = ImgBody
            ClearSource = ClearSource.Replace(ImgBody, "[Image]")
            ImgBody = BetweenHtml(ClearSource, "img", True)
        Loop

        ' Existing CRLFs are removed first, so only "</p>" and the exact form "<br />" become line
        ' breaks. Other tags, "<br>" included, are simply stripped.
        ClearSource = Text.RegularExpressions.Regex.Replace(ClearSource.Replace(vbCrLf, "").Replace("</p>", vbCrLf).Replace("&nbsp;", " ").Replace("<br />", vbCrLf), "<[^>]*>", "").Trim
        ' Decoding happens after tag removal, so encoded "&lt;" text is not mistaken for a tag.
        ClearSource = System.Web.HttpUtility.HtmlDecode(ClearSource)

        'Trim all lines
        Dim AllLines() As String = ClearSource.Split(New String() {vbCrLf}, StringSplitOptions.None)
        Dim sb = New System.Text.StringBuilder("")
        For NrLine As Integer = 0 To AllLines.Count - 1
            If NrLine > 0 Then sb.AppendLine()
            sb.AppendLine(AllLines(NrLine).Trim)
        Next

        Return ClearSource
    End Function

    ''' <summary>Converts the source to Html (including inserting the surrounding tag, if any)</summary>
    ''' <param name="SurroundingTag">The tag that will gout around the source (excluding the &lt; &gt; brackets) </param>
    ''' <param name="CrLf_Replacement">Usualy <![CDATA[ "<br />" ]]> or "</p><p>" to add padding-bottom and -top</param>
    Function ToHtml(ByVal Source As String, Optional ByVal SurroundingTag As String = "", Optional ByVal CrLf_Replacement As String = "<br />") As String
        ' Encoding comes before the CRLF replacement so the inserted markup stays unencoded.
        Dim cnvSource As String = System.Web.HttpUtility.HtmlEncode(Source).Replace(vbCrLf, CrLf_Replacement)
        If SurroundingTag.Trim <> "" Then
            ' Only a bare tag name is kept, so "<div class=x>" becomes "divclass=x".
            SurroundingTag = SurroundingTag.Trim.Replace("<", "").Replace(">", "").Replace("/", "").Replace(" ", "")
            cnvSource = FormatStr("<{0}>{1}</{0}>", SurroundingTag, cnvSource)
        End If
        Return cnvSource
    End Function
#End Region

End Module
