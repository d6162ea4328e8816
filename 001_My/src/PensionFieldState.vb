''' <summary>
''' Four Boolean flags, False by default, and an Object error-message array starting as Nothing.
''' </summary>
Public NotInheritable Class PensionFieldState
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class
