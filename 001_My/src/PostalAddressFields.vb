''' <summary>
''' Per-field state objects for the street, number, mailbox, zip, locality and country code of an
''' address.
''' </summary>
Public NotInheritable Class PostalAddressFields
    Public street As PageStatus
    Public number As ColumnStatus
    Public mailbox As DownPaymentValidationState
    Public zip As RateValidationState
    Public locality As EntryStatus
    Public countryCode As CountryCodeField
End Class
