''' <summary>
''' Professional section of an Applicant as a per-field state.
''' </summary>
Public NotInheritable Class ProfessionalInfo
    Public profession As ContactValidationState
End Class
