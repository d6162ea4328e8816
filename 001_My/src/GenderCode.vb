''' <summary>
''' Four Boolean flags plus an Object array of error messages; the class has no behavior.
''' </summary>
Public NotInheritable Class GenderCode
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class
