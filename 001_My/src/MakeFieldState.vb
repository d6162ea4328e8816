''' <summary>
''' Four Boolean flags defaulting to False and an error-message array that stays Nothing until
''' assigned.
''' </summary>
Public NotInheritable Class MakeFieldState
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class
