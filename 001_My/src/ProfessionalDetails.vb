''' <summary>
''' Value counterpart of ProfessionalInfo.
''' </summary>
Public NotInheritable Class ProfessionalDetails
    Public profession As String
End Class
