''' <summary>
''' Holds four Boolean flags and an Object error-message array; the class carries no behavior.
''' </summary>
Public NotInheritable Class KilometerPerYearFieldState
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class
