''' <summary>
''' Per-field states for a person's gender, prefix, name, first name, phone, birth date and birth
''' place, with a nested PostalAddressFields for an address that includes a country code.
''' </summary>
Public NotInheritable Class PersonRecord
    Public gender As GenderCode
    Public prefix As PersonPrefixField
    Public name As PersonNameField
    Public firstName As FirstNameFieldState
    Public phone As PhoneNumber
    Public birthDate As FieldValidationState
    Public birthPlace As PersonBirthPlaceField
    Public address As PostalAddressFields
End Class
