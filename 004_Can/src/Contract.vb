' Declares the field-only classes that make up a loan request and its reply, shaped for JSON
' serialization with Newtonsoft. Request is the root: its Data nests credit details, contact and
' address details, a main and an optional co-applicant, a company and a requestor. Each applicant
' carries lists of Income and Expens, and each Income points to detail objects for employment,
' self-employment, retirement, social security or other income. There is no logic here, so all
' checks and filling happen in the calling code.
Namespace Meltenex
   ''' <summary>
   ''' Company and Supplier use this class, while Mainaddress repeats the same fields plus a
   ''' since-date, so a change to one is not carried to the other.
   ''' </summary>
   Public Class Address
       Public zipcode As String
       Public houseNumber As Integer
       Public houseNumberAddition As String
       Public street As String
       Public city As String
       Public province As String
   End Class

   ''' <summary>
   ''' Serves as both mainApplicant and coApplicant; incomes and expenses start as Nothing, so code
   ''' must create each list before adding to it.
   ''' </summary>
   Public Class Applicant
       Public gender As String
       Public initials As String
       Public lastNamePrefix As String
       Public lastName As String
       ''' <summary>
       ''' Dates in this class are strings, so they are sent in whatever format the caller writes,
       ''' unlike Requestor.DateOfBirth.
       ''' </summary>
       Public dateOfBirth As String
       Public nationality As String
       Public dateLivingInNetherlands As String
       ''' <summary>
       ''' Boolean fields default to False, so with Newtonsoft's default settings an unset flag is
       ''' sent as false, not left out.
       ''' </summary>
       Public permanentResidencePermit As Boolean
       Public divorced As Boolean
       Public divorcedRecently As Boolean
       Public incomes As List(Of Income)
       Public expenses As List(Of Expens)
       Public pensionAccrual As String
       Public pensionAccrualAmount As Decimal
       Public studentLoanDebt As Boolean
       Public studentLoanDebtRepaying As Boolean
       Public studentLoanDebtAmount As Decimal
   End Class

   Public Class Collateral
       Public state As String
       Public carType As String
       Public taxPaymentType As String
       Public licensePlate As String
       Public chassisNumber As String
       Public carBrand As String
       Public carModel As String
       Public carModelType As String
       Public yearOfManufacture As Integer
       Public dateAdmission As String
       ''' <summary>
       ''' These fields have no As clause and are therefore Object; the serializer writes whatever
       ''' is assigned, so a Decimal 1250.5 becomes a number and a String becomes a quoted string.
       ''' </summary>
       Public purchaseAmountIncVat
       Public purchaseAmountExVat
       Public mileage As Integer
       Public deliveryDate As String
       Public supplier As Supplier
       Public imageUrl As String
   End Class

   Public Class Company
       Public Name As String
       Public address As Address
       Public CocNumber As String
       Public LegalForm As String
       ''' <summary>
       ''' Newtonsoft writes a DateTime in ISO 8601 form by default,
       ''' unlike the String dates elsewhere. An unset value is DateTime.MinValue.
       ''' </summary>
       Public DateFounded As DateTime
       Public Email As String
       Public PhoneNumber As String
       Public BankAccountNumber As String
       ''' <summary>
       ''' Website has no As clause, so it is Object, like the untyped purchase amounts.
       ''' </summary>
       Public Website
   End Class

   ''' <summary>
   ''' Listed under Employmentdetails.components, so one employment income can be split into several
   ''' typed amounts.
   ''' </summary>
   Public Class Component
       Public type As String
       Public amount As Decimal
       Public grossNet As String
   End Class

   Public Class Creditdetails
       Public productCode As String
       Public loanAmount As Decimal
       Public duration As Integer
       Public loanPurpose As String
       Public loanPurposeExplanation As String
       Public collateral As Collateral
       Public product As Product
       ''' <summary>
       ''' purchaseAmount is Object, unlike the Decimal amounts around it, so its JSON type depends
       ''' on what is assigned.
       ''' </summary>
       Public purchaseAmount
       Public depositAmount As Decimal
       Public tradeInAmount As Decimal
       Public redemptionAmount As Decimal
       Public balloonPaymentAmount As Decimal
   End Class

   ''' <summary>
   ''' Any part left as Nothing, such as coApplicant when there is none, is written as null under
   ''' Newtonsoft's default settings.
   ''' </summary>
   Public Class Data
       Public creditDetails As Creditdetails
       Public loanRequestDetails As Loanrequestdetails
       Public mainApplicant As Applicant
       Public coApplicant As Applicant
       Public remarks As String
       Public CommissionPercentageCode As String
       Public Company As Company
       Public Requestor As Requestor
   End Class

   Public Class Employmentdetails
       Public employmentType As String
       Public temporaryWorkerPhase As String
       Public civilServiceType As String
       Public components As List(Of Component)
   End Class

   ''' <summary>
   ''' Has no members, so an instance is written as an empty JSON object, and Nothing is written as
   ''' null.
   ''' </summary>
   Public Class Freefields
   End Class


   ''' <summary>
   ''' Only the detail objects that fit the income are meant to be filled; the rest stay Nothing.
   ''' </summary>
   Public Class Income
       Public type As String
       Public frequency As String
       Public startDate As String
       Public endDate As String
       Public organizationName As String
       Public employmentDetails As Employmentdetails
       Public selfEmploymentDetails As Selfemploymentdetails
       Public retirementDetails As Retirementdetails
       Public socialSecurityDetails As Socialsecuritydetails
       Public otherIncomeDetails As Otherincomedetails
   End Class

   Public Class Loanrequestdetails
       Public email As String
       Public phoneNumber As String
       Public maritalStatus As String
       Public childrenLivingIn As Boolean
       Public mainAddress As Mainaddress
       Public livingSituation As String
       Public iban As String
   End Class

   Public Class Mainaddress
       Public zipcode As String
       Public houseNumber As Integer
       Public houseNumberAddition As String
       Public street As String
       Public city As String
       Public province As String
       Public dateMainAddressSince As String
   End Class

   Public Class Otherincomedetails
       Public type As String
       Public incomeGross As Decimal
       Public incomeNet As Decimal
   End Class

   Public Class Product
       Public description As String
       ''' <summary>
       ''' unitPrice holds whole numbers only, so a value of 19.99 converted into it becomes 20.
       ''' </summary>
       Public unitPrice As Integer
       Public quantity As Integer
       Public imageUrl As String
   End Class

   ''' <summary>
   ''' This is the root object that gets serialized; label and externalReference sit beside the
   ''' nested data.
   ''' </summary>
   Public Class Request
       Public label As String
       Public externalReference As String
       Public data As Data
       Public freeFields As Freefields
   End Class

   Public Class Requestor
       Public Gender As String
       Public Initials As String
       ''' <summary>
       ''' LastNamePrefix is Object here, while Applicant.lastNamePrefix is a String.
       ''' </summary>
       Public LastNamePrefix
       Public LastName As String
       ''' <summary>
       ''' A DateTime, like Company.DateFounded, so it is written in ISO form rather than as a
       ''' caller-formatted string.
       ''' </summary>
       Public DateOfBirth As DateTime
   End Class

   ''' <summary>
   ''' This is the reply shape; statusCodeDescription and Errors stay Nothing when the reply does
   ''' not contain them.
   ''' </summary>
   Public Class Response
       Public loanRequestId As String
       Public status As String
       Public statusCode As String
       Public statusCodeDescription As List(Of String)
       Public Errors As List(Of String)
   End Class

   Public Class Retirementdetails
       Public retirementIncomeType As String
       Public incomeGross As Decimal
       Public incomeNet As Decimal
   End Class

   ''' <summary>
   ''' Keeps profit figures for the three preceding years as separate fields next to current gross
   ''' and net income.
   ''' </summary>
   Public Class Selfemploymentdetails
       Public legalForm As String
       Public incomeGross As Decimal
       Public incomeNet As Decimal
       Public profitYearMin1 As Decimal
       Public profitYearMin2 As Decimal
       Public profitYearMin3 As Decimal
       Public companyName As String
       Public cocNumber As String
   End Class

   Public Class Socialsecuritydetails
       Public type As String
       Public disabilityBenefitType As String
       Public incomeGross As Decimal
       Public incomeNet As Decimal
   End Class

   ''' <summary>
   ''' Describes the seller named in Collateral, with its own Address.
   ''' </summary>
   Public Class Supplier
       Public name As String
       Public cocNumber As String
       Public address As Address
       Public email As String
       Public phoneNumber As String
       Public bankAccountNumber As String
   End Class
End Namespace
