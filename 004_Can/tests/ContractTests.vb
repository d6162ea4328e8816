Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports Can.Meltenex

''' <summary>
''' Checks that Newtonsoft keeps field names as declared when writing and matches them without
''' regard to case when reading.
''' </summary>
Public Class ContractTests
    <Fact>
    Public Sub ARequestSerialisesWithItsFieldNamesAsWritten()
        Dim request As New Request With {
            .label = "dealer",
            .externalReference = "REF-1",
            .data = New Data With {.Requestor = New Requestor With {.LastName = "Jansen"}}}
        ' A JObject lookup is case-sensitive, so finding "Requestor" and "LastName" proves the
        ' capitalised names were written as declared.
        Dim json As JObject = JObject.Parse(JsonConvert.SerializeObject(request))
        Assert.Equal("REF-1", json("externalReference").ToString())
        Assert.Equal("Jansen", json("data")("Requestor")("LastName").ToString())
    End Sub

    <Fact>
    Public Sub AReplyFillsTheResponseWhateverTheCaseOfItsNames()
        ' The reply uses a lower-case "errors", which still fills the capitalised Errors field.
        Dim response As Response = JsonConvert.DeserializeObject(Of Response)(
            "{""loanRequestId"":""L-9"",""status"":""received"",""statusCode"":""201"",""errors"":[""iban missing""]}")
        Assert.Equal("L-9", response.loanRequestId)
        Assert.Equal("201", response.statusCode)
        Assert.Equal({"iban missing"}, response.Errors)
    End Sub
End Class
