Public Class Test
    'Test your Regex Patterns http://www.radsoftware.com.au/regexdesigner/

    Public Sub New()
        ' The constructor only assigns a local, so creating a Test has no further effect.
        Dim Op As OperatorExt = OperatorExt.Contains
    End Sub
End Class
