Imports System.IO
Imports Newtonsoft.Json

Public Class UtilTests
    ''' <summary>
    ''' xUnit creates a new instance for each test, so every test gets its own file; the "N" format
    ''' gives 32 hex digits without hyphens.
    ''' </summary>
    Private ReadOnly iniFile As String = Path.Combine(Path.GetTempPath(), "kvk-" & Guid.NewGuid().ToString("N") & ".ini")

    <Fact>
    Public Sub WriteIniThenReadIniGivesTheValueBackAndReplacesIt()
        Assert.True(util.WriteIni(iniFile, "Kvk", "ApiKey", "first"))
        ' A second write to the same section and key replaces the first value.
        Assert.True(util.WriteIni(iniFile, "Kvk", "ApiKey", "second"))
        Assert.Equal("second", util.ReadINI(iniFile, "Kvk", "ApiKey", "none"))
        File.Delete(iniFile)
    End Sub

    <Fact>
    Public Sub ReadIniGivesTheDefaultForAMissingFileKeyOrBlankValue()
        ' The file does not exist yet, so the default comes back.
        Assert.Equal("none", util.ReadINI(iniFile, "Kvk", "ApiKey", "none"))
        File.WriteAllText(iniFile, "[Kvk]" & vbCrLf & "Blank=" & vbCrLf)
        Assert.Equal("none", util.ReadINI(iniFile, "Kvk", "Missing", "none"))
        ' A key that is present but blank also yields the default.
        Assert.Equal("none", util.ReadINI(iniFile, "Kvk", "Blank", "none"))
        File.Delete(iniFile)
    End Sub

    <Fact>
    Public Sub SimpleCryptShiftsByHalfTheCodeRangeAndBack()
        Dim hidden As String = util.SimpleCrypt("Ab1")
        ' Each character code moves by 128, e.g. 'A' (65) becomes 193, and a second call maps 193
        ' back to 65.
        Assert.Equal(Chr(65 + 128) & Chr(98 + 128) & Chr(49 + 128), hidden)
        Assert.Equal("Ab1", util.SimpleCrypt(hidden))
    End Sub

    <Fact>
    Public Sub ACompanyRegisterReplyFillsTheProfile()
        ' The reply holds one item; the test reads its number, its business name and the city of
        ' its first address.
        Dim reply As String = "{""apiVersion"":""1.0"",""data"":{""totalItems"":1,""items"":[{""kvkNumber"":""12345678"",""tradeNames"":{""businessName"":""Test BV""},""addresses"":[{""type"":""bezoekadres"",""city"":""Utrecht""}]}]}}"
        Dim profile As Profile.Rootobject = JsonConvert.DeserializeObject(Of Profile.Rootobject)(reply)
        Assert.Equal("12345678", profile.data.items(0).kvkNumber)
        Assert.Equal("Test BV", profile.data.items(0).tradeNames.businessName)
        Assert.Equal("Utrecht", profile.data.items(0).addresses(0).city)
    End Sub
End Class
