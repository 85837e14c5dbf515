''' <summary>
''' Holds a serializable pair of values of one type, set directly or through the constructor.
''' </summary>
<Serializable()> Public Class ValueRange(Of T)
    Public Property Value1 As T
    Public Property Value2 As T

    Public Sub New()
    End Sub

    Public Sub New(Val1 As T, Val2 As T)
        Value1 = Val1
        Value2 = Val2
    End Sub

End Class
