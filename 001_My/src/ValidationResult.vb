''' <summary>
''' A validity flag with an untyped key and exception description, plus a SimulationLoanResult
''' output.
''' </summary>
Public NotInheritable Class ValidationResult
    Public valid As Boolean
    Public key As Object
    Public validationOutput As SimulationLoanResult
    Public illegalStateExceptionDescription As Object
End Class
