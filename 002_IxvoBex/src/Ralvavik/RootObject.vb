' Data classes that Newtonsoft.Json turns into the JSON of a credit application request, and
' classes that an error response is read back into. ApplicationRequest is the root object. It
' holds credit details, a primary and an optional secondary applicant, a list of debt
' consolidations, and a shared block. Each applicant and the shared block carry their own income
' and expense lists. Each Income entry holds amount components and one detail object for each kind
' of income. ApiResponse holds a status code, an application id and a parsed error body.
Imports Newtonsoft.Json

Namespace Ralvavik
Public Class Contactdetails
    Public email As String
    Public mainPhoneNumber As String
End Class

Public Class Mainaddress
    Public street As String
    Public houseNumber As String
    Public houseNumberAddition As String
    Public postalCode As String
    Public city As String
End Class

Public Class Personaldetails
    Public gender As String
    Public initials As String
    Public firstName As String
    Public lastNamePrefix As String
    Public lastName As String
    Public dateOfBirth As String
    Public nationality As String
End Class

''' <summary>
''' Used by Component, Expense and Creditdetails.installmentAmount; it is an Integer, so it holds
''' whole units only and no currency.
''' </summary>
Public Class Amount
    Public amount As Integer
End Class

''' <summary>
''' type and frequency are free strings, and nothing here limits their values.
''' </summary>
Public Class Component
    Public type As String
    Public amount As Amount
    Public frequency As String
End Class

Public Class Fulltimeemploymentdetails
    Public startDate As String
    Public endDate As String
    Public institutionName As String
    Public occupation As String
End Class

Public Class Parttimeemploymentdetails
    Public startDate As String
    Public endDate As String
    Public institutionName As String
    Public occupation As String
End Class

Public Class PensionDetails
    Public startDate As String
    Public endDate As String
    Public institutionName As String
    Public occupation As String
End Class

Public Class BenefitsDetails
    Public startDate As String
    Public institutionName As String
End Class

Public Class IndependentDetails
    Public startDate As String
    Public institutionName As String
    Public legalBusinessForm As String
End Class

''' <summary>
''' Income has a slot for every kind of detail object, but nothing here ties the slot that is filled
''' to the value of type. Unset slots stay Nothing and are written as JSON null.
''' </summary>
Public Class Income
    Public type As String
    Public components As List(Of Component)
    Public fulltimeEmploymentDetails As Fulltimeemploymentdetails
    Public parttimeEmploymentDetails As Parttimeemploymentdetails
    Public pensionDetails As PensionDetails
    Public benefitsDetails As BenefitsDetails
    Public independentDetails As IndependentDetails
End Class

Public Class Expense
    Public type As String
    Public amount As Amount
    Public frequency As String
End Class

Public Class Primaryapplicant
    Public personalDetails As Personaldetails
    Public contactDetails As Contactdetails
    Public mainAddress As Mainaddress
    Public mainAddressSince As String
    Public hasChildren As Boolean
    Public maritalStatus As String
    Public income As List(Of Income)
    Public expenses As List(Of Expense)
End Class

''' <summary>
''' Unlike Primaryapplicant, this has no address, marital status or children fields.
''' </summary>
Public Class Secondaryapplicant
    Public personalDetails As Personaldetails
    Public contactDetails As Contactdetails
    Public income As List(Of Income)
    Public expenses As List(Of Expense)
End Class

''' <summary>
''' Holds the income and expenses the applicants share, plus car ownership. It is written under the
''' JSON key "shared" because of the attribute on ApplicationRequest._shared.
''' </summary>
Public Class _Shared
    Public ownCar As Boolean
    Public income As List(Of Income)
    Public expenses As List(Of Expense)
End Class

Public Class Totalloanamount
    Public amount As Integer
    Public currencyCode As String
End Class

Public Class Immediatecashamount
    Public amount As Integer
End Class

''' <summary>
''' A percentage stored as two integers rather than as one fractional number.
''' </summary>
Public Class Percentage
    Public value As Integer
    Public decimals As Integer
End Class

Public Class Creditdetails
    Public productId As String
    Public totalLoanAmount As Totalloanamount
    Public repaymentType As String
    ''' <summary>
    ''' Declared as Object, so Json.NET writes whatever runtime type is assigned, such as a number
    ''' or a string, and writes null when it is unset.
    ''' </summary>
    Public numberOfInstallments As Object
    Public repaymentPercentage As Percentage
    Public installmentAmount As Amount
    Public immediateCashAmount As Immediatecashamount
    Public iban As String
    Public spendingPurpose As String
    Public spendingPurposeDescription As String
End Class

''' <summary>
''' This amount is a String, unlike Amount.amount, so Json.NET writes it as a JSON string; the same
''' holds for the next two classes.
''' </summary>
Public Class Creditlimit
    Public amount As String
End Class

Public Class Monthlyinstallmentamount
    Public amount As String
End Class

Public Class Outstandingloanamount
    Public amount As String
End Class

Public Class Debtconsolidation
    Public financialInstitutionName As String
    Public contractNumber As String
    Public creditType As String
    Public creditLimit As Creditlimit
    Public monthlyInstallmentAmount As Monthlyinstallmentamount
    Public outstandingLoanAmount As Outstandingloanamount
End Class

Public Class ApplicationRequest
    Public creditDetails As Creditdetails
    Public primaryApplicant As Primaryapplicant
    Public secondaryApplicant As Secondaryapplicant
    Public debtConsolidations As List(Of Debtconsolidation)

    ''' <summary>
    ''' Shared is a Visual Basic keyword, so the field is named _shared. Without this attribute the
    ''' key would come out as "_shared" instead of "shared".
    ''' </summary>
    <JsonProperty("shared")> Public _shared As _Shared
End Class


''' <summary>
''' Deserialization target for an error body. It uses properties, while the look-alike types in
''' IxvoBex.errors use fields.
''' </summary>
Public Class RootobjectErros
    Public Property errorResponseId As String

    Public Property errors As List(Of _Error)
End Class

''' <summary>
''' Inside IxvoBex.Ralvavik, _Error means this type, not IxvoBex.errors._Error.
''' </summary>
Public Class _Error
    Public Property code As String

    Public Property message As String

    ''' <summary>
    ''' Stays Nothing when the error body has no such key.
    ''' </summary>
    Public Property involvedProperties As List(Of String)
End Class

''' <summary>
''' StatusCode is a String here, not a numeric code.
''' </summary>
Public Class ApiResponse
    Public StatusCode As String
    Public applicationId As String
    Public rootobjectErros As RootobjectErros
End Class

End Namespace
