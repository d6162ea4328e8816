''' <summary>
''' Value holds the token text as the sign-in call returned it.
''' </summary>
Public NotInheritable Class AuthToken
    Public Value As String
End Class
