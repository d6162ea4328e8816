''' <summary>
''' Debtor application as ValidateLoan sends it; partner is read only for one user.
''' </summary>
Public NotInheritable Class DebtorCase
    Public miscellaneous As BankAccountRequest
    Public debtor As ApplicationData
    Public coDebtor As ApplicationData
    Public partner As PartyRecord
    Public simulationLoanRequest As SimulationLoanRequest
    Public simulationLoanResult As Object
End Class
