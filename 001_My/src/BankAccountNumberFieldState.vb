''' <summary>
''' Same four Boolean flags as its sibling field states, but the error messages are typed as String
''' rather than Object.
''' </summary>
Public NotInheritable Class BankAccountNumberFieldState
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As String()
End Class
