' Adds an Icon extension method that returns an Image of the requested size by passing the call to
' Common.GetIconImage.
Imports BrareNex.Libraries

Namespace Extensions

    Public Module Ext

        <System.Runtime.CompilerServices.Extension()>
        Public Function GetImage(ByVal Icon As Icon, ByVal ImageSize As Integer) As System.Drawing.Image
            Return Common.GetIconImage(Icon, ImageSize)
        End Function

    End Module

End Namespace
