''' <summary>
''' Four Boolean flags defaulting to False, with an error-message array that begins as Nothing.
''' </summary>
Public NotInheritable Class RateFieldState
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class
