''' <summary>
''' Address as per-field states for GuarantorRecord and ContactParty; StreetAddress carries the values.
''' </summary>
Public NotInheritable Class PartyAddress
    Public streetName As SectionStatus
    Public streetNumber As LineStatus
    Public mailbox As SignatureValidationState
    Public zipCode As TermValidationState
    Public locality As VehicleDetailsValidationState
End Class
