''' <summary>
''' Loan figures held as strings, except rate, which is an untyped Object that may hold any value.
''' </summary>
Public NotInheritable Class LoanTerms
    Public amount As String
    Public rate As Object
    Public duration As String
    Public installment As String
    Public grossAmount As String
    Public balloonAmount As String
    Public promo As String
End Class
