''' <summary>
''' Bundles a simulation request, its result wrapper, contract details, and debtor and co-debtor
''' applicants.
''' </summary>
Public NotInheritable Class SimulationEnvelope
    Public simulationLoanOutput As SimulationRequest
    Public simulationLoanResultOutput As SimulationResultWrapper
    Public miscellaneous As LoanContractDetails
    Public debtor As Applicant
    Public coDebtor As Applicant
End Class
