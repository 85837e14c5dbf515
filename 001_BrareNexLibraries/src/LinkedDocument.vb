''' <summary>
''' Class wraps a DocumentBase instance and adds information about the
''' Doc's relationship with the related entity.
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public Class LinkedDocument

    Public Property Document As New DocumentBase
    Public Property RelatedID As Integer = -1
    Public Property RelatedFieldName As String = ""
    Public Property Source As Integer = -1

    Public Sub New()

    End Sub

    Public Sub New(ByVal Doc As DocumentBase, ByVal FieldName As String, ByVal ParentID As Integer)
        Me.Document = Doc
        Me.RelatedFieldName = FieldName
        Me.RelatedID = ParentID
    End Sub

End Class
