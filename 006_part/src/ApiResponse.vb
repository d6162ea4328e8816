''' <summary>
''' A 4xx reply body; only type "validation_errors" has its messages read.
''' </summary>
Public Class ApiResponse
    Public type As String
    Public errors As List(Of ApiError)

    Public Class ApiError
        Public message As String
    End Class
End Class
