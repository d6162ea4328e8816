Imports Newtonsoft.Json
Imports Can.Meltenex

' The caller's part: fill a Request, send its JSON, read the service's reply into a Response.
Module Example
    Sub Main(args As String())
        Dim request As New Request With {.label = "dealer", .externalReference = "REF-1",
            .data = New Data With {.remarks = "first car", .Requestor = New Requestor With {.Initials = "J.", .LastName = "Jansen"}}}
        Console.WriteLine(JsonConvert.SerializeObject(request, Formatting.Indented))
        If args.Length > 0 Then
            Dim response As Response = JsonConvert.DeserializeObject(Of Response)(args(0))
            Console.WriteLine("loanRequestId {0}, status {1}, errors {2}", response.loanRequestId, response.status,
                              If(response.Errors Is Nothing, "none", String.Join("; ", response.Errors)))
        End If
    End Sub
End Module
