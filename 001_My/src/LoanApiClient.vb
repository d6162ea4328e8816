' Calls a remote loan service over REST. Most public methods first fetch a token from TokenUrl
' through GetAuthToken, put it in the request body or path, call BaseUrl, and then either return a
' result object or throw, depending on the HTTP status and a marker in the body. Besides the
' settings captured by the constructor, the only shared state is three log-file paths that are
' fixed when the instance is built. The DescribeValidationOutput overloads turn validation error
' bodies into readable text by walking public fields through reflection and late binding. Request
' and response traces are appended to local files, mostly only when My.Settings.Debug is set.
Imports RestSharp
Imports Newtonsoft.Json
Imports System.IO
Imports System.Net
Imports System.Reflection

''' <summary>
''' Nothing is kept between calls. Every method builds its own RestClient and request, and each
''' token-using call fetches a new token.
''' </summary>
Friend NotInheritable Class LoanApiClient

    ''' <summary>
    ''' Set once by the constructor and read by every request. BaseUrl serves the service calls,
    ''' TokenUrl serves only GetAuthToken, and UserName and Password go only into the token request
    ''' body.
    ''' </summary>
    Private _settings As ApiSettings
    ''' <summary>
    ''' The text trace log path is the resolved template under the application base directory, with
    ''' the construction day formatted by key 309513956 filled in. Because it is an instance field,
    ''' an object that is still alive after midnight keeps writing to the file named for the day it
    ''' was created.
    ''' </summary>
    Private apicallLog As String = String.Format(AppDomain.CurrentDomain.BaseDirectory & StringResolver.Resolve(309513979), Date.Today.ToString(StringResolver.Resolve(309513956)))
    ''' <summary>
    ''' File for serialized, token-masked request bodies from ValidateLoan and ValidateSimulation in
    ''' debug mode. The name is fixed from Date.Now when the instance is built, so all requests of
    ''' one instance share it.
    ''' </summary>
    Private apicallJSONLog As String = String.Format(AppDomain.CurrentDomain.BaseDirectory & StringResolver.Resolve(309513939), Date.Now.ToString(StringResolver.Resolve(309513914)))
    ''' <summary>
    ''' File for raw response bodies in debug mode, written by ValidateLoan and ValidateSimulation.
    ''' It uses the same format key as the request file, but from a separate Date.Now read.
    ''' </summary>
    Private apicallJSONResponse As String = String.Format(AppDomain.CurrentDomain.BaseDirectory & StringResolver.Resolve(309513886), Date.Now.ToString(StringResolver.Resolve(309513914)))

    ''' <summary>
    ''' Stores the four values without checking them, so an empty or invalid URL or credential only
    ''' surfaces once a request is made.
    ''' </summary>
    Public Sub New(baseUrl As String, password As String, userName As String, tokenUrl As String)
        _settings = New ApiSettings
        _settings.BaseUrl = baseUrl
        _settings.Password = password
        _settings.UserName = userName
        _settings.TokenUrl = tokenUrl
    End Sub

    ''' <summary>
    ''' Replaces every occurrence of token with three asterisks. For example, text
    ''' {"token":"abc","x":"abc"} with token abc becomes {"token":"***","x":"***"}. A null or empty
    ''' argument of either kind returns text unchanged, which also keeps String.Replace from
    ''' rejecting an empty search value.
    ''' </summary>
    Private Shared Function MaskToken(ByVal text As String, ByVal token As String) As String
        If String.IsNullOrEmpty(text) OrElse String.IsNullOrEmpty(token) Then Return text
        Return text.Replace(token, "***")
    End Function

    ''' <summary>
    ''' Posts a loan simulation and returns the parsed response. Because a token is fetched first,
    ''' two HTTP calls are made, and a failed token request throws before the simulation is sent.
    ''' Every outcome other than a parsed body with simulationLoanResult set ends in an exception.
    ''' </summary>
    Public Function SimulateLoan(ByVal simulationData As LoanSimulationData) As SimulationLoanResponse
        Dim token As AuthToken = GetAuthToken()
        Dim client As New RestClient(_settings.BaseUrl)
        Dim request As New RestRequest(StringResolver.Resolve(309513853), Method.POST)
        Dim simulationRequest As New SimulationLoanRequest
        ' The token travels inside the body wrapper, not in a header. The caller's simulationData
        ' is only referenced, not changed.
        simulationRequest.token = token.Value
        simulationRequest.SimulationLoanData = simulationData
        Dim jsonSettings As New Newtonsoft.Json.JsonSerializerSettings
        ' Ignore leaves null members out of the JSON instead of sending them as null, so unset
        ' optional parts are simply absent from the body.
        jsonSettings.NullValueHandling = NullValueHandling.Ignore

        ' RestSharp uses the name of a RequestBody parameter as the body's content type. The same
        ' key 309513814 is also the header value set in GetAuthToken.
        request.AddParameter(StringResolver.Resolve(309513814), JsonConvert.SerializeObject(simulationRequest, jsonSettings), ParameterType.RequestBody)
        ' SecurityProtocol is process-wide, so this assignment replaces the enabled protocols for
        ' every later connection in the application, not only this request. GetAuthToken has
        ' already set the same value just before.
        System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12
        ' Execute does not throw for HTTP error statuses; status and body are examined below. A
        ' transport failure also comes back as a response object and so lands in Case Else.
        Dim response As IRestResponse = client.Execute(request)
        ' Written on every call, not only in debug mode, and before the status is examined, so
        ' failing simulations also leave their status and body in the day's log.
        File.AppendAllText(apicallLog, DateTime.Now.ToString & StringResolver.Resolve(309513791) & response.StatusCode.ToString & StringResolver.Resolve(309513766) & response.Content & StringResolver.Resolve(309513740))
        ' The first case parses the body. The second tries to turn a validation error body into
        ' text. Every other status throws with only the status description.
        Select Case response.StatusCode
            Case StringResolver.Resolve(309513731)
                ' A body containing the marker key 309514233 counts as a failure even under this
                ' status, and it is rejected before any parsing is tried.
                If response.Content.IndexOf(StringResolver.Resolve(309514233)) < 0 Then
                    'geen Errors
                    Dim simulationResult As SimulationLoanResponse = JsonConvert.DeserializeObject(Of SimulationLoanResponse)(response.Content)
                    ' A parsed body without simulationLoanResult is an error hidden inside this
                    ' status. Its simulationLoanOutput is described and appended to the thrown
                    ' message.
                    If simulationResult.simulationLoanResult Is Nothing Then
                        'Probleem -> Vissen naar de fout
                        Dim myerror As String = String.Empty
                        ' Any failure while re-parsing or describing is swallowed. myerror then
                        ' stays empty and the message is just the resolved prefix.
                        Try
                            myerror = DescribeValidationOutput(JsonConvert.DeserializeObject(Of SimulationLoanResponse)(response.Content).simulationLoanOutput)
                        Catch ex As Exception
                        End Try
                        Throw New Exception(StringResolver.Resolve(309514210) & myerror)
                    Else
                        ' Parses the content again instead of returning simulationResult. Both
                        ' come from the same text, so the result is equivalent but a fresh object.
                        Return JsonConvert.DeserializeObject(Of SimulationLoanResponse)(response.Content)
                    End If
                Else
                    'Errors
                    Throw New Exception(StringResolver.Resolve(309514196))
                End If

            ' Second recognised status: the body is expected to hold field-level validation output
            ' under simulationLoanOutput.
            Case StringResolver.Resolve(309514158)
                Dim myerror As String = String.Empty
                ' The empty Catch turns JSON errors and exceptions from DescribeValidationOutput,
                ' such as a Nothing section, into an empty myerror, which selects the raw-body
                ' message below.
                Try
                    myerror = DescribeValidationOutput(JsonConvert.DeserializeObject(Of SimulationLoanResponse)(response.Content).simulationLoanOutput)
                Catch ex As Exception

                End Try
                ' With status description D and no describable output, the message is D, separator
                ' 309513740, then the whole response body. When output was described, that text
                ' replaces the body.
                If myerror.Length = 0 Then
                    Throw New Exception(response.StatusDescription & StringResolver.Resolve(309513740) & response.Content)
                Else
                    Throw New Exception(response.StatusDescription & StringResolver.Resolve(309513740) & myerror)
                End If
            ' Covers every other status, including transport failures. Only StatusDescription
            ' reaches the exception; the body is seen only in the log written above.
            Case Else
                Throw New Exception(response.StatusDescription)
        End Select
    End Function

    ''' <summary>
    ''' Sends a debtor case for validation and returns the parsed LoanResponse, throwing on any
    ''' other outcome. application.simulationLoanRequest must not be Nothing, because the token is
    ''' written into it.
    ''' </summary>
    Public Function ValidateLoan(ByVal application As DebtorCase) As LoanResponse
        Dim token As AuthToken = GetAuthToken()
        Dim client As New RestClient(_settings.BaseUrl)
        Dim request As New RestRequest(StringResolver.Resolve(309514148), Method.POST)

        ' This changes the caller's object, so application still holds the live token after the
        ' call returns.
        application.simulationLoanRequest.token = token.Value

        Dim jsonSettings As New Newtonsoft.Json.JsonSerializerSettings
        jsonSettings.NullValueHandling = NullValueHandling.Ignore

        ' The whole DebtorCase, including the token set just above, is the body. The null-skipping
        ' settings apply as in SimulateLoan.
        request.AddParameter(StringResolver.Resolve(309513814), JsonConvert.SerializeObject(application, jsonSettings), ParameterType.RequestBody)
        System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12
        Dim response As IRestResponse = client.Execute(request)

        ' Debug tracing runs after Execute, so the request body is logged only once a response or
        ' a transport failure has come back.
        If My.Settings.Debug Then
            ' Re-serializes with the same settings so the logged text matches the body that was
            ' sent, then masks the token before it reaches the file.
            File.AppendAllText(apicallJSONLog, MaskToken(JsonConvert.SerializeObject(application, jsonSettings), token.Value))
            File.AppendAllText(apicallLog, DateTime.Now.ToString & StringResolver.Resolve(309514111))
            File.AppendAllText(apicallLog, DateTime.Now.ToString & StringResolver.Resolve(309513791) & response.StatusCode.ToString & StringResolver.Resolve(309513766) & response.Content & StringResolver.Resolve(309514069))
        End If
        ' Same status mapping as SimulateLoan, except there is no check for a missing result: any
        ' parsed body without the marker is returned as it is.
        Select Case response.StatusCode
            Case StringResolver.Resolve(309513731)
                If My.Settings.Debug Then
                    ' The raw body is saved before the marker check, so bodies flagged by the
                    ' marker are kept in the file as well.
                    File.AppendAllText(apicallJSONResponse, response.Content)
                End If
                If response.Content.IndexOf(StringResolver.Resolve(309514233)) < 0 Then
                    Return JsonConvert.DeserializeObject(Of LoanResponse)(response.Content)
                Else
                    Throw New Exception(StringResolver.Resolve(309514196))
                End If

            ' In debug mode the raw error body is saved before it is described, so it survives
            ' even if describing fails.
            Case StringResolver.Resolve(309514158)
                If My.Settings.Debug Then
                    File.AppendAllText(apicallJSONResponse, response.Content)
                End If
                Dim myerror As String = String.Empty
                Try
                    ' Failures are described from validationOutput. Which overload runs depends on
                    ' that member's declared type.
                    myerror = DescribeValidationOutput(JsonConvert.DeserializeObject(Of LoanResponse)(response.Content).validationOutput)
                Catch ex As Exception

                End Try
                If myerror.Length = 0 Then
                    Throw New Exception(response.StatusDescription & StringResolver.Resolve(309513740) & response.Content)
                Else
                    Throw New Exception(response.StatusDescription & StringResolver.Resolve(309513740) & myerror)
                End If
            Case Else
                Throw New Exception(response.StatusDescription)
        End Select
    End Function

    ''' <summary>
    ''' Same flow as ValidateLoan, for a CompanyCase, returning ValidationResult. The token is
    ''' written into application.simulationLoanRequest, and the raw body goes to the JSON response
    ''' file only in the second status case, not on success.
    ''' </summary>
    Public Function ValidateSimulation(ByVal application As CompanyCase) As ValidationResult
        Dim token As AuthToken = GetAuthToken()

        Dim client As New RestClient(_settings.BaseUrl)
        Dim request As New RestRequest(StringResolver.Resolve(309514058), Method.POST)
        application.simulationLoanRequest.token = token.Value
        Dim jsonSettings As New Newtonsoft.Json.JsonSerializerSettings
        jsonSettings.NullValueHandling = NullValueHandling.Ignore

        request.AddParameter(StringResolver.Resolve(309513814), JsonConvert.SerializeObject(application, jsonSettings), ParameterType.RequestBody)
        System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12
        Dim response As IRestResponse = client.Execute(request)
        If My.Settings.Debug Then
            File.AppendAllText(apicallJSONLog, MaskToken(JsonConvert.SerializeObject(application, jsonSettings), token.Value))
            ' The masked request body is written into the text log as well as the JSON file, so in
            ' debug mode the same payload appears in both.
            File.AppendAllText(apicallLog, DateTime.Now.ToString & StringResolver.Resolve(309514013) & MaskToken(JsonConvert.SerializeObject(application, jsonSettings), token.Value) & StringResolver.Resolve(309514069))
            File.AppendAllText(apicallLog, DateTime.Now.ToString & StringResolver.Resolve(309513791) & response.StatusCode.ToString & StringResolver.Resolve(309513766) & response.Content & StringResolver.Resolve(309514069))
        End If
        Select Case response.StatusCode

            Case StringResolver.Resolve(309513731)
                If response.Content.IndexOf(StringResolver.Resolve(309514233)) < 0 Then
                    Return JsonConvert.DeserializeObject(Of ValidationResult)(response.Content)
                Else
                    Throw New Exception(StringResolver.Resolve(309514196))
                End If
            Case StringResolver.Resolve(309514158)
                If My.Settings.Debug Then
                    File.AppendAllText(apicallJSONResponse, response.Content)
                End If
                Dim myerror As String = String.Empty
                Try
                    ' Any exception while parsing or describing leaves myerror empty, so the whole
                    ' body goes into the message instead.
                    myerror = DescribeValidationOutput(JsonConvert.DeserializeObject(Of ValidationResult)(response.Content).validationOutput)
                Catch ex As Exception

                End Try
                If myerror.Length = 0 Then
                    Throw New Exception(response.StatusDescription & StringResolver.Resolve(309513740) & response.Content)
                Else
                    Throw New Exception(response.StatusDescription & StringResolver.Resolve(309513740) & myerror)
                End If
            Case Else
                Throw New Exception(response.StatusDescription)
        End Select
    End Function

    ''' <summary>
    ''' Queries a status and, unlike the validation methods, never throws for an HTTP outcome: a
    ''' result is always returned with statusCode set and, on failure, errorMessage set. Fetching
    ''' the token and parsing a success body can still throw.
    ''' </summary>
    Public Function RequestStatus(ByVal query As StatusQuery) As ApiResult
        ' Default result for the failure branches; the success branch replaces it with the parsed
        ' object.
        Dim outp As New ApiResult
        Dim token As AuthToken = GetAuthToken()

        Dim client As New RestClient(_settings.BaseUrl)
        Dim request As New RestRequest(StringResolver.Resolve(309513994), Method.POST)
        ' The token is written into the caller's query object, which keeps it after the call.
        query.token = token.Value

        Dim jsonSettings As New Newtonsoft.Json.JsonSerializerSettings
        jsonSettings.NullValueHandling = NullValueHandling.Ignore
        request.AddParameter(StringResolver.Resolve(309513814), JsonConvert.SerializeObject(query, jsonSettings), ParameterType.RequestBody)
        System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12
        Dim response As IRestResponse = client.Execute(request)
        If My.Settings.Debug Then
            ' The request is logged with the token masked, in the same way as in the validation
            ' methods.
            File.AppendAllText(apicallLog, DateTime.Now.ToString & StringResolver.Resolve(309514013) & MaskToken(JsonConvert.SerializeObject(query, jsonSettings), token.Value) & StringResolver.Resolve(309513740))
            File.AppendAllText(apicallLog, DateTime.Now.ToString & StringResolver.Resolve(309513791) & response.StatusCode.ToString & StringResolver.Resolve(309513766) & response.Content & StringResolver.Resolve(309513740))
        End If
        Select Case response.StatusCode

            ' Only this status is parsed. The second status that other methods describe specially
            ' falls to Case Else here.
            Case StringResolver.Resolve(309513731)
                If response.Content.IndexOf(StringResolver.Resolve(309514233)) < 0 Then
                    outp = JsonConvert.DeserializeObject(Of ApiResult)(response.Content)
                    ' Overwrites any statusCode that came in the body with the HTTP status. CType
                    ' of the status enum gives its number as text.
                    outp.statusCode = CType(response.StatusCode, String)
                Else
                    ' When the marker is found, statusCode becomes resolved key 309513438 instead
                    ' of the HTTP status, and errorMessage holds the same generic text that the
                    ' other methods throw.
                    outp.statusCode = StringResolver.Resolve(309513438)
                    outp.errorMessage = StringResolver.Resolve(309514196)
                End If

            Case Else
                ' For example, NotFound gives statusCode "404" and errorMessage made of the
                ' description, separator 309513740 and the body.
                outp.statusCode = CType(response.StatusCode, String)
                outp.errorMessage = response.StatusDescription & StringResolver.Resolve(309513740) & response.Content
        End Select
        Return outp
    End Function

    ''' <summary>
    ''' Looks up an offer by email address, birth date and offer number without fetching a token. It
    ''' never throws on an HTTP status: ResultCode is always set, along with Requests in the first
    ''' case or Message otherwise.
    ''' </summary>
    Public Function LookupOffer(ByVal lookup As OfferLookup) As EvidenceBatch
        Dim client As New RestClient(_settings.BaseUrl)
        ' The three values are joined straight into the resource path with separator key 309513386
        ' between them, so their order must match the service's route.
        Dim request As New RestRequest(StringResolver.Resolve(309513428) & lookup.emailaddress & StringResolver.Resolve(309513386) & lookup.birthdate & StringResolver.Resolve(309513386) & lookup.offerNumber.ToString, Method.GET)
        Dim batch As New EvidenceBatch

        ' These settings are used only for the debug log of lookup; the GET request itself has no
        ' body.
        Dim jsonSettings As New Newtonsoft.Json.JsonSerializerSettings
        jsonSettings.NullValueHandling = NullValueHandling.Ignore
        System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12
        Dim response As IRestResponse = client.Execute(request)

        If My.Settings.Debug Then
            File.AppendAllText(apicallLog, DateTime.Now.ToString & StringResolver.Resolve(309514013) & JsonConvert.SerializeObject(lookup, jsonSettings) & StringResolver.Resolve(309513740))
            File.AppendAllText(apicallLog, DateTime.Now.ToString & StringResolver.Resolve(309513791) & response.StatusCode.ToString & StringResolver.Resolve(309513766) & response.Content & StringResolver.Resolve(309513740))
        End If

        ' Set before the switch, so it is filled for every outcome.
        batch.ResultCode = CType(response.StatusCode, String)
        Select Case response.StatusCode
            Case StringResolver.Resolve(309513731)
                ' A body that does not parse as RequestList throws out of the method, unlike the
                ' status-based failures.
                batch.Requests = JsonConvert.DeserializeObject(Of RequestList)(response.Content)
            ' Builds the same message as Case Else, so this status gets no special treatment here.
            Case StringResolver.Resolve(309514158)
                batch.Message = response.StatusDescription & StringResolver.Resolve(309513740) & response.Content
            Case Else
                batch.Message = response.StatusDescription & StringResolver.Resolve(309513740) & response.Content
        End Select

        Return batch
    End Function

    ''' <summary>
    ''' Uploads a file with its metadata as a multipart form and returns only the status number as
    ''' text. The body is seen only in the debug log, no token is fetched, and an HTTP error does
    ''' not throw.
    ''' </summary>
    Public Function UploadDocument(ByVal document As FileUpload) As String

        ' Set before Execute as in the other methods; where it sits relative to building the
        ' client and request makes no difference.
        ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12
        Dim client As New RestClient(_settings.BaseUrl)
        Dim request As New RestRequest(StringResolver.Resolve(309513378), Method.POST)
        ' On a POST that also carries a file, RestSharp sends plain parameters as separate form
        ' fields next to the file part.
        request.AddParameter(StringResolver.Resolve(309513352), document.FileName)
        request.AddParameter(StringResolver.Resolve(309513333), document.OfferNumber.ToString)
        request.AddParameter(StringResolver.Resolve(309513315), document.UserName)
        request.AddParameter(StringResolver.Resolve(309513298), document.DateFormat)
        request.AddParameter(StringResolver.Resolve(309513281), document.Path)
        request.AddParameter(StringResolver.Resolve(309513270), document.CurrencyCode)
        ' The third argument is the file name of the uploaded part, so FilePath is the name the
        ' server receives. Passing Nothing leaves the content type to RestSharp.
        request.AddFile(StringResolver.Resolve(309513248), document.Content, document.FilePath, Nothing)
        Dim response As IRestResponse = client.Execute(request)
        If My.Settings.Debug Then
            File.AppendAllText(apicallLog, DateTime.Now.ToString & StringResolver.Resolve(309513237) & response.StatusCode.ToString & StringResolver.Resolve(309513766) & response.Content & StringResolver.Resolve(309513740))
        End If
        ' Numeric status as text, for example "500" for InternalServerError. A transport failure
        ' gives "0".
        Return CType(response.StatusCode, String)
    End Function

    ''' <summary>
    ''' Posts an offer decision made of offer number, date format and hash as form parameters, and
    ''' returns the status number as text. No token is fetched.
    ''' </summary>
    Public Function SubmitOfferDecision(ByVal document As FileUpload) As String

        ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12

        Dim client As New RestClient(_settings.BaseUrl)
        Dim request As New RestRequest(StringResolver.Resolve(309513723), Method.POST)
        request.AddParameter(StringResolver.Resolve(309513333), document.OfferNumber.ToString)
        request.AddParameter(StringResolver.Resolve(309513298), document.DateFormat)
        request.AddParameter(StringResolver.Resolve(309513695), document.Hash)
        ' These four log lines are written regardless of My.Settings.Debug and before Execute, so
        ' the target address and the values are recorded even when the request then fails.
        System.IO.File.AppendAllText(apicallLog, DateTime.Now.ToString & StringResolver.Resolve(309513677) & _settings.BaseUrl & StringResolver.Resolve(309513645))
        System.IO.File.AppendAllText(apicallLog, DateTime.Now.ToString & StringResolver.Resolve(309513615) & CStr(document.OfferNumber) & StringResolver.Resolve(309513740))
        System.IO.File.AppendAllText(apicallLog, DateTime.Now.ToString & StringResolver.Resolve(309513580) & document.DateFormat & StringResolver.Resolve(309513740))
        System.IO.File.AppendAllText(apicallLog, DateTime.Now.ToString & StringResolver.Resolve(309513546) & document.Hash & StringResolver.Resolve(309513740))

        Dim response As IRestResponse = client.Execute(request)
        If My.Settings.Debug Then
            File.AppendAllText(apicallLog, DateTime.Now.ToString & StringResolver.Resolve(309513511) & response.StatusCode.ToString & StringResolver.Resolve(309513766) & response.Content & StringResolver.Resolve(309513740))
        End If
        ' As in UploadDocument, the outcome is reported only through the returned status text.
        Return CType(response.StatusCode, String)
    End Function

    ''' <summary>
    ''' Lists the documents of an offer. A token is fetched and placed in the URL path, and an
    ''' ItemGroup is returned instead of throwing for HTTP errors.
    ''' </summary>
    Public Function GetItemList(ByVal offerNumber As String) As ItemGroup
        Dim token As AuthToken = GetAuthToken()

        Dim client As New RestClient(_settings.BaseUrl)
        ' The token travels in the path. The debug log below writes only offerNumber, not the full
        ' address.
        Dim request As New RestRequest(StringResolver.Resolve(309513484) & offerNumber.ToString & StringResolver.Resolve(309513386) & token.Value, Method.GET)

        Dim documents As New ItemGroup
        Dim jsonSettings As New Newtonsoft.Json.JsonSerializerSettings
        jsonSettings.NullValueHandling = NullValueHandling.Ignore

        System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12
        Dim response As IRestResponse = client.Execute(request)

        If My.Settings.Debug Then
            ' SerializeObject of a string yields a quoted JSON string, so the log shows the offer
            ' number in quotes.
            File.AppendAllText(apicallLog, DateTime.Now.ToString & StringResolver.Resolve(309514013) & JsonConvert.SerializeObject(offerNumber.ToString, jsonSettings) & StringResolver.Resolve(309513740))
            File.AppendAllText(apicallLog, DateTime.Now.ToString & StringResolver.Resolve(309513791) & response.StatusCode.ToString & StringResolver.Resolve(309513766) & response.Content & StringResolver.Resolve(309513740))
        End If

        ' StatusCode always holds the numeric status. Items is filled only in the first case and
        ' ErrorMessage only otherwise, so callers should check which one is set.
        documents.StatusCode = CType(response.StatusCode, String)
        Select Case response.StatusCode
            Case StringResolver.Resolve(309513731)
                ' The body is expected to be a JSON array of DocumentInfo. A body that does not
                ' parse throws out of the method instead of being reported in ErrorMessage.
                documents.Items = JsonConvert.DeserializeObject(Of List(Of DocumentInfo))(response.Content)
                documents.StatusCode = CType(response.StatusCode, String)
            Case StringResolver.Resolve(309514158)
                documents.ErrorMessage = response.StatusDescription & StringResolver.Resolve(309513740) & response.Content
            Case Else
                documents.ErrorMessage = response.StatusDescription & StringResolver.Resolve(309513740) & response.Content
        End Select

        Return documents
    End Function

    ''' <summary>
    ''' Fetches one record of an offer by type and code. It returns the raw body text rather than a
    ''' parsed object, and reports status in the same way as GetItemList.
    ''' </summary>
    Public Function GetRecord(ByVal offerNumber As String, ByVal documentType As String, ByVal documentCode As String) As TextLines
        Dim token As AuthToken = GetAuthToken()

        Dim client As New RestClient(_settings.BaseUrl)

        ' The token sits between offerNumber and documentType in the path, so the segment order
        ' matters to the service.
        Dim request As New RestRequest(StringResolver.Resolve(309512924) & offerNumber.ToString & StringResolver.Resolve(309513386) & token.Value & StringResolver.Resolve(309513386) & documentType & StringResolver.Resolve(309513386) & documentCode, Method.GET)

        Dim record As New TextLines
        Dim jsonSettings As New Newtonsoft.Json.JsonSerializerSettings
        jsonSettings.NullValueHandling = NullValueHandling.Ignore

        System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12
        Dim response As IRestResponse = client.Execute(request)

        If My.Settings.Debug Then
            ' Only the offer number is logged, so the token, documentType and documentCode from
            ' the path never appear in the log.
            File.AppendAllText(apicallLog, DateTime.Now.ToString & StringResolver.Resolve(309514013) & JsonConvert.SerializeObject(offerNumber.ToString, jsonSettings) & StringResolver.Resolve(309513740))
            File.AppendAllText(apicallLog, DateTime.Now.ToString & StringResolver.Resolve(309513791) & response.StatusCode.ToString & StringResolver.Resolve(309513766) & response.Content & StringResolver.Resolve(309513740))
        End If

        ' StatusCode always holds the numeric status. Content gets the raw body on success, and
        ' ErrorMessage gets the message otherwise.
        record.StatusCode = CType(response.StatusCode, String)
        Select Case response.StatusCode
            Case StringResolver.Resolve(309513731)
                ' Stored unparsed, so this branch cannot fail on a malformed body.
                record.Content = response.Content
            Case StringResolver.Resolve(309514158)
                record.ErrorMessage = response.StatusDescription & StringResolver.Resolve(309513740) & response.Content
            Case Else
                record.ErrorMessage = response.StatusDescription & StringResolver.Resolve(309513740) & response.Content
        End Select

        Return record
    End Function

    ''' <summary>
    ''' Gets a token from TokenUrl by posting the credentials and returns the whole response body as
    ''' the token value, without parsing it. Each token-using method calls this first and nothing is
    ''' cached, so every such call makes two round trips.
    ''' </summary>
    Private Function GetAuthToken() As AuthToken

        System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12

        Dim client As New RestClient(_settings.TokenUrl)
        Dim request As New RestRequest(StringResolver.Resolve(309512885), Method.POST)
        ' The request is new, so after this it holds only the body and header added next.
        request.Parameters.Clear()
        ' The credentials are spliced between three resolved fragments, password first and user
        ' name second, and inserted exactly as given.
        Dim _body As String = StringResolver.Resolve(309512847) & _settings.Password & StringResolver.Resolve(309512828) & _settings.UserName & StringResolver.Resolve(309512805)
        request.AddParameter(StringResolver.Resolve(309513814), _body, ParameterType.RequestBody)
        ' Header name 309512796 with value 309513814, the same string used as the body parameter's
        ' name.
        request.AddHeader(StringResolver.Resolve(309512796), StringResolver.Resolve(309513814))

        Dim response As IRestResponse = client.Execute(request)
        Dim _token As New AuthToken
        If response.StatusCode = StringResolver.Resolve(309513731) Then
            ' All of Content becomes the token, including any quotes or whitespace the server
            ' sends around it.
            _token.Value = response.Content
        Else
            ' The message is fixed: the status and body of the failed token call are neither
            ' logged nor attached.
            Throw New Exception(StringResolver.Resolve(309512777))
        End If
        Return _token
    End Function


    ''' <summary>
    ''' Lists the fields that carry messages. For each public field of output's runtime type, it
    ''' reads member 309512747 of the field's value, then member 309512727 of that. If the latter is
    ''' positive, it writes the field name, separator 309512714, the indexed items and a closing
    ''' separator. A Nothing output throws at GetType, which is outside any Try.
    ''' </summary>
    Private Function DescribeValidationOutput(ByVal output As FinancingRequest) As String
        Dim result As String = String.Empty
        Dim objtype As Type = output.GetType

        ' GetFields with no arguments returns only public fields, so properties and non-public
        ' fields are never inspected.
        Dim fields As FieldInfo() = objtype.GetFields()
        For Each _info As FieldInfo In fields
            ' Each field has its own Try, so a field whose value is Nothing or lacks these members
            ' is skipped and the scan continues. Text already appended for that field before the
            ' failure stays in result.
            Try

                ' Late-bound CallByName works on whatever type each field holds, so one loop
                ' serves every field type.
                If CallByName(CallByName(_info.GetValue(output), StringResolver.Resolve(309512747), CallType.Get), StringResolver.Resolve(309512727), CallType.Get) > 0 Then
                    result &= _info.Name + StringResolver.Resolve(309512714)
                    ' Here the upper bound is member 309512705, used inclusively: if it returns 2,
                    ' i takes 0, 1 and 2, which is three reads. The other overloads loop to
                    ' 309512727 minus one instead.
                    For i = 0 To CallByName(CallByName(_info.GetValue(output), StringResolver.Resolve(309512747), CallType.Get), StringResolver.Resolve(309512705), CallType.Get)
                        ' Each item is read by passing i as the argument to member 309512747 of
                        ' the field's value itself.
                        result &= CallByName(_info.GetValue(output), StringResolver.Resolve(309512747), CallType.Get, i) & StringResolver.Resolve(309513740)
                    Next
                    result &= StringResolver.Resolve(309513740)
                End If
            Catch ex As Exception

            End Try
        Next
        ' The closing key 309513204 is added only when at least one field was described, so output
        ' without messages still yields an empty string, which the callers test.
        If result.Length > 0 Then result &= StringResolver.Resolve(309513204)
        Return result
    End Function

    ''' <summary>
    ''' Describes simulation validation output by running the same per-field scan over fixed
    ''' sections: miscellaneous, then the debtor's contact, personal data, address, professional,
    ''' financial and other-income entries, then the co-debtor's. Each section after miscellaneous
    ''' prefixes field names with its own resolved key. A Nothing section, apart from the two
    ''' guarded ones, throws from GetType outside the Try blocks, and everything built so far is
    ''' lost with it.
    ''' </summary>
    Private Function DescribeValidationOutput(ByVal output As SimulationEnvelope) As String
        Dim result As String = String.Empty
        Dim objtype As Type = output.miscellaneous.GetType

        Dim fields As FieldInfo() = objtype.GetFields()
        For Each _info As FieldInfo In fields
            Try

                ' For example, a field whose list reports count 2 adds its name, separator
                ' 309512714, two items each followed by 309513740, and then one more 309513740. A
                ' count of 0 adds nothing.
                If CallByName(CallByName(_info.GetValue(output.miscellaneous), StringResolver.Resolve(309512747), CallType.Get), StringResolver.Resolve(309512727), CallType.Get) > 0 Then
                    result &= _info.Name + StringResolver.Resolve(309512714)
                    For i = 0 To CallByName(CallByName(_info.GetValue(output.miscellaneous), StringResolver.Resolve(309512747), CallType.Get), StringResolver.Resolve(309512727), CallType.Get) - 1
                        result &= CallByName(_info.GetValue(output.miscellaneous), StringResolver.Resolve(309512747), CallType.Get, i) & StringResolver.Resolve(309513740)
                    Next
                    result &= StringResolver.Resolve(309513740)
                End If
            Catch ex As Exception

            End Try
        Next

        ' From here on, each section puts its own prefix key before the field name, so the same
        ' field name in different sections can be told apart.
        objtype = output.debtor.contact.GetType
        fields = objtype.GetFields()
        For Each _info As FieldInfo In fields
            Try

                If CallByName(CallByName(_info.GetValue(output.debtor.contact), StringResolver.Resolve(309512747), CallType.Get), StringResolver.Resolve(309512727), CallType.Get) > 0 Then
                    result &= StringResolver.Resolve(309513165) + _info.Name + StringResolver.Resolve(309512714)
                    For i = 0 To CallByName(CallByName(_info.GetValue(output.debtor.contact), StringResolver.Resolve(309512747), CallType.Get), StringResolver.Resolve(309512727), CallType.Get) - 1
                        result &= CallByName(_info.GetValue(output.debtor.contact), StringResolver.Resolve(309512747), CallType.Get, i) & StringResolver.Resolve(309513740)
                    Next
                    result &= StringResolver.Resolve(309513740)
                End If
            Catch ex As Exception

            End Try
        Next

        objtype = output.debtor.personal.GetType
        fields = objtype.GetFields()
        For Each _info As FieldInfo In fields
            Try

                If CallByName(CallByName(_info.GetValue(output.debtor.personal), StringResolver.Resolve(309512747), CallType.Get), StringResolver.Resolve(309512727), CallType.Get) > 0 Then
                    result &= StringResolver.Resolve(309513131) + _info.Name + StringResolver.Resolve(309512714)
                    For i = 0 To CallByName(CallByName(_info.GetValue(output.debtor.personal), StringResolver.Resolve(309512747), CallType.Get), StringResolver.Resolve(309512727), CallType.Get) - 1
                        result &= CallByName(_info.GetValue(output.debtor.personal), StringResolver.Resolve(309512747), CallType.Get, i) & StringResolver.Resolve(309513740)
                    Next
                    result &= StringResolver.Resolve(309513740)
                End If
            Catch ex As Exception

            End Try
        Next

        objtype = output.debtor.personal.address.GetType
        fields = objtype.GetFields()
        For Each _info As FieldInfo In fields
            Try

                If CallByName(CallByName(_info.GetValue(output.debtor.personal.address), StringResolver.Resolve(309512747), CallType.Get), StringResolver.Resolve(309512727), CallType.Get) > 0 Then
                    result &= StringResolver.Resolve(309513096) + _info.Name + StringResolver.Resolve(309512714)
                    For i = 0 To CallByName(CallByName(_info.GetValue(output.debtor.personal.address), StringResolver.Resolve(309512747), CallType.Get), StringResolver.Resolve(309512727), CallType.Get) - 1
                        result &= CallByName(_info.GetValue(output.debtor.personal.address), StringResolver.Resolve(309512747), CallType.Get, i) & StringResolver.Resolve(309513740)
                    Next
                    result &= StringResolver.Resolve(309513740)
                End If
            Catch ex As Exception

            End Try
        Next

        objtype = output.debtor.professional.GetType
        fields = objtype.GetFields()
        For Each _info As FieldInfo In fields
            Try

                If CallByName(CallByName(_info.GetValue(output.debtor.professional), StringResolver.Resolve(309512747), CallType.Get), StringResolver.Resolve(309512727), CallType.Get) > 0 Then
                    result &= StringResolver.Resolve(309513062) + _info.Name + StringResolver.Resolve(309512714)
                    For i = 0 To CallByName(CallByName(_info.GetValue(output.debtor.professional), StringResolver.Resolve(309512747), CallType.Get), StringResolver.Resolve(309512727), CallType.Get) - 1
                        result &= CallByName(_info.GetValue(output.debtor.professional), StringResolver.Resolve(309512747), CallType.Get, i) & StringResolver.Resolve(309513740)
                    Next
                    result &= StringResolver.Resolve(309513740)
                End If
            Catch ex As Exception

            End Try
        Next

        objtype = output.debtor.financial.GetType
        fields = objtype.GetFields()
        For Each _info As FieldInfo In fields
            Try

                If CallByName(CallByName(_info.GetValue(output.debtor.financial), StringResolver.Resolve(309512747), CallType.Get), StringResolver.Resolve(309512727), CallType.Get) > 0 Then
                    result &= StringResolver.Resolve(309513023) + _info.Name + StringResolver.Resolve(309512714)
                    For i = 0 To CallByName(CallByName(_info.GetValue(output.debtor.financial), StringResolver.Resolve(309512747), CallType.Get), StringResolver.Resolve(309512727), CallType.Get) - 1
                        result &= CallByName(_info.GetValue(output.debtor.financial), StringResolver.Resolve(309512747), CallType.Get, i) & StringResolver.Resolve(309513740)
                    Next
                    result &= StringResolver.Resolve(309513740)
                End If
            Catch ex As Exception

            End Try
        Next

        ' Guarded: a missing income list is skipped instead of throwing.
        If output.debtor.financial.otherIncomeList IsNot Nothing Then
            Dim counted = output.debtor.financial.otherIncomeList.Count
            For i As Integer = 0 To counted - 1
                objtype = output.debtor.financial.otherIncomeList(i).GetType
                fields = objtype.GetFields()
                For Each _info As FieldInfo In fields
                    Try

                        If CallByName(CallByName(_info.GetValue(output.debtor.financial.otherIncomeList(i)), StringResolver.Resolve(309512747), CallType.Get), StringResolver.Resolve(309512727), CallType.Get) > 0 Then
                            ' Every entry uses the same prefix 309512987 and no index, so messages
                            ' from different entries follow one another without naming their
                            ' entry.
                            result &= StringResolver.Resolve(309512987) + _info.Name + StringResolver.Resolve(309512714)
                            ' ii is used because the outer loop over entries already uses i.
                            For ii = 0 To CallByName(CallByName(_info.GetValue(output.debtor.financial.otherIncomeList(i)), StringResolver.Resolve(309512747), CallType.Get), StringResolver.Resolve(309512727), CallType.Get) - 1
                                result &= CallByName(_info.GetValue(output.debtor.financial.otherIncomeList(i)), StringResolver.Resolve(309512747), CallType.Get, ii) & StringResolver.Resolve(309513740)
                            Next
                            result &= StringResolver.Resolve(309513740)
                        End If
                    Catch ex As Exception

                    End Try
                Next
            Next
        End If

        ' Co-debtor sections are not guarded: a case without a coDebtor throws here, and the shown
        ' callers catch it and fall back to the raw body.
        objtype = output.coDebtor.contact.GetType
        fields = objtype.GetFields()
        For Each _info As FieldInfo In fields
            Try

                If CallByName(CallByName(_info.GetValue(output.coDebtor.contact), StringResolver.Resolve(309512747), CallType.Get), StringResolver.Resolve(309512727), CallType.Get) > 0 Then
                    result &= StringResolver.Resolve(309512433) + _info.Name + StringResolver.Resolve(309512714)
                    For i = 0 To CallByName(CallByName(_info.GetValue(output.coDebtor.contact), StringResolver.Resolve(309512747), CallType.Get), StringResolver.Resolve(309512727), CallType.Get) - 1
                        result &= CallByName(_info.GetValue(output.coDebtor.contact), StringResolver.Resolve(309512747), CallType.Get, i) & StringResolver.Resolve(309513740)
                    Next
                    result &= StringResolver.Resolve(309513740)
                End If
            Catch ex As Exception

            End Try
        Next

        objtype = output.coDebtor.personal.GetType
        fields = objtype.GetFields()
        For Each _info As FieldInfo In fields
            Try

                If CallByName(CallByName(_info.GetValue(output.coDebtor.personal), StringResolver.Resolve(309512747), CallType.Get), StringResolver.Resolve(309512727), CallType.Get) > 0 Then
                    result &= StringResolver.Resolve(309512399) + _info.Name + StringResolver.Resolve(309512714)
                    For i = 0 To CallByName(CallByName(_info.GetValue(output.coDebtor.personal), StringResolver.Resolve(309512747), CallType.Get), StringResolver.Resolve(309512727), CallType.Get) - 1
                        result &= CallByName(_info.GetValue(output.coDebtor.personal), StringResolver.Resolve(309512747), CallType.Get, i) & StringResolver.Resolve(309513740)
                    Next
                    result &= StringResolver.Resolve(309513740)
                End If
            Catch ex As Exception

            End Try
        Next

        ' Among the co-debtor sections, only the address is checked for Nothing.
        If output.coDebtor.personal.address IsNot Nothing Then
            objtype = output.coDebtor.personal.address.GetType
            fields = objtype.GetFields()
            For Each _info As FieldInfo In fields
                Try

                    If CallByName(CallByName(_info.GetValue(output.coDebtor.personal.address), StringResolver.Resolve(309512747), CallType.Get), StringResolver.Resolve(309512727), CallType.Get) > 0 Then
                        result &= StringResolver.Resolve(309512364) + _info.Name + StringResolver.Resolve(309512714)
                        For i = 0 To CallByName(CallByName(_info.GetValue(output.coDebtor.personal.address), StringResolver.Resolve(309512747), CallType.Get), StringResolver.Resolve(309512727), CallType.Get) - 1
                            result &= CallByName(_info.GetValue(output.coDebtor.personal.address), StringResolver.Resolve(309512747), CallType.Get, i) & StringResolver.Resolve(309513740)
                        Next
                        result &= StringResolver.Resolve(309513740)
                    End If
                Catch ex As Exception

                End Try
            Next
        End If

        objtype = output.coDebtor.professional.GetType
        fields = objtype.GetFields()
        For Each _info As FieldInfo In fields
            Try

                If CallByName(CallByName(_info.GetValue(output.coDebtor.professional), StringResolver.Resolve(309512747), CallType.Get), StringResolver.Resolve(309512727), CallType.Get) > 0 Then
                    result &= StringResolver.Resolve(309512330) + _info.Name + StringResolver.Resolve(309512714)
                    For i = 0 To CallByName(CallByName(_info.GetValue(output.coDebtor.professional), StringResolver.Resolve(309512747), CallType.Get), StringResolver.Resolve(309512727), CallType.Get) - 1
                        result &= CallByName(_info.GetValue(output.coDebtor.professional), StringResolver.Resolve(309512747), CallType.Get, i) & StringResolver.Resolve(309513740)
                    Next
                    result &= StringResolver.Resolve(309513740)
                End If
            Catch ex As Exception

            End Try
        Next

        objtype = output.coDebtor.financial.GetType
        fields = objtype.GetFields()
        For Each _info As FieldInfo In fields
            Try

                If CallByName(CallByName(_info.GetValue(output.coDebtor.financial), StringResolver.Resolve(309512747), CallType.Get), StringResolver.Resolve(309512727), CallType.Get) > 0 Then
                    result &= StringResolver.Resolve(309512291) + _info.Name + StringResolver.Resolve(309512714)
                    For i = 0 To CallByName(CallByName(_info.GetValue(output.coDebtor.financial), StringResolver.Resolve(309512747), CallType.Get), StringResolver.Resolve(309512727), CallType.Get) - 1
                        result &= CallByName(_info.GetValue(output.coDebtor.financial), StringResolver.Resolve(309512747), CallType.Get, i) & StringResolver.Resolve(309513740)
                    Next
                    result &= StringResolver.Resolve(309513740)
                End If
            Catch ex As Exception

            End Try
        Next
        ' As in the first overload, the closing key is added only when some text was gathered.
        If result.Length > 0 Then result &= StringResolver.Resolve(309513204)
        Return result
    End Function

    ''' <summary>
    ''' Company-case variant. It scans miscellaneous, the company's identifier, address and other
    ''' parts, the manager and the manager's address, the personal contact, and the partner's
    ''' identifier, address and other parts, each with its own prefix except miscellaneous. Unlike
    ''' the other two overloads it is Public, and no section is checked for Nothing.
    ''' </summary>
    Public Function DescribeValidationOutput(ByVal output As SimulationLoanResult) As String
        Dim result As String = String.Empty
        Dim objtype As Type = output.miscellaneous.GetType

        Dim fields As FieldInfo() = objtype.GetFields()
        For Each _info As FieldInfo In fields
            Try

                ' The loop bound is member 309512727 minus one, so a count of 3 reads items 0, 1
                ' and 2.
                If CallByName(CallByName(_info.GetValue(output.miscellaneous), StringResolver.Resolve(309512747), CallType.Get), StringResolver.Resolve(309512727), CallType.Get) > 0 Then
                    result &= _info.Name + StringResolver.Resolve(309512714)
                    For i = 0 To CallByName(CallByName(_info.GetValue(output.miscellaneous), StringResolver.Resolve(309512747), CallType.Get), StringResolver.Resolve(309512727), CallType.Get) - 1
                        result &= CallByName(_info.GetValue(output.miscellaneous), StringResolver.Resolve(309512747), CallType.Get, i) & StringResolver.Resolve(309513740)
                    Next
                    result &= StringResolver.Resolve(309513740)
                End If
            Catch ex As Exception

            End Try
        Next

        objtype = output.company.identifier.GetType
        fields = objtype.GetFields()
        For Each _info As FieldInfo In fields
            Try

                If CallByName(CallByName(_info.GetValue(output.company.identifier), StringResolver.Resolve(309512747), CallType.Get), StringResolver.Resolve(309512727), CallType.Get) > 0 Then
                    result &= StringResolver.Resolve(309512255) + _info.Name + StringResolver.Resolve(309512714)
                    For i = 0 To CallByName(CallByName(_info.GetValue(output.company.identifier), StringResolver.Resolve(309512747), CallType.Get), StringResolver.Resolve(309512727), CallType.Get) - 1
                        result &= CallByName(_info.GetValue(output.company.identifier), StringResolver.Resolve(309512747), CallType.Get, i) & StringResolver.Resolve(309513740)
                    Next
                    result &= StringResolver.Resolve(309513740)
                End If
            Catch ex As Exception

            End Try
        Next

        objtype = output.company.address.GetType
        fields = objtype.GetFields()
        For Each _info As FieldInfo In fields
            Try

                If CallByName(CallByName(_info.GetValue(output.company.address), StringResolver.Resolve(309512747), CallType.Get), StringResolver.Resolve(309512727), CallType.Get) > 0 Then
                    result &= StringResolver.Resolve(309512239) + _info.Name + StringResolver.Resolve(309512714)
                    For i = 0 To CallByName(CallByName(_info.GetValue(output.company.address), StringResolver.Resolve(309512747), CallType.Get), StringResolver.Resolve(309512727), CallType.Get) - 1
                        result &= CallByName(_info.GetValue(output.company.address), StringResolver.Resolve(309512747), CallType.Get, i) & StringResolver.Resolve(309513740)
                    Next
                    result &= StringResolver.Resolve(309513740)
                End If
            Catch ex As Exception

            End Try
        Next

        objtype = output.company.other.GetType
        fields = objtype.GetFields()
        For Each _info As FieldInfo In fields
            Try

                If CallByName(CallByName(_info.GetValue(output.company.other), StringResolver.Resolve(309512747), CallType.Get), StringResolver.Resolve(309512727), CallType.Get) > 0 Then
                    result &= StringResolver.Resolve(309512218) + _info.Name + StringResolver.Resolve(309512714)
                    For i = 0 To CallByName(CallByName(_info.GetValue(output.company.other), StringResolver.Resolve(309512747), CallType.Get), StringResolver.Resolve(309512727), CallType.Get) - 1
                        result &= CallByName(_info.GetValue(output.company.other), StringResolver.Resolve(309512747), CallType.Get, i) & StringResolver.Resolve(309513740)
                    Next
                    result &= StringResolver.Resolve(309513740)
                End If
            Catch ex As Exception

            End Try
        Next

        ' Manager sections are reached through output.personal, so a Nothing personal throws here
        ' and the contact section is never reached.
        objtype = output.personal.manager.GetType
        fields = objtype.GetFields()
        For Each _info As FieldInfo In fields
            Try

                If CallByName(CallByName(_info.GetValue(output.personal.manager), StringResolver.Resolve(309512747), CallType.Get), StringResolver.Resolve(309512727), CallType.Get) > 0 Then
                    result &= StringResolver.Resolve(309512195) + _info.Name + StringResolver.Resolve(309512714)
                    For i = 0 To CallByName(CallByName(_info.GetValue(output.personal.manager), StringResolver.Resolve(309512747), CallType.Get), StringResolver.Resolve(309512727), CallType.Get) - 1
                        result &= CallByName(_info.GetValue(output.personal.manager), StringResolver.Resolve(309512747), CallType.Get, i) & StringResolver.Resolve(309513740)
                    Next
                    result &= StringResolver.Resolve(309513740)
                End If
            Catch ex As Exception

            End Try
        Next

        objtype = output.personal.manager.address.GetType
        fields = objtype.GetFields()
        For Each _info As FieldInfo In fields
            Try

                If CallByName(CallByName(_info.GetValue(output.personal.manager.address), StringResolver.Resolve(309512747), CallType.Get), StringResolver.Resolve(309512727), CallType.Get) > 0 Then
                    result &= StringResolver.Resolve(309512691) + _info.Name + StringResolver.Resolve(309512714)
                    For i = 0 To CallByName(CallByName(_info.GetValue(output.personal.manager.address), StringResolver.Resolve(309512747), CallType.Get), StringResolver.Resolve(309512727), CallType.Get) - 1
                        result &= CallByName(_info.GetValue(output.personal.manager.address), StringResolver.Resolve(309512747), CallType.Get, i) & StringResolver.Resolve(309513740)
                    Next
                    result &= StringResolver.Resolve(309513740)
                End If
            Catch ex As Exception

            End Try
        Next

        objtype = output.personal.contact.GetType
        fields = objtype.GetFields()
        For Each _info As FieldInfo In fields
            Try

                If CallByName(CallByName(_info.GetValue(output.personal.contact), StringResolver.Resolve(309512747), CallType.Get), StringResolver.Resolve(309512727), CallType.Get) > 0 Then
                    result &= StringResolver.Resolve(309512669) + _info.Name + StringResolver.Resolve(309512714)
                    For i = 0 To CallByName(CallByName(_info.GetValue(output.personal.contact), StringResolver.Resolve(309512747), CallType.Get), StringResolver.Resolve(309512727), CallType.Get) - 1
                        result &= CallByName(_info.GetValue(output.personal.contact), StringResolver.Resolve(309512747), CallType.Get, i) & StringResolver.Resolve(309513740)
                    Next
                    result &= StringResolver.Resolve(309513740)
                End If
            Catch ex As Exception

            End Try
        Next

        ' Partner sections come last. A missing partner throws here, after the company and
        ' personal text was built, and that text is discarded along with the exception.
        objtype = output.partner.identifier.GetType
        fields = objtype.GetFields()
        For Each _info As FieldInfo In fields
            Try

                If CallByName(CallByName(_info.GetValue(output.partner.identifier), StringResolver.Resolve(309512747), CallType.Get), StringResolver.Resolve(309512727), CallType.Get) > 0 Then
                    result &= StringResolver.Resolve(309512653) + _info.Name + StringResolver.Resolve(309512714)
                    For i = 0 To CallByName(CallByName(_info.GetValue(output.partner.identifier), StringResolver.Resolve(309512747), CallType.Get), StringResolver.Resolve(309512727), CallType.Get) - 1
                        result &= CallByName(_info.GetValue(output.partner.identifier), StringResolver.Resolve(309512747), CallType.Get, i) & StringResolver.Resolve(309513740)
                    Next
                    result &= StringResolver.Resolve(309513740)
                End If
            Catch ex As Exception

            End Try
        Next

        objtype = output.partner.address.GetType
        fields = objtype.GetFields()
        For Each _info As FieldInfo In fields
            Try

                If CallByName(CallByName(_info.GetValue(output.partner.address), StringResolver.Resolve(309512747), CallType.Get), StringResolver.Resolve(309512727), CallType.Get) > 0 Then
                    result &= StringResolver.Resolve(309512626) + _info.Name + StringResolver.Resolve(309512714)
                    For i = 0 To CallByName(CallByName(_info.GetValue(output.partner.address), StringResolver.Resolve(309512747), CallType.Get), StringResolver.Resolve(309512727), CallType.Get) - 1
                        result &= CallByName(_info.GetValue(output.partner.address), StringResolver.Resolve(309512747), CallType.Get, i) & StringResolver.Resolve(309513740)
                    Next
                    result &= StringResolver.Resolve(309513740)
                End If
            Catch ex As Exception

            End Try
        Next

        objtype = output.partner.other.GetType
        fields = objtype.GetFields()
        For Each _info As FieldInfo In fields
            Try

                If CallByName(CallByName(_info.GetValue(output.partner.other), StringResolver.Resolve(309512747), CallType.Get), StringResolver.Resolve(309512727), CallType.Get) > 0 Then
                    result &= StringResolver.Resolve(309512602) + _info.Name + StringResolver.Resolve(309512714)
                    For i = 0 To CallByName(CallByName(_info.GetValue(output.partner.other), StringResolver.Resolve(309512747), CallType.Get), StringResolver.Resolve(309512727), CallType.Get) - 1
                        result &= CallByName(_info.GetValue(output.partner.other), StringResolver.Resolve(309512747), CallType.Get, i) & StringResolver.Resolve(309513740)
                    Next
                    result &= StringResolver.Resolve(309513740)
                End If
            Catch ex As Exception

            End Try
        Next

        ' Closing key only when something was described; otherwise the empty string tells callers
        ' there was nothing to report.
        If result.Length > 0 Then result &= StringResolver.Resolve(309513204)
        Return result
    End Function

End Class
