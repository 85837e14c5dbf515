' Renders an anchor element whose href and target attributes are written after the base element's
' own opening-tag output.
Namespace Web.HtmlObjects
<Serializable>
Public Class Hyperlink : Inherits Element
    
    Public Sub New(Optional mUrl As String = "#", Optional mText As String = "", Optional mTarget As TargetEnum = TargetEnum.empty, Optional mCssClass As String = "", Optional mStyle As String = "")
        MyBase.New(TagEnum.a)

        Me.Url = mUrl
        Me.Content = mText
        Me.Target = mTarget
        Me.CssClass = mCssClass
        Me.Style = New StyleBuilder(mStyle)
        Me.AppendLineAfter = False

    End Sub
    Property Url As String = ""
    Property Target As TargetEnum = TargetEnum.empty

    ''' <summary>
    ''' Each name other than empty is written verbatim as the target value, such as _blank, while
    ''' empty leaves the attribute out.
    ''' </summary>
    Public Enum TargetEnum
        empty
        _self
        _blank
        _parent
        _top
    End Enum

    Protected Overrides Sub Render_Begin(ByRef sb As System.Text.StringBuilder, Optional AddClosingBracket As Boolean = True)
        Dim AddLastBracket As Boolean = AddClosingBracket
        ' Passing False keeps the base from closing the tag, so href and target can still be
        ' appended. A blank or space-only Url writes no href.
        MyBase.Render_Begin(sb, False)
        If Me.Url.Trim <> "" Then sb.AppendFormat(" href=""{0}""", Me.Url)
        If Not Me.Target = TargetEnum.empty Then sb.AppendFormat(" target=""{0}""", Me.Target.ToString)

        If (AddLastBracket) Then sb.Append(">")
    End Sub
End Class
End Namespace
