Imports System.Linq
Imports System.Text

Namespace Web.HtmlObjects
<Serializable>
Public Class Script : Inherits BaseElement
    ''' <summary>
    ''' When True, Render_Contents places the script body inside a document-ready callback; it is
    ''' set from the constructor's PlaceInDocReadySection argument.
    ''' </summary>
    Property IsDocumentReadyScript As Boolean = False

    Sub New(ByVal mScriptContent As String, Optional ByVal strId As String = "", Optional PlaceInDocReadySection As Boolean = False, Optional ByVal sType As String = "text/javascript")
        MyBase.New(TagEnum.script, strId)
        ' The type attribute is always added, with "text/javascript" when no type is passed.
        Me.Attributes.Add("type", sType)

        Me.IsDocumentReadyScript = PlaceInDocReadySection
        Me.SetContent(mScriptContent, False)
    End Sub

    Protected Overrides Sub Render_Contents(ByRef sb As StringBuilder)
        ' Wraps the content in a jQuery document-ready callback, so jQuery must be loaded before
        ' this script runs.
        If Me.IsDocumentReadyScript Then sb.Append("$(document).ready(function() { ")
        ' Both checks read the same flag, so the opening and closing wrapper are always written as
        ' a pair.
        MyBase.Render_Contents(sb)
        If Me.IsDocumentReadyScript Then sb.Append(" });")
    End Sub

End Class
End Namespace
