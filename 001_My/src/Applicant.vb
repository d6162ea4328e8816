''' <summary>
''' Groups the contact, personal, professional and financial sections of per-field state objects for
''' one applicant.
''' </summary>
Public NotInheritable Class Applicant
    Public contact As ContactInfo
    Public personal As PersonalInfo
    Public professional As ProfessionalInfo
    Public financial As FinancialDetails
End Class
