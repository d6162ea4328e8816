''' <summary>
''' Pairs a status code and an error message with a list of DocumentInfo items.
''' </summary>
Public NotInheritable Class ItemGroup
    Public StatusCode As String
    Public Items As List(Of DocumentInfo)
    Public ErrorMessage As String
End Class
