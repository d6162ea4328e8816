Imports System.Data.Odbc
Imports System.Diagnostics
Imports System.Net
Imports System.Net.Sockets
Imports Newtonsoft.Json.Linq

' Creates the database ixvobex behind the DSN of stubs/odbc (schema.sql, samples/dossier.sql,
' tests/dossiers.sql) and starts the lender stand-in (stubs/Ralvavik) on 127.0.0.1:5102.
Public Class StandInFixture
    Implements IDisposable

    ''' <summary>
    ''' Started in the constructor and killed in Dispose; xUnit builds the fixture once for every
    ''' test class that declares it through IClassFixture.
    ''' </summary>
    Private ReadOnly service As Process

    Public Sub New()
        ' Walks up from the test output folder until it reaches the folder holding Security.sln;
        ' each relative path below is resolved from there.
        Dim root = AppDomain.CurrentDomain.BaseDirectory
        Do Until File.Exists(Path.Combine(root, "Security.sln"))
            ' Trimming the trailing slash makes GetDirectoryName go up one level instead of only
            ' stripping the separator.
            root = Path.GetDirectoryName(root.TrimEnd("/"c))
        Loop
        ' The ODBC variables are set only when ODBCINI is absent, so a configuration already
        ' present in the environment takes precedence.
        If Environment.GetEnvironmentVariable("ODBCINI") Is Nothing Then
            Environment.SetEnvironmentVariable("ODBCSYSINI", Path.Combine(root, "stubs", "odbc"))
            Environment.SetEnvironmentVariable("ODBCINI", Path.Combine(root, "stubs", "odbc", "odbc.ini"))
        End If
        ' Dropping and recreating the database gives every fixture run the same starting rows.
        Psql(root, "-d postgres -c ""drop database if exists ixvobex"" -c ""create database ixvobex""")
        ' The files run in order (schema, then the sample dossier, then the test dossiers), and
        ' ON_ERROR_STOP makes the first failing statement end psql with a nonzero code.
        Psql(root, "-d ixvobex -f 002_IxvoBex/schema.sql -f 002_IxvoBex/samples/dossier.sql -f 002_IxvoBex/tests/dossiers.sql")
        ' The service is started with the same key and partner id that Received sends later;
        ' UseShellExecute must be False for output to be redirected.
        service = Process.Start(New ProcessStartInfo("dotnet",
            "stubs/Ralvavik/bin/Debug/net10.0/Ralvavik.dll --urls http://127.0.0.1:5102 --ApiKey key-5102 --BusinessPartnerId BP77") With {
            .WorkingDirectory = root, .UseShellExecute = False, .RedirectStandardOutput = True})
        ' Polls for up to 100 tries at 100 ms each, about ten seconds, until the port accepts a
        ' connection.
        For i = 1 To 100
            Try
                ' The connection is closed at once; only whether it could be opened matters.
                Using New TcpClient("127.0.0.1", 5102)
                End Using
                Exit For
            Catch ex As SocketException
                Threading.Thread.Sleep(100)
            End Try
        Next
    End Sub

    Private Shared Sub Psql(root As String, arguments As String)
        Using p = Process.Start(New ProcessStartInfo("psql", "-h 127.0.0.1 -U postgres -q -v ON_ERROR_STOP=1 " & arguments) With {
            .WorkingDirectory = root, .UseShellExecute = False, .RedirectStandardError = True})
            ' Standard error is read to the end before waiting, so a full pipe cannot leave psql
            ' blocked while this process waits for it.
            Dim err = p.StandardError.ReadToEnd()
            p.WaitForExit()
            If p.ExitCode <> 0 Then Throw New Exception("psql " & arguments & ": " & err)
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' WaitForExit after Kill makes sure the process has ended before the next fixture starts a
        ' service on the same port.
        service.Kill()
        service.WaitForExit()
    End Sub
End Class

