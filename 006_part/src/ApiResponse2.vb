''' <summary>
''' Outcome of one loan post: status, validation messages or error details.
''' </summary>
Public Class ApiResponse2
    Public ResponseBody As String
    Public StatusCode As String
    Public _errorDetails As List(Of String)
    Public _validationMessages As List(Of String)

    Public Sub New()

    End Sub
End Class
