''' <summary>
''' evroraLoanId is Object, so any JSON value type can be assigned.
''' </summary>
Public Class LoanEnvelope
    Public requestDate As String
    Public requestType As String
    Public brokerId As String
    Public requestId As String
    Public evroraLoanId As Object
    Public channel As String
    Public evroraLoanPhase As String

End Class
