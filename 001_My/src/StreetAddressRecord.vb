''' <summary>
''' Same members as StreetAddress: an untyped mailbox, with all other members as strings.
''' </summary>
Public NotInheritable Class StreetAddressRecord
    Public streetName As String
    Public streetNumber As String
    Public mailbox As Object
    Public zipCode As String
    Public locality As String
End Class
