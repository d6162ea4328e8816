''' <summary>
''' ri holds the token text as the sign-in call returned it.
''' </summary>
Public NotInheritable Class AuthToken
    Public ri As String
End Class
