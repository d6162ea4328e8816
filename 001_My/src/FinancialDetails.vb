''' <summary>
''' Per-field state objects for the financial section: salary and other incomes, children and
''' allowances, housing costs, outstanding mortgages and loans, alimony, the duo loan group, child
''' care, other costs, and pension, thirteenth-month and other-income flags. Every member is a
''' reference that stays Nothing until assigned, including otherIncomeList, whose OtherIncomeEntry
''' items each carry states for amount, type, frequency and end date. FinancialProfile reuses most
''' of these field names for plain values, but has no familyAllowance, otherMonthlyExpenses,
''' totalChargeAmount, outstandingMortgagesAmount or outstandingLoansCount.
''' </summary>
Public NotInheritable Class FinancialDetails
    Public salary As TabStatus
    Public otherIncomes As OtherIncomesField
    Public childrenCount As NodeStatus
    Public familyAllowance As FamilyAllowanceFieldState
    Public propertyOwnerType As ResidualValidationState
    Public rent As RentFieldState
    Public mortgage As MortgageFieldState
    Public otherMonthlyExpenses As OtherMonthlyExpensesField
    Public totalChargeAmount As TotalChargeAmountField
    Public outstandingMortgagesAmount As GroupStatus
    Public outstandingLoansCount As OutstandingLoansCountField
    Public rentAllowance As RentAllowanceField
    Public alimonyChild As AlimonyChildField
    Public alimony As AlimonyField
    Public hasDuoLoan As ReviewFlags
    Public startDateDuoLoan As StartDateDuoLoanField
    Public statusDuoLoan As CardStatus
    Public amountDuoLoan As AmountDuoLoanField
    Public installmentDuoLoan As InstallmentDuoLoanField
    Public childCare As ChildCareField
    Public childCareAllowance As ChildCareAllowanceField
    Public otherCosts As RowStatus
    Public otherCostsCode As OfferValidationState
    Public otherCostsDescription As OtherCostsDescriptionFieldState
    Public hasPension As PensionFieldState
    Public hasThirteenthMonth As HasThirteenthMonthField
    Public hasOtherIncome As HasOtherIncomeFieldState
    Public boardLodgingFee As BlockStatus
    Public otherIncomeList As List(Of OtherIncomeEntry)
End Class
