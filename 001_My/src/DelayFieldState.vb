''' <summary>
''' Four Boolean flags plus an Object array of error messages, all at language defaults until
''' assigned.
''' </summary>
Public NotInheritable Class DelayFieldState
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class
