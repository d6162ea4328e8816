''' <summary>
''' Nine sealed classes each hold the same five public fields: four Boolean switches and an Object
''' array for error messages. They carry data only, with no methods or checks, so whatever code
''' fills or reads them decides what each switch means. A new instance starts with every Boolean
''' False and errorMessages Nothing, so a reader must test the array for Nothing before using it.
''' </summary>
Public NotInheritable Class EligibilityFlags
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class

''' <summary>
''' Same shape as every other flag class here; the fields are public and unchecked, so any caller
''' can set them in any combination, such as required True while usable is False.
''' </summary>
Public NotInheritable Class ApplicantFlags
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class

Public NotInheritable Class OfferFlags
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class

Public NotInheritable Class DocumentFlags
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class

Public NotInheritable Class PaymentFlags
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class

Public NotInheritable Class ContractFlags
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class

Public NotInheritable Class ReviewFlags
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class

Public NotInheritable Class ScoringFlags
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class

Public NotInheritable Class ApprovalFlags
    Public usable As Boolean
    Public required As Boolean
    Public editable As Boolean
    Public businessImpact As Boolean
    Public errorMessages As Object()
End Class
