''' <summary>
''' Four Boolean flags, False until set, plus an untyped error-message array that begins as Nothing.
''' </summary>
Public NotInheritable Class BrandFieldState
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class
