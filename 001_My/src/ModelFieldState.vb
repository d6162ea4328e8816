''' <summary>
''' Four Boolean flags plus an Object error-message array; the class has no behavior.
''' </summary>
Public NotInheritable Class ModelFieldState
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class