''' <summary>
''' Each test works on its own dossier ids, except that two tests share dossier 47.
''' </summary>
Public Class AutoComTests
    Implements IClassFixture(Of StandInFixture)

    ''' <summary>
    ''' The fixture is taken only so that xUnit creates it first; it is not stored.
    ''' </summary>
    Public Sub New(fixture As StandInFixture)
    End Sub

    ''' <summary>
    ''' Each call builds a fresh AutoCom on the ixvobex DSN and requests product PL60 over 60
    ''' months, 15000 unless another amount is given.
    ''' </summary>
    Private Shared Function Send(polisId As Long, Optional leenBedrag As Decimal = 15000) As Response
        Dim autoCom As New AutoCom("ixvobex")
        autoCom.enableApi()
        Return autoCom.CreateAanvraag(polisId, New KredietAanvraagData With {.productCodeMij = "PL60", .leenBedrag = leenBedrag, .looptijd = 60})
    End Function

    Private Shared Function Scalar(sql As String, ParamArray values() As Object) As Object
        ' ODBC binds ? markers by position, so values are bound in argument order and the
        ' parameter name has no effect; for updates and deletes the result is ignored.
        Using connection As New OdbcConnection("DSN=ixvobex"), command As New OdbcCommand(sql, connection)
            connection.Open()
            For Each value In values
                command.Parameters.AddWithValue("value", value)
            Next
            Return command.ExecuteScalar()
        End Using
    End Function

    ' What the lender stand-in received for an application: {id, updates, remarks}.
    Private Shared Function Received(applicationId As String) As JObject
        ' Sends the same two headers the service was started with and returns the JSON it keeps
        ' for that application.
        Using client As New WebClient()
            client.Headers("apiKey") = "key-5102"
            client.Headers("businessPartnerId") = "BP77"
            Return JObject.Parse(client.DownloadString("http://127.0.0.1:5102/api/applications/" & applicationId))
        End Using
    End Function

    <Fact>
    Public Sub ANewApplicationIsPostedWithTheCustomersRemark()
        Dim result = Send(42)
        Assert.True(result.ResponseValid, result.ErrorMessage)
        ' The first traffic row (loopid 1) stores the 204 outcome as its status text.
        Assert.Equal("204 ok gestuurd", Scalar("select status_number from fdnverkeer where dossierid = ? and loopid = 1", 42))
        Dim applicationId = Scalar("select aanvraag_nr from fdnverkeer where dossierid = ? and loopid = 1", 42)
        ' The customer's remark reaches the service exactly once, with its prefix.
        Assert.Equal({"Opmerking klant: Wil de oude lening oversluiten"}, Received(applicationId)("remarks").ToObject(Of String()))
        Assert.Equal("Opmerking aangeboden aan Savenport", Scalar("select ruimte1 from dagboek where polis_id = ?", 42))
    End Sub

    <Fact>
    Public Sub ARefusalGivesTheLendersMessagesAndDropsTheFirstTrafficRow()
        Dim result = Send(43)
        Assert.False(result.ResponseValid)
        Assert.Equal("101", result.ErrorCode)
        ' The expected message lists each lender error's message and field, separated by spaces,
        ' with a trailing space.
        Assert.Equal("primaryApplicant.personalDetails.lastName is required primaryApplicant.personalDetails.lastName " &
                     "primaryApplicant.mainAddress.postalCode is required primaryApplicant.mainAddress.postalCode " &
                     "primaryApplicant.income is required primaryApplicant.income ", result.ErrorMessage)
        ' A refused first send leaves no traffic row for the dossier.
        Assert.Equal(0L, CLng(Scalar("select count(*) from fdnverkeer where dossierid = ?", 43)))
        ' A code missing from its look-up table stops the application before it is sent.
        Scalar("update relatie set burg_staat = '9' where relatie_id = ?", 4301)
        Assert.Equal("Eigenschap MBRECHT niet gevonden in Nornevia", Send(43).ErrorMessage)

        ' A later send that is refused keeps its traffic row, with status 1 and the lender's messages.
        Assert.True(Send(46).ResponseValid)
        Scalar("update relatie set achternaam = null, geboortedatum = null where polis_id = ?", 46)
        Scalar("delete from adres where relatie_id = ?", 4601)
        Scalar("delete from inkomen where relatie_id = ?", 4601)
        Dim later = Send(46)
        Assert.Equal("101", later.ErrorCode)
        Assert.Contains("primaryApplicant.personalDetails.dateOfBirth is required", later.ErrorMessage)
        ' The refused second send keeps its row as loopid 2, with status_kode 1 and the lender's
        ' message followed by " gestuurd", compared without regard to case.
        Assert.Equal("1|" & later.ErrorMessage & " gestuurd", Scalar("select status_kode || '|' || status_number from fdnverkeer where dossierid = ? and loopid = 2", 46), ignoreCase:=True)
    End Sub

    <Fact>
    Public Sub ASecondCallUpdatesTheApplicationWithoutAnotherRemark()
        Assert.True(Send(45).ResponseValid)
        Dim second = Send(45)
        Assert.True(second.ResponseValid, second.ErrorMessage)
        Dim applicationId = Scalar("select aanvraag_nr from fdnverkeer where dossierid = ? and loopid = 2", 45)
        ' Both sends share one application id, so the second send updates the application instead
        ' of creating a new one.
        Assert.Equal(applicationId, Scalar("select aanvraag_nr from fdnverkeer where dossierid = ? and loopid = 1", 45))
        Dim lender = Received(applicationId)
        Assert.Equal(1, CInt(lender("updates")))
        ' The service counts one update and still only one remark, so a remark is posted only when
        ' the application is created.
        Assert.Equal(1, lender("remarks").Count())
    End Sub

    <Fact>
    Public Sub TheProductsRulesStopTheApplicationWithCode100()
        Dim result = Send(44, 100000)
        Assert.Equal("100", result.ErrorCode)
        ' The rule messages are joined with CRLF; splitting them and dropping empty entries gives
        ' one element per rule, in order.
        Assert.Equal({
            "Geboortedatum is ongeldig, de leeftijd moet liggen tussen 18 en 75 jaar.",
            "Het bedrag 75000.00 voor het krediet is kleiner dan toegestaan volgens de eigenschappen van het Zendeno-product",
            " De aanvrager wordt 80 jaar binnen de looptijd van het krediet",
            "Rentevariabiliteit niet ingevuld",
            "Ingevoerde pensioengegevens zijn niet correct"}, result.ErrorMessage.Split({vbCrLf}, StringSplitOptions.RemoveEmptyEntries))
        ' Rules that stop the application leave no traffic row.
        Assert.Equal(0L, CLng(Scalar("select count(*) from fdnverkeer where dossierid = ?", 44)))
    End Sub

    <Fact>
    Public Sub ANotificationIsStoredForTheTrafficRowsApplication()
        Dim nornevia As New Nornevia("ixvobex", 47, True)
        Assert.True(nornevia.InsertNotification(9001, "Klant gebeld"))
        Assert.True(nornevia.InsertNotification(9001, "Terugbellen"))
        ' The notification takes its fdnverkeer_id from traffic row 9001.
        Assert.Equal(700123L, CLng(Scalar("select fdnverkeer_id from notificatie where polis_id = ? and opmerking = ?", 47, "Klant gebeld")))
        ' The count covers the whole notificatie table, not only dossier 47.
        Assert.Equal(3L, CLng(Scalar("select count(distinct notificatie_id) from notificatie")))
    End Sub

    <Fact>
    Public Sub AResponseIsNotedInItsOwnDossiersLog()
        ' The row for dossier 48 lets the test show that only the log row linked to traffic row
        ' 9001 changes.
        Scalar("insert into dagboek (log_id, polis_id, ruimte1) values (800, 47, 'Aanvraag'), (900000, 48, 'Ander dossier')")
        Scalar("update fdnverkeer set logid_nr = 800 where fdnverkeer_nr = ?", 9001)
        Assert.True(New Nornevia("ixvobex", 47, True).UpdateDossierLog(New FdnVerkeerData With {.fdnVerkeerId = 9001}, "Geweigerd gestuurd"))
        ' The stored text gains the log id, and the status is recorded as received.
        Assert.Equal("Aanvraag800 Geweigerd ontvangen", Scalar("select ruimte1 from dagboek where log_id = ?", 800))
    End Sub
End Class

Public Class IniReaderTests

    <Fact>
    Public Sub ValuesAreWrittenAndReadBackWithTheDefaultForAMissingKey()
        ' GetTempFileName creates an empty file, which the test writes to and deletes afterwards.
        Dim file = Path.GetTempFileName()
        Assert.True(IniReader.WriteIni(file, "Settings", "Omgeving", "Test"))
        Assert.Equal("Test", IniReader.ReadINI(file, "Settings", "Omgeving", ""))
        ' A key absent from the section returns the given default.
        Assert.Equal("Productie", IniReader.ReadINI(file, "Settings", "Onbekend", "Productie"))
        IO.File.Delete(file)
    End Sub

    <Fact>
    Public Sub SimpleCryptTwiceGivesTheTextBack()
        Dim hidden = IniReader.SimpleCrypt("Geheim1")
        Assert.NotEqual("Geheim1", hidden)
        ' A second call gives the original text back, so the same function hides and reveals.
        Assert.Equal("Geheim1", IniReader.SimpleCrypt(hidden))
    End Sub
End Class
