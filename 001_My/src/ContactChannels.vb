''' <summary>
''' Collects two activity fields plus email, phone and bank account fields; each reference stays
''' Nothing until assigned.
''' </summary>
Public NotInheritable Class ContactChannels
    Public hasActivityMSC As ActivityMscStatus
    Public hasActivitySensitiveCountries As ActivitySensitiveCountries
    Public email As ChannelEmailField
    Public phone As PhoneNumber
    Public bankAccountNumber As BankAccountNumberFieldState
End Class
