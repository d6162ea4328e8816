''' <summary>
''' Body of the status request: the bank key of the case and the token.
''' </summary>
Public NotInheritable Class StatusQuery
    Public key As String
    Public token As String
End Class
