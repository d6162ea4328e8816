''' <summary>
''' Declares sealed classes that each carry the same five public fields: four Boolean flags and an
''' errorMessages array. None inherits from a base class or implements an interface, so an instance
''' of one cannot be assigned to a field typed as another. A change to the shape has to be repeated
''' in every class to keep them alike.
''' </summary>
Public NotInheritable Class FieldValidationState
    ''' <summary>
    ''' Booleans default to False, so a newly created state reads as not usable, not required, not
    ''' editable and without business impact until each flag is set.
    ''' </summary>
    Public usable As Boolean
    ''' <summary>
    ''' Nothing here ties required to usable or editable, so any combination of the four flags can
    ''' be stored, such as required while not usable.
    ''' </summary>
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    ''' <summary>
    ''' Typed Object(), so elements can be of any type and need a conversion before use as text; it
    ''' is Nothing rather than an empty array until assigned, so guard before reading Length or
    ''' looping.
    ''' </summary>
    Public errorMessages As Object()
End Class

''' <summary>
''' Declared type of FinancingRequest.creditType; its fields match FieldValidationState, but the two
''' types cannot be swapped for each other.
''' </summary>
Public NotInheritable Class CreditTypeValidation
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class

Public NotInheritable Class ApplicantValidationState
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class

Public NotInheritable Class CoApplicantValidationState
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class

''' <summary>
''' Declared type of FinancingRequest.listPrice, with the same five fields and defaults as every
''' class in this file.
''' </summary>
Public NotInheritable Class ListPriceValidation
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class

Public NotInheritable Class VehicleValidationState
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class

Public NotInheritable Class FinanceValidationState
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class

Public NotInheritable Class ContactValidationState
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class

''' <summary>
''' Declared type of FinancingRequest.licensePlateTradeinVehicle; the field name and the type name
''' differ, so search by type when tracing it.
''' </summary>
Public NotInheritable Class LicensePlateTradeinValidation
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class

Public NotInheritable Class DownPaymentValidationState
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class

Public NotInheritable Class OfferValidationState
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class

Public NotInheritable Class SignatureValidationState
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class

Public NotInheritable Class IdentityValidationState
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class

Public NotInheritable Class ResidualValidationState
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class

Public NotInheritable Class MileageValidationState
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class

Public NotInheritable Class InsuranceValidationState
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class

Public NotInheritable Class TermValidationState
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class

Public NotInheritable Class RateValidationState
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class

Public NotInheritable Class VehicleDetailsValidationState
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class

Public NotInheritable Class PersonalDataValidationState
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class

Public NotInheritable Class IncomeValidationState
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class

''' <summary>
''' Last class in the family; like the others it holds data only, and no code in this file fills
''' errorMessages or sets the flags.
''' </summary>
Public NotInheritable Class ExpenseValidationState
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class
