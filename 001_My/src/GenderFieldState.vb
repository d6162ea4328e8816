''' <summary>
''' Four Boolean flags defaulting to False and an error-message array that starts as Nothing.
''' </summary>
Public NotInheritable Class GenderFieldState
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class
