''' <summary>
''' Four Boolean flags and an untyped array of error messages, with no logic of its own.
''' </summary>
Public NotInheritable Class TotalChargeFieldState
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class
