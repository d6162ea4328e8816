''' <summary>
''' Address as per-field states for PersonalInfo; unlike PostalAddressFields, it has no countryCode.
''' </summary>
Public NotInheritable Class AddressBlock
    Public street As PersonalDataValidationState
    Public number As AddressNumberField
    Public mailbox As ItemStatus
    Public zip As AddressZipField
    Public locality As AddressLocalityField
End Class
