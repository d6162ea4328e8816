''' <summary>
''' Non-employment income amounts: alimony for partner and children, daycare allowance and rental
''' income.
''' </summary>
Public Class OtherIncomeDetails
    Public partnerAlimonyIncome As Decimal
    Public childAlimonyIncome As Decimal
    Public alimonyEndDate As String
    Public daycareAllowance As Decimal
    Public rentalIncome As Decimal
End Class
