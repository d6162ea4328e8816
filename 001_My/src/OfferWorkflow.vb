' Run takes the command-line text, splits it into an action code and a mortgage id, loads API
' credentials for that id, then runs one of five branches chosen by the action code. The branches
' simulate and validate a loan, poll a request status, look up offer evidences, upload documents,
' or download documents. Each branch builds a LoanApiClient from settings and the loaded
' credentials, writes results back through the shared DebtorDataAccess field, and reports by
' starting an external process through LaunchNotifier or LaunchAlert. Exceptions are appended to a
' dated log file, and the data connection is closed once the Select ends.
Imports System.IO

Module OfferWorkflow
#Region " Variables & Properties "

    ''' <summary>
    ''' One instance serves the whole module, so every branch shares its connection, and Run closes
    ''' it at the end.
    ''' </summary>
    Private sqlControl As New DebtorDataAccess()
    ''' <summary>
    ''' Built once, when the module is first touched, so a run that crosses midnight keeps writing
    ''' to the file named for the earlier day.
    ''' </summary>
    Private logFile As String = String.Format(AppDomain.CurrentDomain.BaseDirectory & StringResolver.Resolve(309513979), DateTime.Today.ToString(StringResolver.Resolve(309513956)))
    Private WithEvents newTimer As New System.Timers.Timer

#End Region

