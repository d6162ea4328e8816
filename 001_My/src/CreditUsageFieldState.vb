''' <summary>
''' Four Boolean flags, False by default, and an untyped array of error messages starting as
''' Nothing.
''' </summary>
Public NotInheritable Class CreditUsageFieldState
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class
