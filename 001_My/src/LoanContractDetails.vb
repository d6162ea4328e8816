''' <summary>
''' Shares field names with BankAccountRequest but uses object types, so values cannot be assigned
''' across directly.
''' </summary>
Public NotInheritable Class LoanContractDetails
    Public hasCoDebtor As HasCoDebtor
    Public bankAccountNumber As DownPaymentFieldState
    Public bankAccountOwner As BankAccountOwner
    Public licensePlate As BalloonFieldState
    Public vinNumber As VinNumber
    Public bankAccountOpenDate As ResidualFieldState
End Class
