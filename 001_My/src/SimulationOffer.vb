''' <summary>
''' Per-field states for a loan offer: token, simulation result, credit usage, type, object and
''' amount, duration, delay, down payment, total, balloon, promo, rate, brand, model, first
''' registration date, cash down payment, trade-in and its refinancing, list prices, residual value
''' grid, kilometers per year and description. Its 24 field names match SimulationRequest one for
''' one, while the member types all differ between the two classes.
''' </summary>
Public NotInheritable Class SimulationOffer
    Public token As TokenHolder
    Public simulationResult As OfferSimulationResultField
    Public creditUsage As CreditUsageFieldState
    Public creditType As ScoringFlags
    Public creditObject As CreditObjectFieldState
    Public creditAmount As CoApplicantValidationState
    Public duration As OfferDurationField
    Public delay As DelayTermFieldState
    Public downPayment As OfferDownPaymentField
    Public totalAmount As OfferTotalAmountField
    Public balloonAmount As ApplicantFlags
    Public promo As OfferPromoField
    Public rate As PanelStatus
    Public brand As BrandFieldState
    Public model As OfferModelField
    Public firstRegistrationDate As FinanceValidationState
    Public cashDownPayment As PaymentFlags
    Public tradeInCar As OfferTradeInCarField
    Public tradeInCarRefinancing As OfferTradeInCarRefinancingField
    Public listPrice As OfferListPriceField
    Public listPriceWithOption As OfferListPriceWithOptionField
    Public residualValueGrid As IdentityValidationState
    Public kilometerPerYear As KilometerFieldState
    Public description As OfferDescriptionField
End Class
