''' <summary>
''' Plain string values for an address plus a country code; mailbox is untyped, so it accepts any
''' value or Nothing.
''' </summary>
Public NotInheritable Class AddressRecord
    Public street As String
    Public number As String
    Public mailbox As Object
    Public zip As String
    Public locality As String
    Public countryCode As String
End Class
