Imports System.IO
Imports Newtonsoft.Json
Imports Kvk

' The caller's part: keep the register's API key in an INI file (hidden with SimpleCrypt) and read
' a company-register reply (a JSON file named on the command line) into Profile.Rootobject.
Module Example
    Sub Main(args As String())
        Dim ini As String = Path.GetFullPath("kvk.ini")
        util.WriteIni(ini, "Kvk", "ApiKey", util.SimpleCrypt("l7xx-secret"))
        Console.WriteLine("ApiKey from {0}: {1}", ini, util.SimpleCrypt(util.ReadINI(ini, "Kvk", "ApiKey", "")))
        Console.WriteLine("Timeout (not set): {0}", util.ReadINI(ini, "Kvk", "Timeout", "30"))
        If args.Length > 0 Then
            Dim profile As Profile.Rootobject = JsonConvert.DeserializeObject(Of Profile.Rootobject)(File.ReadAllText(args(0)))
            For Each item As Profile.Item In profile.data.items
                Console.WriteLine("{0} {1} ({2})", item.kvkNumber, item.tradeNames.businessName, item.addresses(0).city)
            Next
        End If
    End Sub
End Module
