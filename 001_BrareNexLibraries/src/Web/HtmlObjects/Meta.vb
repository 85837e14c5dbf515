' Builds head elements: a meta tag with one or two attributes, or a script or stylesheet link
' reference chosen by IncludeTagEnum.
Namespace Web.HtmlObjects
<Serializable>
Public Class Meta : Inherits BaseElement

    Sub New(Field1 As String, Value1 As String, Optional Field2 As String = "", Optional Value2 As String = "")
        Me._Tag = "meta"
        Me._CanChangeTag = False
        Me.Attributes.Add(Field1, Value1)
        ' An empty Field2 skips the second attribute, and Value2 is then ignored.
        If Field2 <> "" Then Me.Attributes.Add(Field2, Value2)
    End Sub

    Sub New(ByVal TagType As IncludeTagEnum, ByVal Location As String)
        Me._Tag = "meta"
        Dim Attrib As String = "href"
        ' Any other enum value leaves a bare meta tag with no attributes.
        Select Case TagType
            Case IncludeTagEnum.script
                Me._Tag = "script"
                Me.Attributes.Add("src", Location)
            Case IncludeTagEnum.stylesheet
                Me._Tag = "link"
                Me.Attributes.Add(Attrib, Location)
                Me.Attributes.Add("rel", "stylesheet")

        End Select
    End Sub

End Class
End Namespace
