''' <summary>
''' Groups one application's contact, personal, professional and financial parts together.
''' </summary>
Public NotInheritable Class ApplicationData
    Public contact As ContactDetails
    Public personal As DebtorRecord
    Public professional As ProfessionalDetails
    Public financial As FinancialProfile
End Class
