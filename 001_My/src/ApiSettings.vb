''' <summary>
''' Connection values of LoanApiClient: the base URL, the two sign-in values and the token URL.
''' LoadProfileLookup sets Password and UserName.
''' </summary>
Public NotInheritable Class ApiSettings
    Public BaseUrl As String
    Public Password As String
    Public UserName As String
    Public TokenUrl As String
End Class
