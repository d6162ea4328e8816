''' <summary>
''' Holds four Boolean flags and an untyped error-message array; the class has no behavior.
''' </summary>
Public NotInheritable Class DelayTermFieldState
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class
