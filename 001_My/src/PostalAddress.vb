''' <summary>
''' Holds an address as strings, except mailbox, which is Object and accepts any value.
''' </summary>
Public NotInheritable Class PostalAddress
    Public street As String
    Public number As String
    Public mailbox As Object
    Public zip As String
    Public locality As String
    Public countryCode As String
End Class
