''' <summary>
''' Carries every part of a financing request as a separate object reference, from token and credit
''' data through vehicle, trade-in and the simulation result. The class holds no logic, so each
''' field starts as Nothing and code that reads a field has to check for that first. Field types do
''' not follow field names; for example, duration is declared as ChildCareFieldState. Check the
''' declaration before relying on what a field holds.
''' </summary>
Public NotInheritable Class FinancingRequest
    Public token As TokenField
    Public creditUsage As YearFieldState
    Public creditType As CreditTypeValidation
    Public creditObject As CreditObject
    Public creditAmount As CreditAmount
    Public duration As ChildCareFieldState
    Public downPayment As CashDownPaymentFieldState
    Public totalAmount As TotalAmount
    Public balloonAmount As OfferFlags
    Public rate As OptionFieldState
    Public promo As ModelYearFieldState
    Public brand As TotalAmountFieldState
    Public model As ApprovalFlags
    Public firstRegistrationDate As FirstRegistrationDate
    Public cashDownPayment As TermFieldState
    Public tradeInCar As TradeInCar
    Public tradeInCarRefinancing As PartStatus
    Public listPrice As ListPriceValidation
    Public listPriceWithOption As PrefixFieldState
    Public residualValueGrid As ResidualValueGrid
    Public kilometerPerYear As KilometersPerYear
    Public licensePlateTradeinVehicle As LicensePlateTradeinValidation
    Public description As ContractFlags
    Public simulationResult As ListPriceWithOptionFieldState
End Class
