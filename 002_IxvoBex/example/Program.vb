' The host's part: IxvoBexExample.exe <dsn> <polisId> <productCodeMij> <leenBedrag> <looptijd>
' sends the dossier's credit application and prints the Response as JSON.
Module Program
    Sub Main(args As String())
        Dim autoCom As New IxvoBex.AutoCom(args(0))
        autoCom.enableApi()
        Dim data As New IxvoBex.KredietAanvraagData With {.productCodeMij = args(2), .leenBedrag = CDec(args(3)), .looptijd = CInt(args(4))}
        Console.WriteLine(Newtonsoft.Json.JsonConvert.SerializeObject(autoCom.CreateAanvraag(CLng(args(1)), data)))
    End Sub
End Module
