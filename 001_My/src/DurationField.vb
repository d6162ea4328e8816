''' <summary>
''' Four Boolean flags and an Object array of error messages, held with no logic of its own.
''' </summary>
Public NotInheritable Class DurationField
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class
