''' <summary>
''' Four Boolean flags and an untyped error-message array; nothing is set beyond the language
''' defaults.
''' </summary>
Public NotInheritable Class PhoneFieldState
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class
