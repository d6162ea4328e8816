''' <summary>
''' Reply of ValidateLoan; validationOutput carries the per-field states of the debtor case.
''' </summary>
Public NotInheritable Class LoanResponse
    Public valid As Boolean
    Public key As String
    Public validationOutput As SimulationEnvelope
End Class
