''' <summary>
''' Holds the token endpoint's JSON reply; ApiClient reads only access_token.
''' </summary>
Public Class AccessTokenResponse
    Public access_token As String
    Public expires_in As String
    Public token_type As String

End Class
