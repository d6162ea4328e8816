''' <summary>
''' Company application as ValidateSimulation sends it; partner is read only for one user.
''' </summary>
Public NotInheritable Class CompanyCase
    Public miscellaneous As BankAccountRequest
    Public company As PartyRecord
    Public personal As CompanyPeople
    Public partner As PartyRecord
    Public simulationLoanRequest As SimulationLoanReply
    Public simulationLoanResult As Object
End Class

''' <summary>
''' The company's manager and contact person.
''' </summary>
Public NotInheritable Class CompanyPeople
    Public manager As ContactDetails
    Public contact As ContactDetails
End Class
