Imports System.Configuration

''' <summary>
''' With the digits stand-in of StringResolver, the paths and field names are the numbers' digits.
''' Calls that need no token reach the lender and then stop on the hidden debug settings key.
''' </summary>
Public Class LoanApiClientTests
    ''' <summary>
    ''' The listener answers 200 with an empty body; the asserts below then show what the upload
    ''' sent before the settings lookup stopped the call.
    ''' </summary>
    <Fact>
    Public Sub UploadDocumentPostsTheFileThenStopsOnTheDebugKey()
        Using lender As New LocalListener(200, String.Empty)
            Dim client As New LoanApiClient(lender.Url, "secret", "broker", lender.Url)
            Dim document As New FileUpload With {.FileName = "42", .OfferNumber = 777, .UserName = "broker", .Path = "p", .FilePath = "scan.pdf", .Content = Text.Encoding.ASCII.GetBytes("PDF-BYTES")}

            Dim stop_ = Assert.Throws(Of SettingsPropertyNotFoundException)(Sub() client.UploadDocument(document))

            ' Method, RawUrl and Body are set on the listener's task, so each test waits for it
            ' before reading them.
            lender.WaitServed()
            Assert.Equal("309498006", stop_.Message)
            Assert.Equal("POST /309513378", lender.Method & " " & lender.RawUrl)
            ' The multipart body is matched as text: a form part with the resolved name, the offer
            ' number 777, the file name scan.pdf and the raw bytes.
            Assert.Contains("name=""309513333""", lender.Body)
            Assert.Contains("777", lender.Body)
            Assert.Contains("filename=""scan.pdf""", lender.Body)
            Assert.Contains("PDF-BYTES", lender.Body)
        End Using
    End Sub

    <Fact>
    Public Sub LookupOfferPutsTheThreeValuesInThePathThenStopsOnTheDebugKey()
        Using lender As New LocalListener(200, "{""requests"":[{""evidences"":[]}]}")
            Dim client As New LoanApiClient(lender.Url, "secret", "broker", lender.Url)
            Dim lookup As New OfferLookup With {.emailaddress = "a@b.test", .birthdate = "01-02-1980", .offerNumber = 777}

            Dim stop_ = Assert.Throws(Of SettingsPropertyNotFoundException)(Sub() client.LookupOffer(lookup))

            lender.WaitServed()
            Assert.Equal("309498006", stop_.Message)
            ' The expected path is a resolved piece, the email, a second resolved piece, the
            ' birthdate, that same piece again and the offer number, with the @ left unescaped.
            Assert.Equal("GET /309513428a@b.test30951338601-02-1980309513386777", lender.Method & " " & lender.RawUrl)
        End Using
    End Sub

    <Fact>
    Public Sub RefusedTokenRequestThrowsBeforeTheStatusRequest()
        Using signIn As New LocalListener(401, "no")
            Dim client As New LoanApiClient(signIn.Url, "secret", "broker", signIn.Url)

            ' A 401 from the sign-in listener comes back as a plain Exception, and the one request
            ' the listener saw was the POST to the resolved token path.
            Dim refused = Assert.Throws(Of Exception)(Sub() client.RequestStatus(New StatusQuery With {.key = "bank-key"}))

            signIn.WaitServed()
            Assert.Equal("309512777", refused.Message)
            Assert.Equal("POST /309512885", signIn.Method & " " & signIn.RawUrl)
            ' The form body is the secret and the user name, each set between resolved pieces.
            Assert.Equal("309512847secret309512828broker309512805", signIn.Body)
        End Using
    End Sub
End Class
