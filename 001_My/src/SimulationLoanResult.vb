''' <summary>
''' Declares data carriers for a loan simulation exchange: a request and a reply that each pair a
''' token with a LoanSimulationData, a result grouping six output sections, and a series of classes
''' repeating the usable, required, editable and businessImpact flags with an errorMessages array.
''' All members are public fields without behavior or validation. The classes are NotInheritable, so
''' the shared status shape is declared again in each class rather than inherited.
''' </summary>
Public NotInheritable Class SimulationLoanRequest
    Public token As String
    ''' <summary>
    ''' Holds a reference, so giving a request and a reply the same LoanSimulationData makes both
    ''' see later changes to it.
    ''' </summary>
    Public SimulationLoanData As LoanSimulationData
End Class

Public NotInheritable Class RowStatus
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages() As Object
End Class

Public NotInheritable Class ColumnStatus
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages() As Object
End Class

Public NotInheritable Class CompanyInfo
    Public name As String
    ''' <summary>
    ''' A plain String here, while CompanyIdentity2.kvkNumber is an AmountFieldState, so moving the
    ''' value between the two needs an explicit conversion.
    ''' </summary>
    Public kvkNumber As String
    Public countryCode As String
End Class

Public NotInheritable Class GroupStatus
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages() As Object
End Class

Public NotInheritable Class PanelStatus
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages() As Object
End Class

''' <summary>
''' Has the same members as SimulationLoanRequest, yet neither type converts to the other.
''' </summary>
Public NotInheritable Class SimulationLoanReply
    Public token As String
    Public SimulationLoanData As LoanSimulationData
End Class

Public NotInheritable Class StepStatus
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages() As Object
End Class

Public NotInheritable Class PageStatus
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages() As Object
End Class

Public NotInheritable Class FormStatus
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages() As Object
End Class

Public NotInheritable Class TabStatus
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages() As Object
End Class

''' <summary>
''' Every section field starts as Nothing, so readers must check each one before reaching into it.
''' </summary>
Public NotInheritable Class SimulationLoanResult
    Public simulationLoanOutput As SimulationOffer
    Public simulationLoanResultOutput As SimulationResultWrapper
    Public miscellaneous As BankDetails2
    Public company As GuarantorRecord
    Public personal As PartyPair
    Public partner As ContactParty
End Class

Public NotInheritable Class BlockStatus
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages() As Object
End Class

Public NotInheritable Class CardStatus
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages() As Object
End Class

Public NotInheritable Class TextLines
    ''' <summary>
    ''' Held as text, so matching it against a numeric code needs a parse or a string comparison.
    ''' </summary>
    Public StatusCode As String
    Public ErrorMessage As String
    Public Content As String
End Class

Public NotInheritable Class NodeStatus
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages() As Object
End Class

Public NotInheritable Class LineStatus
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    ''' <summary>
    ''' As in the other status classes, errorMessages stays Nothing until set, so an absent array
    ''' must be handled apart from an empty one.
    ''' </summary>
    Public errorMessages() As Object
End Class