#Region " MAIN "

    ''' <summary>
    ''' Clipboard.Clear below needs the calling thread to be in a single-threaded apartment and
    ''' throws ThreadStateException otherwise.
    ''' </summary>
    <STAThread>
    Public Sub Run()
        Dim password As String
        Dim username As String
        ' Command() returns everything after the program name as one string, so the action code
        ' and id arrive together and are split below.
        Dim cmdArgs As String = Command()
        Dim apiBaseUrl As String = My.Settings.ApiBaseUrl

        ' With no arguments, only one exact machine and user pair gets a built-in argument string;
        ' any other caller sees a notice, and End stops the process at once, before the log is
        ' written or the connection closed.
        If cmdArgs.Length = 0 Then
            If Environment.MachineName = StringResolver.Resolve(309499939) And Environment.UserName = StringResolver.Resolve(309499917) Then
                cmdArgs = StringResolver.Resolve(309500413)
            Else
                LaunchNotifier(StringResolver.Resolve(309515902), StringResolver.Resolve(309500400))
                End
            End If
        End If
        System.Windows.Forms.Clipboard.Clear()

        ' The argument line is framed by two identical banner lines, so each run's start stands
        ' out in the shared daily log.
        File.AppendAllText(logFile, DateTime.Now.ToString & StringResolver.Resolve(309500368))
        File.AppendAllText(logFile, DateTime.Now.ToString & StringResolver.Resolve(309500318) & cmdArgs & StringResolver.Resolve(309513740))
        File.AppendAllText(logFile, DateTime.Now.ToString & StringResolver.Resolve(309500368))

        ' Element 0 is the action code and element 1 the mortgage id. Text with no separator makes
        ' recordDetails(1) throw IndexOutOfRangeException, and a non-numeric id makes CLng throw
        ' InvalidCastException; both happen outside any Try, so Run ends there.
        Dim recordDetails As String() = Split(cmdArgs, StringResolver.Resolve(309510209))
        Dim mortgageId As Long = CLng(recordDetails(1))

        Try
            ' Credentials are looked up per mortgage id, and every branch below passes them to its
            ' LoanApiClient.
            Dim profile As ApiSettings = sqlControl.LoadProfileLookup(mortgageId)

            password = profile.Password
            username = profile.UserName

            ' The log gets eight asterisks in place of the password, so its length and content
            ' never reach the file.
            File.AppendAllText(logFile, DateTime.Now.ToString & StringResolver.Resolve(309500308) & New String("*"c, 8) & StringResolver.Resolve(309513740))
            File.AppendAllText(logFile, DateTime.Now.ToString & StringResolver.Resolve(309500287) & username & StringResolver.Resolve(309513740))
        Catch ex As Exception
            ' A failed credential load is logged twice, once as a short line with id and message
            ' and once with the full text from GetExceptionText, then the message is shown.
            File.AppendAllText(logFile, DateTime.Now.ToString & StringResolver.Resolve(309500265) & mortgageId.ToString & StringResolver.Resolve(309500207) & ex.Message & StringResolver.Resolve(309513740))
            File.AppendAllText(logFile, DateTime.Now.ToString & StringResolver.Resolve(309500197) & GetExceptionText(ex) & StringResolver.Resolve(309513740))
            LaunchNotifier(StringResolver.Resolve(309500173), ex.Message)

            ' Blanking the action code is the only step taken before falling into the Select, and
            ' password and username stay unassigned.
            recordDetails(0) = String.Empty
        End Try

        ' Read once and passed to every File_SerializeJson call, so all JSON dumps in this run use
        ' the same output choice.
        Dim saveJsonFiles As String = sqlControl.GetFieldText(StringResolver.Resolve(309500165), StringResolver.Resolve(309499630), StringResolver.Resolve(309510295))

        Select Case recordDetails(0)
            Case StringResolver.Resolve(309499618)
                LaunchNotifier(StringResolver.Resolve(309499586), StringResolver.Resolve(309499578))
                ' The stored assignee is cleared before any API call, so a key from an earlier
                ' attempt does not outlive a failed one.
                sqlControl.SaveAssignee(mortgageId, String.Empty)

                Try
                    Dim apiClient As New LoanApiClient(apiBaseUrl, password, username, apiBaseUrl)
                    Dim simulationData As LoanSimulationData = sqlControl.LoadSimulationData(mortgageId, username)
                    ' The request is written to disk before the call, so the dump exists even when
                    ' SimulateLoan throws.
                    File_SerializeJson(simulationData, StringResolver.Resolve(309499540) & mortgageId.ToString, saveJsonFiles)

                    Dim simulationResult As SimulationLoanResponse = apiClient.SimulateLoan(simulationData)

                    ' A valid simulation goes on to a second API call; creditUsage then selects
                    ' either the debtor path (LoadDebtorCase and ValidateLoan) or the company path
                    ' (LoadCompanyCase and ValidateSimulation).
                    If simulationResult.valid Then
                        If simulationData.creditUsage = StringResolver.Resolve(309511336) Then
                            Dim debtorData As DebtorCase = sqlControl.LoadDebtorCase(mortgageId, username)
                            ' The case sent for validation carries both the original simulation
                            ' input and the result that the API returned for it.
                            debtorData.simulationLoanRequest = New SimulationLoanRequest
                            debtorData.simulationLoanRequest.SimulationLoanData = simulationData
                            debtorData.simulationLoanResult = simulationResult.simulationLoanResult
                            File_SerializeJson(debtorData, StringResolver.Resolve(309499529) & mortgageId.ToString, saveJsonFiles)

                            Dim loanResult As LoanResponse = apiClient.ValidateLoan(debtorData)

                            If loanResult.valid Then
                                ' The returned key is stored as the assignee and the status set to
                                ' 7; every failure in this branch, including a thrown exception,
                                ' sets 9 instead.
                                sqlControl.SaveAssignee(mortgageId, loanResult.key)
                                sqlControl.SetStatusCode(mortgageId, 7)

                                ' The refresh target depends only on which user the credentials
                                ' belong to.
                                If username = StringResolver.Resolve(309510595) Then
                                    sqlControl.TriggerRemoteRefresh(StringResolver.Resolve(309499519))
                                Else
                                    sqlControl.TriggerRemoteRefresh(StringResolver.Resolve(309499504))
                                End If

                                LaunchNotifier(StringResolver.Resolve(309499586), StringResolver.Resolve(309499492))
                            Else
                                sqlControl.SetStatusCode(mortgageId, 9)
                                LaunchNotifier(StringResolver.Resolve(309500173), StringResolver.Resolve(309499436))
                            End If
                        Else
                            Dim companyData As CompanyCase = sqlControl.LoadCompanyCase(mortgageId, username)
                            companyData.simulationLoanRequest = New SimulationLoanReply
                            companyData.simulationLoanRequest.SimulationLoanData = simulationData
                            companyData.simulationLoanResult = simulationResult.simulationLoanResult
                            File_SerializeJson(companyData, StringResolver.Resolve(309499883) & mortgageId.ToString, saveJsonFiles)

                            Dim validation As ValidationResult = apiClient.ValidateSimulation(companyData)

                            If validation.valid Then
                                ' CStr is needed because this result's key is not typed as a
                                ' String, unlike the debtor path's.
                                sqlControl.SaveAssignee(mortgageId, CStr(validation.key))
                                sqlControl.SetStatusCode(mortgageId, 7)

                                If username = StringResolver.Resolve(309510595) Then
                                    sqlControl.TriggerRemoteRefresh(StringResolver.Resolve(309499873))
                                Else
                                    sqlControl.TriggerRemoteRefresh(StringResolver.Resolve(309499858))
                                End If

                                LaunchNotifier(StringResolver.Resolve(309499586), StringResolver.Resolve(309499492))
                            Else
                                sqlControl.SetStatusCode(mortgageId, 9)
                                LaunchNotifier(StringResolver.Resolve(309500173), StringResolver.Resolve(309499436))
                            End If
                        End If
                    Else
                        sqlControl.SetStatusCode(mortgageId, 9)
                        LaunchNotifier(StringResolver.Resolve(309500173), StringResolver.Resolve(309499846))
                    End If
                Catch ex As Exception
                    ' This Catch covers any exception from the client or data calls in the branch,
                    ' and it still sets status 9.
                    File.AppendAllText(logFile, DateTime.Now.ToString & StringResolver.Resolve(309499781) & mortgageId.ToString & StringResolver.Resolve(309500207) & ex.Message & StringResolver.Resolve(309513740))
                    File.AppendAllText(logFile, DateTime.Now.ToString & StringResolver.Resolve(309500197) & GetExceptionText(ex) & StringResolver.Resolve(309513740))
                    sqlControl.SetStatusCode(mortgageId, 9)
                    ' An exception whose message contains one particular text goes to LaunchAlert,
                    ' a different executable; any other goes to LaunchNotifier.
                    If ex.Message.Contains(StringResolver.Resolve(309513204)) Then
                        LaunchAlert(StringResolver.Resolve(309499744), ex.Message)
                    Else
                        LaunchNotifier(StringResolver.Resolve(309500173), ex.Message)
                    End If
                End Try
            Case StringResolver.Resolve(309514372)
                Try
                    Dim apiClient As New LoanApiClient(apiBaseUrl, password, username, apiBaseUrl)
                    ' The key to poll comes from GetCaseComment; when it is Nothing or empty the
                    ' branch only shows a notice and makes no API call.
                    Dim bankKey As String = sqlControl.GetCaseComment(mortgageId)

                    If bankKey IsNot Nothing AndAlso bankKey.Length > 0 Then
                        Dim query As New StatusQuery
                        query.key = bankKey
                        Dim statusResult As ApiResult

                        ' Allows at most two status requests. Trace: if the first reply carries
                        ' the compared code, the thread sleeps 5 s and the counter drops to 1; if
                        ' the second reply carries it too, it sleeps 5 s again and the counter
                        ' reaches 0, so the loop ends after about 10 s.
                        Dim requestsLeft As Integer = 2

                        Do
                            statusResult = apiClient.RequestStatus(query)

                            If statusResult.statusCode = StringResolver.Resolve(309513438) Then Threading.Thread.Sleep(5000)

                            requestsLeft -= 1
                        Loop Until requestsLeft = 0 Or statusResult.statusCode <> StringResolver.Resolve(309513438)

                        ' Only this status code leads to storing; any other code, including one
                        ' still equal to the polled value, gives the general notice.
                        If statusResult.statusCode = StringResolver.Resolve(309513731) Then
                            sqlControl.UpdateStatus(mortgageId, statusResult)

                            ' Whether offerNumber is present selects the message format; the shown
                            ' notice and the text saved through SaveAssignedUser share the same
                            ' status and number parts.
                            If statusResult.offerNumber IsNot Nothing Then
                                LaunchNotifier(StringResolver.Resolve(309499586), StringResolver.Resolve(309499700) & statusResult.status & StringResolver.Resolve(309499683) & statusResult.offerNumber)
                                sqlControl.SaveAssignedUser(mortgageId, StringResolver.Resolve(309499659) & statusResult.status & StringResolver.Resolve(309499683) & statusResult.offerNumber)
                            Else
                                LaunchNotifier(StringResolver.Resolve(309499586), StringResolver.Resolve(309499117) & statusResult.status & StringResolver.Resolve(309499102))
                                sqlControl.SaveAssignedUser(mortgageId, StringResolver.Resolve(309499659) & statusResult.status & StringResolver.Resolve(309499102))
                            End If
                        Else
                            LaunchNotifier(StringResolver.Resolve(309500173), StringResolver.Resolve(309499074))
                        End If
                    Else
                        LaunchNotifier(StringResolver.Resolve(309500173), StringResolver.Resolve(309499025))
                    End If
                Catch ex As Exception
                    File.AppendAllText(logFile, DateTime.Now.ToString & StringResolver.Resolve(309499781) & mortgageId.ToString & StringResolver.Resolve(309500207) & ex.Message & StringResolver.Resolve(309513740))
                    File.AppendAllText(logFile, DateTime.Now.ToString & StringResolver.Resolve(309500197) & GetExceptionText(ex) & StringResolver.Resolve(309513740))
                    LaunchNotifier(StringResolver.Resolve(309500173), ex.Message)
                End Try
            Case StringResolver.Resolve(309499610)
                Try
                    Dim apiClient As New LoanApiClient(apiBaseUrl, password, username, apiBaseUrl)
                    ' LoadOfferContact may return Nothing, and the check below handles that case.
                    Dim offerContact As OfferLookup = sqlControl.LoadOfferContact(mortgageId)

                    ' The lookup needs an email, a birthdate and a positive offer number. A missing
                    ' offer or a zero offer number gets its own notice, while any other gap,
                    ' including a negative number, gets the general one.
                    If offerContact IsNot Nothing AndAlso offerContact.emailaddress IsNot Nothing AndAlso offerContact.birthdate IsNot Nothing AndAlso offerContact.offerNumber > 0L Then
                        Dim evidences As EvidenceBatch = apiClient.LookupOffer(offerContact)

                        ' Evidences are synced only for this result code; any other code gives a
                        ' notice and leaves stored data as it is.
                        If evidences.ResultCode = StringResolver.Resolve(309513731) Then
                            sqlControl.SyncEvidences(mortgageId, evidences)
                        Else
                            LaunchNotifier(StringResolver.Resolve(309500173), StringResolver.Resolve(309498940))
                        End If
                    ElseIf offerContact Is Nothing OrElse offerContact.offerNumber = 0L Then
                        LaunchNotifier(StringResolver.Resolve(309500173), StringResolver.Resolve(309498905))
                    Else
                        LaunchNotifier(StringResolver.Resolve(309500173), StringResolver.Resolve(309499344))
                    End If
                Catch ex As Exception
                    File.AppendAllText(logFile, DateTime.Now.ToString & StringResolver.Resolve(309499781) & mortgageId.ToString & StringResolver.Resolve(309500207) & ex.Message & StringResolver.Resolve(309513740))
                    File.AppendAllText(logFile, DateTime.Now.ToString & StringResolver.Resolve(309500197) & GetExceptionText(ex) & StringResolver.Resolve(309513740))
                    LaunchNotifier(StringResolver.Resolve(309500173), ex.Message)
                End Try
            Case StringResolver.Resolve(309499602)
                Try
                    ' Uploads go to the upload URL setting, while apiBaseUrl is still passed as
                    ' the last constructor argument, as in the other branches.
                    Dim apiClient As New LoanApiClient(My.Settings.ApiUploadUrl, password, username, apiBaseUrl)

                    Dim responseStatus As String
                    Dim documents As List(Of FileUpload)
                    Dim documentErrors As String = String.Empty

                    documents = sqlControl.LoadDocuments(mortgageId, username)

                    ' Each document is handled on its own, and a failed document does not stop the
                    ' loop. A document gets status 70 only when the upload reply and then the
                    ' SubmitOfferDecision reply both match; any failure gives 200 and adds a line
                    ' of path and reply to documentErrors.
                    For Each document As FileUpload In documents
                        Dim statusCode As Integer

                        responseStatus = apiClient.UploadDocument(document)

                        If responseStatus = StringResolver.Resolve(309499231) Then
                            responseStatus = apiClient.SubmitOfferDecision(document)

                            If responseStatus = StringResolver.Resolve(309513731) Then
                                statusCode = 70
                            Else
                                statusCode = 200
                                documentErrors &= document.FilePath & StringResolver.Resolve(309498534) & responseStatus & StringResolver.Resolve(309513740)
                            End If
                        Else
                            statusCode = 200
                            documentErrors &= document.FilePath & StringResolver.Resolve(309498534) & responseStatus & StringResolver.Resolve(309513740)
                        End If

                        ' The status is written for every document, whatever the outcome. An
                        ' exception leaves the documents after it without a status update.
                        sqlControl.UpdateDocumentStatus(document, statusCode)
                    Next

                    ' An empty document list also reaches the all-clear notice, since no errors
                    ' were gathered.
                    If documentErrors.Length = 0 Then
                        LaunchNotifier(StringResolver.Resolve(309499586), StringResolver.Resolve(309499221))
                    Else
                        ' The collected error lines are saved with a prefix, so the failures stay
                        ' on record once the notice closes.
                        sqlControl.SaveAssignedUser(mortgageId, StringResolver.Resolve(309499197) & documentErrors)
                        LaunchNotifier(StringResolver.Resolve(309515902), StringResolver.Resolve(309499174))
                    End If
                Catch ex As Exception
                    File.AppendAllText(logFile, DateTime.Now.ToString & StringResolver.Resolve(309499781) & mortgageId.ToString & StringResolver.Resolve(309500207) & ex.Message & StringResolver.Resolve(309513740))
                    File.AppendAllText(logFile, DateTime.Now.ToString & StringResolver.Resolve(309500197) & GetExceptionText(ex) & StringResolver.Resolve(309513740))
                    LaunchNotifier(StringResolver.Resolve(309500173), ex.Message)
                End Try
            Case StringResolver.Resolve(309499594)
                Try
                    ' Downloading runs only when this stored field has the compared value;
                    ' otherwise a notice is shown and no API call is made.
                    If sqlControl.GetFieldText(StringResolver.Resolve(309524717), StringResolver.Resolve(309498600), StringResolver.Resolve(309511336)) = StringResolver.Resolve(309510295) Then
                        Dim apiClient As New LoanApiClient(apiBaseUrl, password, username, apiBaseUrl)
                        Dim offerContact As OfferLookup = sqlControl.LoadOfferContact(mortgageId)
                        ' offerContact is not checked here, so a Nothing result throws
                        ' NullReferenceException, which the Catch below logs and shows.
                        Dim apiDocuments As ItemGroup = apiClient.GetItemList(offerContact.offerNumber.ToString())

                        If apiDocuments.StatusCode = StringResolver.Resolve(309513731) Then
                            If apiDocuments.Items.Count > 0 Then
                                ' The first entry returned by GetPhoneNumbers is used as the
                                ' target folder for every downloaded file.
                                Dim defaultLocation As String = sqlControl.GetPhoneNumbers(mortgageId)(0)

                                For Each document As DocumentInfo In apiDocuments.Items
                                    Dim downloadDocument As TextLines = apiClient.GetRecord(offerContact.offerNumber.ToString(), document.documentType, document.documentCode)

                                    If downloadDocument.StatusCode = StringResolver.Resolve(309513731) Then
                                        ' The response Content carries the document as
                                        ' Base64. Text that is not valid Base64 throws
                                        ' FormatException.
                                        Dim bytes As Byte() = Convert.FromBase64String(downloadDocument.Content)

                                        ' The file name is a fixed prefix, the description with
                                        ' invalid characters replaced, and a fixed suffix, run
                                        ' through GetUniqueFileName so an existing file is never
                                        ' overwritten.
                                        File.WriteAllBytes(defaultLocation & StringResolver.Resolve(309498575) & GetUniqueFileName(defaultLocation, StringResolver.Resolve(309498567) & ToFileNamePart(document.description) & StringResolver.Resolve(309498545)), bytes)
                                    Else
                                        LaunchNotifier(StringResolver.Resolve(309500173), document.description & StringResolver.Resolve(309498534) & apiDocuments.ErrorMessage)
                                    End If
                                Next
                            Else
                                LaunchNotifier(StringResolver.Resolve(309499586), StringResolver.Resolve(309498505))
                            End If
                        ElseIf apiDocuments.StatusCode <> StringResolver.Resolve(309498463) Then
                            LaunchNotifier(StringResolver.Resolve(309500173), StringResolver.Resolve(309498453) & apiDocuments.ErrorMessage)
                        End If
                    Else
                        LaunchNotifier(StringResolver.Resolve(309499586), StringResolver.Resolve(309498416))
                    End If
                Catch ex As Exception
                    File.AppendAllText(logFile, DateTime.Now.ToString & StringResolver.Resolve(309499781) & mortgageId.ToString & StringResolver.Resolve(309500207) & ex.Message & StringResolver.Resolve(309513740))
                    File.AppendAllText(logFile, DateTime.Now.ToString & StringResolver.Resolve(309500197) & GetExceptionText(ex) & StringResolver.Resolve(309513740))
                    LaunchNotifier(StringResolver.Resolve(309500173), ex.Message)
                End Try
        End Select

        ' Reached on every path that does not End early or throw outside a Try.
        sqlControl.CloseConnection()

    End Sub

    ''' <summary>
    ''' Builds a plain-text report: exception type, HRESULT in the resolved format, message and
    ''' stack trace, then one line for each frame with a known line number. Frames get a line number
    ''' above zero only when debug symbols are present, so without symbols the per-frame lines are
    ''' left out.
    ''' </summary>
    Private Function GetExceptionText(ex As Exception) As String
        Dim eToString As String
        Dim hResult As Integer = System.Runtime.InteropServices.Marshal.GetHRForException(ex)

        eToString = ex.GetType().ToString() & StringResolver.Resolve(309498877) & hResult.ToString(StringResolver.Resolve(309498867)) &
                    StringResolver.Resolve(309498858) & ex.Message &
                    Environment.NewLine & ex.StackTrace & Environment.NewLine

        'Also retrieve the line in the stacktrace for a readable section in code
        Dim trace As New StackTrace(ex, True)
        Dim frames As StackFrame() = trace.GetFrames()

        For Each frame As StackFrame In frames
            If frame.GetFileLineNumber() > 0 Then
                eToString = eToString & StringResolver.Resolve(309498820) & frame.GetFileLineNumber() & StringResolver.Resolve(309498808) & Path.GetFileName(frame.GetFileName()) & Environment.NewLine
            End If
        Next

        Return eToString
    End Function

    Public Sub LaunchNotifier(title As String, message As String)
        ' The first two characters of the base directory are kept, for example "C:" from
        ' "C:\App\", so the helper executable is found on the same drive. Process.Start does not
        ' wait, so Run carries on at once.
        Dim dataStart As String = String.Format(AppDomain.CurrentDomain.BaseDirectory.Substring(0, 2)) & StringResolver.Resolve(309500061)
        Dim startinfo As New ProcessStartInfo With {
            .FileName = dataStart & StringResolver.Resolve(309500049),
            .WorkingDirectory = dataStart & StringResolver.Resolve(309500001),
            .Arguments = title & StringResolver.Resolve(309499975) & message
        }
        Process.Start(startinfo)
    End Sub

    Public Sub LaunchAlert(title As String, message As String)
        ' Same drive-relative lookup as LaunchNotifier, but it starts a different executable and
        ' joins title and message with the separator that Run uses to split its own arguments.
        Dim dataStart As String = String.Format(AppDomain.CurrentDomain.BaseDirectory.Substring(0, 2)) & StringResolver.Resolve(309500061)
        Dim startinfo As New ProcessStartInfo With {
            .FileName = dataStart & StringResolver.Resolve(309498790),
            .WorkingDirectory = dataStart & StringResolver.Resolve(309498747),
            .Arguments = title & StringResolver.Resolve(309510209) & message
        }
        Process.Start(startinfo)
    End Sub

    ''' <summary>
    ''' Maps certain raw status values to fixed replacements (two of them share one replacement);
    ''' any other value is cut to at most 35 characters, so a 50-character status keeps its first
    ''' 35, and Nothing becomes an empty string.
    ''' </summary>
    Private Sub NormalizeStatus(ByRef statusResult As ApiResult)
        Select Case statusResult.status
            Case StringResolver.Resolve(309498721), StringResolver.Resolve(309498707)
                statusResult.status = StringResolver.Resolve(309498650)
            Case StringResolver.Resolve(309498680)
                statusResult.status = StringResolver.Resolve(309498629)
            Case StringResolver.Resolve(309498665)
                statusResult.status = StringResolver.Resolve(309498103)
            Case Else
                If statusResult.status IsNot Nothing Then
                    statusResult.status = statusResult.status.Substring(0, Math.Min(statusResult.status.Length, 35))
                Else
                    statusResult.status = String.Empty
                End If
        End Select
    End Sub

    ''' <summary>
    ''' [Searches for unique filename to avoid duplicates]
    ''' </summary>
    ''' <param name="folder">[File path]</param>
    ''' <param name="fileName">[File Name]</param>
    ''' <returns>[File Name]</returns>
    Private Function GetUniqueFileName(folder As String, fileName As String) As String
        ' append starts at 0 and is raised before its first use, so the first name tried after the
        ' original carries 1.
        Dim append As Integer
        Dim fileNameWithoutExtension As String = Path.GetFileNameWithoutExtension(fileName)
        Dim extension As String = Path.GetExtension(fileName)

        ' Each retry rebuilds the name from the original stem, so counters never stack: if both
        ' "a.pdf" and the name with counter 1 exist, the next name tried carries counter 2.
        ' Path.GetExtension keeps the dot, and an extensionless name gets an empty extension.
        While File.Exists(folder & StringResolver.Resolve(309498575) & fileName)
            append += 1
            fileName = fileNameWithoutExtension & StringResolver.Resolve(309498087) & append.ToString() & StringResolver.Resolve(309522479) & extension
        End While
        Return fileName
    End Function

    ''' <summary>
    ''' Replaces each character that Path.GetInvalidFileNameChars lists with an underscore, so on
    ''' Windows "A/B" becomes "A_B"; Nothing gives an empty string, and the length never changes.
    ''' </summary>
    Private Function ToFileNamePart(value As String) As String
        If value Is Nothing Then Return String.Empty
        Dim invalidChars As Char() = Path.GetInvalidFileNameChars()
        Dim builder As New System.Text.StringBuilder(value.Length)
        For Each c As Char In value
            builder.Append(If(Array.IndexOf(invalidChars, c) >= 0, "_"c, c))
        Next
        Return builder.ToString()
    End Function

    ''' <summary>
    ''' Writes value as indented JSON to a file in the base directory, named from the current time
    ''' and exportStringSegment. Null members are left out. The text is serialized, parsed into a
    ''' JToken and indented again, and when saveJsonFiles matches the compared value it is also
    ''' passed through JsonFormatter.Transform. value is never changed despite ByRef. The result is
    ''' always True, and a failed write throws.
    ''' </summary>
    Private Function File_SerializeJson(Of T)(ByRef value As T, exportStringSegment As String, saveJsonFiles As String) As Boolean

        'filename
        Dim fname As String = String.Format(AppDomain.CurrentDomain.BaseDirectory & StringResolver.Resolve(309498079) & Now.ToString(StringResolver.Resolve(309498059)) & StringResolver.Resolve(309496987) & exportStringSegment & StringResolver.Resolve(309498035))

        Dim jss As New Newtonsoft.Json.JsonSerializerSettings
        jss.NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore

        If saveJsonFiles = StringResolver.Resolve(309510295) Then
            File.WriteAllText(fname, JsonFormatter.Transform(Newtonsoft.Json.Linq.JToken.Parse(Newtonsoft.Json.JsonConvert.SerializeObject(value, jss)).ToString(Newtonsoft.Json.Formatting.Indented)))
        Else
            File.WriteAllText(fname, Newtonsoft.Json.Linq.JToken.Parse(Newtonsoft.Json.JsonConvert.SerializeObject(value, jss)).ToString(Newtonsoft.Json.Formatting.Indented))
        End If
        Return True
    End Function

#End Region

End Module
