''' <summary>
''' Plain bank and vehicle request data; only vinNumber starts as String.Empty, while the other
''' strings start as Nothing.
''' </summary>
Public NotInheritable Class BankAccountRequest
    Public hasCoDebtor As Boolean
    Public bankAccountNumber As String
    Public bankAccountOwner As String
    Public licensePlate As String
    Public vinNumber As String = String.Empty
End Class
