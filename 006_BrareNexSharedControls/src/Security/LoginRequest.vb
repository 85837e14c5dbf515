' Holds the credentials for a login attempt, with DisplayName seeded from the username and
' ToString falling back to Username when DisplayName is empty.
Namespace Security
    ''' <summary>
    ''' Container for storing a login request.
    ''' </summary>
    <Serializable()> Public Class LoginRequest

        Public Username As String
        Public Password As String
        Public NTLogin As String
        Public DisplayName As String

        Public Sub New(Optional ByVal mUsername As String = "",
                       Optional ByVal mPassword As String = "",
                       Optional ByVal mWindowsUser As String = "")
            Username = mUsername
            Password = mPassword
            NTLogin = mWindowsUser
            DisplayName = mUsername
        End Sub

        Public Overrides Function ToString() As String
            ' Visual Basic string comparison treats Nothing as equal to "", so a DisplayName of
            ' Nothing also falls back to Username.
            If DisplayName = "" Then
                Return Username
            Else
                Return DisplayName
            End If
        End Function

    End Class

End Namespace
