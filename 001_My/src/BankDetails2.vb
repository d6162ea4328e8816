''' <summary>
''' Bundles per-field state objects for co-debtor presence, bank account number, owner and open
''' date, license plate and VIN; every member is a reference that starts as Nothing.
''' </summary>
Public NotInheritable Class BankDetails2
    Public hasCoDebtor As HasCoDebtorField
    Public bankAccountNumber As BankAccountNumberFieldState
    Public bankAccountOwner As BankAccountOwnerField
    Public bankAccountOpenDate As BankAccountOpenDateFieldState
    Public licensePlate As LicensePlateFieldState
    Public vinNumber As VinNumberField
End Class
