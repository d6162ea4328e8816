''' <summary>
''' Plain values for a financial profile: salary and otherIncomes are Integer and start at 0, and
''' the four has-flags are explicitly False. Most other amounts and dates are Object, so they may
''' hold any value or Nothing. otherIncomeList stays Nothing until a list is assigned, and comments
''' is a string.
''' </summary>
Public NotInheritable Class FinancialProfile
    Public salary As Integer
    Public otherIncomes As Integer
    Public childrenCount As Object
    Public propertyOwnerType As String
    Public rent As Object
    Public mortgage As Object
    Public rentAllowance As Object
    Public alimonyChild As Object
    Public alimony As Object
    Public hasDuoLoan As Boolean = False
    Public startDateDuoLoan As Object
    Public statusDuoLoan As String
    Public amountDuoLoan As Object
    Public installmentDuoLoan As Object
    Public childCare As Object
    Public childCareAllowance As Object
    Public otherCosts As Object
    Public otherCostsCode As Object
    Public otherCostsDescription As Object
    Public hasPension As Boolean = False
    Public hasThirteenthMonth As Boolean = False
    Public hasOtherIncome As Boolean = False
    Public boardLodgingFee As Object
    Public otherIncomeList As List(Of OtherIncome)
    Public comments As String
End Class
