''' <summary>
''' A string key paired with a string value; no equality or hashing overrides are defined.
''' </summary>
Public NotInheritable Class KeyPair
    Public Key As String
    Public Value As String
End Class
