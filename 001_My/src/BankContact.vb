''' <summary>
''' Pairs a bank account number string with an email string; no formatting or validation is applied.
''' </summary>
Public NotInheritable Class BankContact
    Public bankAccountNumber As String
    Public email As String
End Class
