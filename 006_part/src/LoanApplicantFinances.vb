''' <summary>
''' Groups an applicant's incomes, other income, expenses and vehicle ownership into one record.
''' </summary>
Public Class LoanApplicantFinances
    Public totalNettMonthlyIncome As Decimal
    Public incomes As List(Of EmploymentIncome)
    Public otherIncome As OtherIncomeDetails
    Public expenses As Expense
    Public vehicle As OwnershipDetails

End Class
