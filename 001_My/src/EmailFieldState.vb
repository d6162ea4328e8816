''' <summary>
''' Four Boolean flags, False until set, and an untyped error-message array starting as Nothing.
''' </summary>
Public NotInheritable Class EmailFieldState
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class
