''' <summary>
''' Per-field states for a loan simulation, carried in SimulationEnvelope as simulationLoanOutput.
''' Among its member types, SessionToken, RequestFlags, DurationField, DelayFieldState,
''' TotalChargeFieldState, RateFieldState, MakeFieldState, ModelFieldState, TradeInCarField,
''' ListPriceField and KilometerPerYearFieldState each hold the same four Boolean flags and an
''' Object error-message array.
''' </summary>
Public NotInheritable Class SimulationRequest
    Public token As SessionToken
    Public simulationResult As SimulationResultField
    Public creditUsage As RequestFlags
    Public creditType As CreditTypeField
    Public creditObject As CreditObjectField
    Public creditAmount As CreditAmountField
    Public duration As DurationField
    Public delay As DelayFieldState
    Public downPayment As DownPaymentField
    Public totalAmount As TotalChargeFieldState
    Public balloonAmount As InsuranceValidationState
    Public promo As StepStatus
    Public rate As RateFieldState
    Public brand As MakeFieldState
    Public model As ModelFieldState
    Public firstRegistrationDate As FirstRegistrationDateField
    Public cashDownPayment As CashDownPaymentField
    Public tradeInCar As TradeInCarField
    Public tradeInCarRefinancing As TradeInCarRefinancingField
    Public listPrice As ListPriceField
    Public listPriceWithOption As ListPriceWithOptionField
    Public residualValueGrid As ResidualValueGridField
    Public kilometerPerYear As KilometerPerYearFieldState
    Public description As DescriptionField
End Class
