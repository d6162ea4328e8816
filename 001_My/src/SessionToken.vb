''' <summary>
''' Four Boolean flags and an Object error-message array, with no behavior of its own.
''' </summary>
Public NotInheritable Class SessionToken
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class
