Namespace Web.HtmlObjects
    ''' <summary> A &lt;form&gt; posting (or getting) to Action. </summary>
    <Serializable>
    Public Class Form : Inherits Element

        ''' <summary>
        ''' The member names are written out as the method attribute text, so [get] renders as get;
        ''' it needs brackets because Get is a keyword.
        ''' </summary>
        Public Enum MethodEnum
            [get]
            post
        End Enum

        Public Property Action As String = ""
        Public Property Name As String = ""
        Public Property Method As MethodEnum = MethodEnum.post

        ''' <summary>
        ''' With no arguments, the form has no action and no name, and its method is post.
        ''' </summary>
        Public Sub New(Optional mAction As String = "", Optional mName As String = "", Optional mMethod As MethodEnum = MethodEnum.post)
            MyBase.New(TagEnum.form)
            Action = mAction
            Name = mName
            Method = mMethod
        End Sub

        Protected Overrides Sub Render_Begin(ByRef sb As System.Text.StringBuilder, Optional AddClosingBracket As Boolean = True)
            ' The base writes the opening tag without its closing bracket, so these attributes can
            ' follow it. The method attribute is always written; an empty or blank action or name
            ' is left out.
            MyBase.Render_Begin(sb, False)
            If Action.Trim <> "" Then sb.AppendFormat(" action=""{0}""", Action)
            sb.AppendFormat(" method=""{0}""", Method.ToString)
            If Name.Trim <> "" Then sb.AppendFormat(" name=""{0}""", Name)
            ' Subclasses pass False here so they can add their own attributes before the ">" is
            ' written, as FormAjax does.
            If AddClosingBracket Then sb.Append(">")
        End Sub
    End Class

    ''' <summary>
    ''' A form sent by unobtrusive Ajax (data-ajax attributes): the answer replaces the element
    ''' UpdateTargetID, or goes before or after its content.
    ''' </summary>
    <Serializable>
    Public Class FormAjax : Inherits Form

        Public Enum InsertionModeEnum
            replace
            before
            after
        End Enum

        Public Property InsertionMode As InsertionModeEnum = InsertionModeEnum.replace
        Public Property UpdateTargetID As String = ""
        Public Property OnComplete As String = ""

        Public Sub New(mUrl As String, Optional mInsertMode As InsertionModeEnum = InsertionModeEnum.replace, Optional mUpdateTargetID As String = "", Optional mOnComplete As String = "")
            ' The URL becomes Action. Name stays empty and Method stays post, and data-ajax-method
            ' below repeats that method.
            MyBase.New(mUrl)
            InsertionMode = mInsertMode
            UpdateTargetID = mUpdateTargetID
            OnComplete = mOnComplete
        End Sub

        Protected Overrides Sub Render_Begin(ByRef sb As System.Text.StringBuilder, Optional AddClosingBracket As Boolean = True)
            MyBase.Render_Begin(sb, False)
            ' data-ajax-mode gets the InsertionMode member name: replace, before or after.
            sb.AppendFormat(" data-ajax=""true"" data-ajax-method=""{0}"" data-ajax-mode=""{1}""", Method.ToString, InsertionMode.ToString)
            ' The "#" turns the ID into an id selector; for example, UpdateTargetID "list" gives
            ' data-ajax-update="#list". A blank ID leaves the attribute out.
            If UpdateTargetID.Trim <> "" Then sb.AppendFormat(" data-ajax-update=""#{0}""", UpdateTargetID)
            If OnComplete.Trim <> "" Then sb.AppendFormat(" data-ajax-complete=""{0}""", OnComplete)
            If AddClosingBracket Then sb.Append(">")
        End Sub
    End Class
End Namespace
