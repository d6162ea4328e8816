''' <summary>
''' Per-field states for civil status, nationality, identity card type, number, expedition and
''' expiration dates and place, birth date and place, and time at the current address. Its address
''' nests an AddressBlock of per-field states.
''' </summary>
Public NotInheritable Class PersonalInfo
    Public civilStatus As IncomeValidationState
    Public nationality As NationalityField
    Public idCardType As IdCardTypeField
    Public idCardNumber As IdCardNumberFieldState
    Public idCardExpeditionDate As IdCardExpeditionDateField
    Public idCardExpirationDate As IdCardExpirationFieldState
    Public idCardExpeditionPlace As VehicleValidationState
    Public birthDate As BirthDateField
    Public birthPlace As BirthPlaceField
    Public address As AddressBlock
    Public dateSinceAtCurrentAddress As EligibilityFlags
End Class
