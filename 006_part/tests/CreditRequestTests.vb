Imports System.Diagnostics
Imports System.Net.Sockets
Imports Newtonsoft.Json.Linq

' Starts the credit-request stand-in (stubs/CreditRequests) on 127.0.0.1:5103 for the tests.
Public Class StandInFixture
    Implements IDisposable

    ''' <summary>
    ''' Repository root, found by climbing from the test output folder to the first folder holding
    ''' Security.sln; the service path and the sample path are built from it.
    ''' </summary>
    Public ReadOnly Root As String
    Private ReadOnly service As Process

    Public Sub New()
        Root = AppDomain.CurrentDomain.BaseDirectory
        ' BaseDirectory ends in a slash, so trimming it first makes GetDirectoryName go up one
        ' level (for example /r/bin/ becomes /r) instead of only dropping the slash.
        Do Until File.Exists(Path.Combine(Root, "Security.sln"))
            Root = Path.GetDirectoryName(Root.TrimEnd("/"c))
        Loop
        ' ApiClient appends to Logs\ beside the exe (a folder with MONO_IOMAP=all, as test.sh sets).
        Directory.CreateDirectory(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Logs"))
        ' The service starts from the root with the URL and client credentials that the tests
        ' later pass to the program.
        service = Process.Start(New ProcessStartInfo("dotnet",
            "stubs/CreditRequests/bin/Debug/net10.0/CreditRequests.dll --urls http://127.0.0.1:5103 --ClientId broker --ClientSecret s3cret") With {
            .WorkingDirectory = Root, .UseShellExecute = False, .RedirectStandardOutput = True})
        ' The loop polls the port up to 100 times, 100 ms apart, which is about 10 seconds; if the
        ' port never opens, the loop simply ends and the tests run anyway.
        For i = 1 To 100
            Try
                Using New TcpClient("127.0.0.1", 5103)
                End Using
                Exit For
            Catch ex As SocketException
                Threading.Thread.Sleep(100)
            End Try
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Kill is followed by WaitForExit, so the process has ended before Dispose returns.
        service.Kill()
        service.WaitForExit()
    End Sub
End Class

''' <summary>
''' Through IClassFixture, xUnit builds one fixture for the whole class, so the service starts once
''' for all of these tests.
''' </summary>
Public Class CreditRequestTests
    Implements IClassFixture(Of StandInFixture)

    Private ReadOnly sample As String

    Public Sub New(fixture As StandInFixture)
        sample = Path.Combine(fixture.Root, "006_part", "samples", "loan.json")
    End Sub

    ' Runs CreditRequest.exe as the README does; returns its exit code, output and error output.
    Private Shared Function Start(baseAddress As String, secret As String, document As String) As (Code As Integer, Out As String, Err As String)
        ' The parts are joined with single spaces and no quoting; client id, audience, grant type
        ' and connection URL are fixed, while base address, secret and document vary per test.
        Dim info As New ProcessStartInfo("mono", String.Join(" ", {
            Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "CreditRequest.exe"),
            baseAddress, "broker", secret, "credit-requests", "client_credentials", "http://127.0.0.1:5103", document})) With {
            .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True}
        Using p = Process.Start(info)
            ' Error output is read asynchronously while standard output is read to the end, so
            ' neither pipe can fill up and stall the child while the other is drained.
            Dim err = p.StandardError.ReadToEndAsync()
            Dim out = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return (p.ExitCode, out, err.Result)
        End Using
    End Function

    <Fact>
    Public Sub ACompleteDocumentIsAccepted()
        Dim run = Start("http://127.0.0.1:5103", "s3cret", sample)
        Dim result = JObject.Parse(run.Out)
        Assert.Equal("202", result("StatusCode").ToString())
        Assert.Equal(JTokenType.Null, result("_validationMessages").Type)
    End Sub

    <Fact>
    Public Sub WhatIsMissingComesBackAsValidationMessages()
        Dim document = JObject.Parse(File.ReadAllText(sample))
        ' Removing Parent deletes the whole property rather than setting its value to null, so the
        ' key is absent from the sent document.
        document("header")("requestId").Parent.Remove()
        document("vehicle")("licensePlate").Parent.Remove()
        Dim incomplete = Path.GetTempFileName()
        File.WriteAllText(incomplete, document.ToString())
        Dim result = JObject.Parse(Start("http://127.0.0.1:5103", "s3cret", incomplete).Out)
        File.Delete(incomplete)
        Assert.Equal("422", result("StatusCode").ToString())
        ' The array comparison is order-sensitive: the header message must come before the vehicle
        ' message.
        Assert.Equal({"header.requestId is missing", "vehicle.licensePlate or vehicle.vinNumber is missing"},
                     result("_validationMessages").ToObject(Of String()))
    End Sub

    <Fact>
    Public Sub AnAnswerWithoutErrorListKeepsItsStatus()
        ' Appending /v1 to the base address makes the service answer 404 without an error list;
        ' the status is passed through and no messages are made up.
        Dim result = JObject.Parse(Start("http://127.0.0.1:5103/v1", "s3cret", sample).Out)
        Assert.Equal("404", result("StatusCode").ToString())
        Assert.Equal(JTokenType.Null, result("_validationMessages").Type)
    End Sub

    <Fact>
    Public Sub ARefusedTokenStopsWithTheTokenError()
        ' With a wrong secret no JSON is printed; the program ends with a non-zero exit code and
        ' the token error on standard error.
        Dim run = Start("http://127.0.0.1:5103", "wrong", sample)
        Assert.NotEqual(0, run.Code)
        Assert.Contains("Error creating Evrora access token", run.Err)
    End Sub

    <Fact>
    Public Sub NoAnswerGivesTeC001WithTheTransportError()
        ' Nothing listens on port 5199, so the request fails in transport, and the exception text
        ' ends up as the first entry of _errorDetails.
        Dim result = JObject.Parse(Start("http://127.0.0.1:5199", "s3cret", sample).Out)
        Assert.Equal("TeC-001", result("StatusCode").ToString())
        Assert.Contains("Connection refused", result("_errorDetails")(0).ToString())
    End Sub
End Class
