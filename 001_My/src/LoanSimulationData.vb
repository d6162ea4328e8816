''' <summary>
''' Holds loan simulation inputs and form state as public fields with no behavior, so any caller can
''' set any value without checks. LoanSimulationData carries the inputs, while several classes
''' repeat one shape: usable, required, editable and businessImpact flags plus an errorMessages
''' array. Object-typed fields accept anything assigned, so readers must test the runtime type
''' before use.
''' </summary>
Public NotInheritable Class IdCardExpeditionDateField
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    ''' <summary>
    ''' Stays Nothing until assigned, so readers must handle a missing array as well as an empty
    ''' one.
    ''' </summary>
    Public errorMessages() As Object
End Class

Public NotInheritable Class ChannelEmailField
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages() As Object
End Class

Public NotInheritable Class LoanSimulationData
    Public creditUsage As String
    Public creditType As String
    Public creditObject As String
    ''' <summary>
    ''' Amounts such as this one, totalAmount and balloonAmount are strings, so arithmetic on them
    ''' needs an explicit parse that can fail on malformed text.
    ''' </summary>
    Public creditAmount As String
    ''' <summary>
    ''' Defaults to 0 when never set, which cannot be told apart from an explicit zero.
    ''' </summary>
    Public duration As Integer
    Public cashDownPayment As Object
    Public tradeInCar As Object
    Public tradeInCarRefinancing As Object
    Public downPayment As Object
    Public totalAmount As String
    Public balloonAmount As String
    Public rate As Object
    Public promo As String
    Public brand As String
    Public model As String
    Public firstRegistrationDate As Object
    Public listPrice As Object
    Public listPriceWithOption As Object
    Public residualValueGrid As Object
    Public kilometerPerYear As Object
    ''' <summary>
    ''' Its initializer makes a fresh instance read an empty string here, while the other String
    ''' fields start as Nothing.
    ''' </summary>
    Public licensePlateTradeinVehicle As String = String.Empty
    Public description As String
End Class

Public NotInheritable Class LoanTextValues
    Public FirstValue As String
    Public SecondValue As String
    Public ThirdValue As String
    Public FourthValue As String
    Public FifthValue As String
    Public SixthValue As String
End Class

Public NotInheritable Class SectionStatus
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages() As Object
End Class

Public NotInheritable Class CompanyIdentity2
    Public nameCompany As CompanyName
    Public kvkNumber As AmountFieldState
    Public legalFormCompany As LegalForm
    Public countryCodeCompany As CountryCode
End Class

Public NotInheritable Class PartStatus
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages() As Object
End Class

Public NotInheritable Class OtherIncome
    Public amountOtherIncome As Object
    Public typeOtherIncome As Object
    Public frequencyOtherIncome As String
    Public permOtherIncome As Boolean
    ''' <summary>
    ''' Field initializers run in the constructor, so StringResolver.Resolve is called once for each
    ''' new OtherIncome to supply this default.
    ''' </summary>
    Public endDateOtherIncome As String = StringResolver.Resolve(309512580)
End Class

Public NotInheritable Class ItemStatus
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages() As Object
End Class

Public NotInheritable Class EntryStatus
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages() As Object
End Class
