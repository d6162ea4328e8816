''' <summary>
''' Holds an account number and email as strings, Nothing until set.
''' </summary>
Public NotInheritable Class BankDetails
    Public bankAccountNumber As String
    Public email As String
End Class
