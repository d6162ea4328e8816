''' <summary>
''' State objects for one other-income item's amount, type, frequency and end date; FinancialDetails
''' keeps a list of these.
''' </summary>
Public NotInheritable Class OtherIncomeEntry
    Public amountOtherIncome As FormStatus
    Public typeOtherIncome As ExpenseValidationState
    Public frequencyOtherIncome As ApplicantValidationState
    Public endDateOtherIncome As DocumentFlags
End Class
