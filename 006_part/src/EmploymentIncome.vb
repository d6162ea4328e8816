''' <summary>
''' One applicant income source: gross and net monthly amounts, employer details, and start and end
''' dates as strings.
''' </summary>
Public Class EmploymentIncome
    Public monthlyGrossIncome As Decimal
    Public monthlyNettIncome As Decimal
    Public incomeType As String
    Public startDate As String
    Public endDate As String
    Public pensionArrangement As String
    Public durationLong As Boolean
    Public employer As String
    Public employerCity As String

End Class
