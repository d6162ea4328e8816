''' <summary>
''' A vehicle record: identification, current and expected yearly mileage, dealer, and deal amounts
''' such as purchase price, down payment, trade-in, rebate and option and accessory values; the
''' delivery date is a string.
''' </summary>
Public Class VehicleDetails
    Public licensePlate As String
    Public vinNumber As String
    Public mileage As Integer
    Public expectedYearlyMileage As Integer
    Public brand As String
    Public type As String
    Public carDealerId As String
    Public purchasePrice As Decimal
    Public downPayment As Decimal
    Public tradeInAmount As Decimal
    Public bpmAmount As Decimal
    Public tradeAmountExVat As Decimal
    Public bulletAmount As Decimal
    Public dateOfDelivery As String
    Public value As Decimal
    Public optionsValue As Decimal
    Public accessoriesValue As Decimal
    Public rebate As Decimal

End Class
