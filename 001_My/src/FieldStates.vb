''' <summary>
''' Per-field states the request and reply types name; each has the same five fields and stays a
''' separate type, as in ValidationStates.vb.
''' </summary>
Public NotInheritable Class ActivityMscStatus
    ''' <summary>
    ''' The four flags are Boolean fields, so every instance created with New starts with all of
    ''' them False. A state that nothing sets reads as not usable, not required, not editable and
    ''' without business impact.
    ''' </summary>
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    ''' <summary>
    ''' Object() allows entries of any type. The field stays Nothing, not an empty array, until it
    ''' is assigned, so code that loops over it has to check for Nothing first.
    ''' </summary>
    Public errorMessages As Object()
End Class

''' <summary>
''' Same five fields as ActivityMscStatus, but a distinct type. An instance of one cannot be
''' assigned to a variable or field declared as the other, and there is no conversion between them.
''' </summary>
Public NotInheritable Class ActivitySensitiveCountries
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class

Public NotInheritable Class AddressLocalityField
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class

Public NotInheritable Class AddressNumberField
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class

Public NotInheritable Class AddressZipField
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class

Public NotInheritable Class AlimonyChildField
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class

Public NotInheritable Class AlimonyField
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class

Public NotInheritable Class AmountDuoLoanField
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class

''' <summary>
''' Despite its name, it holds only the same five state fields as the other types here, and no token
''' text.
''' </summary>
Public NotInheritable Class TokenField
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class

''' <summary>
''' BankAccountOwner and BankAccountOwnerField below have identical fields but are separate types,
''' so a field declared as one accepts only that one.
''' </summary>
Public NotInheritable Class BankAccountOwner
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class

Public NotInheritable Class BankAccountOwnerField
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class

Public NotInheritable Class BirthDateField
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class

Public NotInheritable Class BirthPlaceField
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class

Public NotInheritable Class CashDownPaymentField
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class

Public NotInheritable Class ChildCareAllowanceField
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class

Public NotInheritable Class ChildCareField
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class

''' <summary>
''' Same shape as the other states. It carries no company name text, only the four flags and the
''' messages.
''' </summary>
Public NotInheritable Class CompanyName
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class

Public NotInheritable Class ContactFirstNameField
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class

Public NotInheritable Class ContactNameField
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class

Public NotInheritable Class ContactPrefixField
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class

''' <summary>
''' CountryCode and CountryCodeField are two types with the same fields. Choose the one that the
''' declaring member names, since they are not interchangeable.
''' </summary>
Public NotInheritable Class CountryCode
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class

Public NotInheritable Class CountryCodeField
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class

''' <summary>
''' CreditAmount and CreditAmountField form the same kind of pair: equal fields, separate types.
''' </summary>
Public NotInheritable Class CreditAmount
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class

Public NotInheritable Class CreditAmountField
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class

''' <summary>
''' CreditObject and CreditObjectField are likewise separate types with equal fields.
''' </summary>
Public NotInheritable Class CreditObject
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class

Public NotInheritable Class CreditObjectField
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class

Public NotInheritable Class CreditTypeField
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class

Public NotInheritable Class DescriptionField
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class

Public NotInheritable Class DownPaymentField
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class

''' <summary>
''' FirstRegistrationDate holds no date value, only the five state fields. It is separate from
''' FirstRegistrationDateField.
''' </summary>
Public NotInheritable Class FirstRegistrationDate
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class

Public NotInheritable Class FirstRegistrationDateField
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class

''' <summary>
''' HasCoDebtor is a state type and carries no Boolean answer of its own. The co-debtor value itself
''' is kept elsewhere, as hasCoDebtor in BankAccountRequest.
''' </summary>
Public NotInheritable Class HasCoDebtor
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class

Public NotInheritable Class HasCoDebtorField
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class

Public NotInheritable Class HasThirteenthMonthField
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class

Public NotInheritable Class IdCardTypeField
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class

Public NotInheritable Class InstallmentDuoLoanField
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class

Public NotInheritable Class LegalForm
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class

Public NotInheritable Class ListPriceWithOptionField
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class

''' <summary>
''' The Offer… types from here on repeat the same five fields as their non-Offer counterparts, such
''' as DownPaymentField and OfferDownPaymentField, but remain distinct types.
''' </summary>
Public NotInheritable Class OfferDescriptionField
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class

Public NotInheritable Class OfferDownPaymentField
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class

Public NotInheritable Class OfferDurationField
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class

Public NotInheritable Class OfferListPriceField
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class

Public NotInheritable Class OfferListPriceWithOptionField
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class

Public NotInheritable Class OfferModelField
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class

Public NotInheritable Class OfferPromoField
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class

Public NotInheritable Class OfferSimulationResultField
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class

Public NotInheritable Class OfferTotalAmountField
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class

Public NotInheritable Class OfferTradeInCarField
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class

Public NotInheritable Class OfferTradeInCarRefinancingField
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class

Public NotInheritable Class OtherIncomesField
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class

Public NotInheritable Class OutstandingLoansCountField
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class

Public NotInheritable Class PersonBirthPlaceField
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class

Public NotInheritable Class PersonNameField
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class

Public NotInheritable Class PersonPrefixField
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class

''' <summary>
''' PhoneNumber holds no number text, only the four flags and the message array.
''' </summary>
Public NotInheritable Class PhoneNumber
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class

Public NotInheritable Class RentAllowanceField
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class

''' <summary>
''' ResidualValueGrid and ResidualValueGridField are separate types with equal fields.
''' </summary>
Public NotInheritable Class ResidualValueGrid
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class

Public NotInheritable Class ResidualValueGridField
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class

Public NotInheritable Class SimulationResultField
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class

Public NotInheritable Class SimulationResultMessage
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class

Public NotInheritable Class StartDateDuoLoanField
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class

''' <summary>
''' TotalAmount carries no amount, only state. It is a different type from OfferTotalAmountField and
''' TotalChargeAmountField.
''' </summary>
Public NotInheritable Class TotalAmount
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class

Public NotInheritable Class TotalChargeAmountField
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class

''' <summary>
''' TradeInCar is separate from OfferTradeInCarField, although the two have equal fields.
''' </summary>
Public NotInheritable Class TradeInCar
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class

Public NotInheritable Class TradeInCarRefinancingField
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class

''' <summary>
''' VinNumber holds no vehicle number text, only state. It is separate from VinNumberField below.
''' </summary>
Public NotInheritable Class VinNumber
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class

''' <summary>
''' The last of the state types. Like every type in this file it has no constructor and no methods,
''' so all values come from direct assignment to its public fields.
''' </summary>
Public NotInheritable Class VinNumberField
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class
