''' <summary>
''' A loan offer with amount, rate, monthly payment and total cost; its created and expiry times are
''' held as Long timestamps.
''' </summary>
Public Class LoanOffer
    Public Reference As String
    Public DurationMonths As Long
    Public LoanAmount As Decimal
    Public TermYears As Integer
    Public MonthlyPayment As Decimal
    Public InterestRate As Decimal
    Public TotalCost As Decimal
    Public CreatedTimestamp As Long
    Public Currency As String
    Public ExpiresTimestamp As Long
    Public Score As Integer

End Class
