''' <summary>
''' Reply of SimulateLoan. simulationLoanResult is Object, so the lender's result goes back
''' unchanged in the debtor or company case.
''' </summary>
Public NotInheritable Class SimulationLoanResponse
    Public valid As Boolean
    Public simulationLoanResult As Object
    Public simulationLoanOutput As FinancingRequest
End Class
