''' <summary>
''' Passes either a numeric level or a best-compression flag straight to the library compression
''' base constructors.
''' </summary>
Public Class Compression
    Inherits BrareNex.Libraries.Compression

    Public Sub New(Level As Integer)
        MyBase.New(Level)
    End Sub

    Public Sub New(Optional ByVal UseBestCompression As Boolean = True)
        MyBase.New(UseBestCompression)
    End Sub

End Class
