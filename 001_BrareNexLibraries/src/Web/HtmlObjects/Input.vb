Namespace Web.HtmlObjects
    ''' <summary>
    ''' A form field: &lt;input type=... name=... value=... /&gt;, or a &lt;textarea&gt; holding the
    ''' value for InputTypeEnum.textarea.
    ''' </summary>
    <Serializable>
    Public Class Input : Inherits BaseElement

        Public Property InputType As InputTypeEnum = InputTypeEnum.text
        Public Property Name As String = ""
        Public Property Value As String = ""

        Public Sub New(mType As InputTypeEnum, Optional mName As String = "", Optional mValue As String = "", Optional mCssClass As String = "", Optional mStyle As String = "")
            MyBase.New(TagEnum.input)
            InputType = mType
            ' For a textarea, the tag becomes textarea while InputType stays textarea. IsSoloTag
            ' and the render methods test InputType to choose the paired form.
            If mType = InputTypeEnum.textarea Then _Tag = "textarea"
            Name = mName
            Value = mValue
            CssClass = mCssClass
            Style = New StyleBuilder(mStyle)
        End Sub

        Protected Overrides ReadOnly Property IsSoloTag As Boolean
            Get
                ' Only a textarea has an end tag and content; every other input type closes
                ' itself.
                Return InputType <> InputTypeEnum.textarea
            End Get
        End Property

        Protected Overrides Sub Render_Begin(ByRef sb As System.Text.StringBuilder, Optional AddClosingBracket As Boolean = True)
            MyBase.Render_Begin(sb, False)
            ' A textarea has no type attribute, so only real inputs write one.
            If InputType <> InputTypeEnum.textarea Then sb.AppendFormat(" type=""{0}""", InputType.ToString)
            If Name.Trim <> "" Then sb.AppendFormat(" name=""{0}""", Name)
            ' An empty value is left out. Other values are attribute-encoded, so a double quote
            ' inside the value cannot end the attribute. A textarea's value goes into its contents
            ' instead.
            If InputType <> InputTypeEnum.textarea AndAlso Value <> "" Then sb.AppendFormat(" value=""{0}""", System.Web.HttpUtility.HtmlAttributeEncode(Value))
            If AddClosingBracket Then
                ' Self-closing tags end as " />", for example <input type="text" name="q" />.
                If IsSoloTag Then sb.Append(" /")
                sb.Append(">")
            End If
        End Sub

        Protected Overrides Sub Render_Contents(ByRef sb As System.Text.StringBuilder)
            ' The textarea text is HTML-encoded, so "<b>" shows as the literal text instead of
            ' becoming markup.
            If InputType = InputTypeEnum.textarea Then sb.Append(System.Web.HttpUtility.HtmlEncode(Value))
        End Sub
    End Class
End Namespace
