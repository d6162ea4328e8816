''' <summary>
''' Status reply of an application; statusCode and errorMessage are set by RequestStatus.
''' </summary>
Public NotInheritable Class ApiResult
    Public statusCode As String
    Public errorMessage As String
    Public status As String
    Public offerNumber As String
End Class
