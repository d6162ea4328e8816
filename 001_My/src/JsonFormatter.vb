''' <summary>
''' Lays out JSON text indented.
''' </summary>
Friend NotInheritable Class JsonFormatter
    Public Shared Function Transform(text As String) As String
        Return Newtonsoft.Json.Linq.JToken.Parse(text).ToString(Newtonsoft.Json.Formatting.Indented)
    End Function
End Class
