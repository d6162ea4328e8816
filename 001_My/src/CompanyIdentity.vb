''' <summary>
''' Bundles name, kvkNumber and countryCode fields into one sealed record.
''' </summary>
Public NotInheritable Class CompanyIdentity
    Public name As CompanyName
    Public kvkNumber As AmountFieldState
    Public countryCode As CountryCode
End Class
