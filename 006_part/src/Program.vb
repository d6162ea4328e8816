Imports System.IO
Imports Newtonsoft.Json

Module Program
    ' CreditRequest.exe base_address client_id client_secret audience grant_type connectionUrl document.json
    Sub Main(args As String())
        ' Arguments are read by position in the usage-line order, and too few arguments throw
        ' IndexOutOfRangeException.
        Dim client As New ApiClient(args(0), args(1), args(2), args(3), args(4), args(5))
        Dim document = JsonConvert.DeserializeObject(Of LoanDocument)(File.ReadAllText(args(6)))
        ' The whole reply object is serialized, so its public members become the keys of the
        ' printed JSON.
        Console.WriteLine(JsonConvert.SerializeObject(client.SendAuthorizedPost(document), Formatting.Indented))
    End Sub
End Module
