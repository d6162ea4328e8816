' Posts a loan document as JSON to a credit-requests endpoint and reports the outcome as an
' ApiResponse2. The constructor stores the connection settings in a TokenRequest and fixes a dated
' log path. Each SendAuthorizedPost first calls GetAuthenticationBearer for a fresh bearer token,
' then posts, appends the status and body to the log, and maps the status ranges into validation
' messages or error details. The token call throws unless it gets 201 Created, so a failed
' authentication stops the post before it is sent.
Imports RestSharp
Imports Newtonsoft.Json
Imports System.IO
Imports System.Net

Friend Class ApiClient

    Private authRequest As TokenRequest

    Private LogPath As String

    Sub New(base_address As String, client_id As String, client_secret As String, audience As String, grant_type As String, connectionUrl As String)
        ' The date is read once here, so a client built on one day keeps writing to that day's
        ' file after midnight; the Logs folder must already exist or AppendAllText throws.
        LogPath = String.Format(AppDomain.CurrentDomain.BaseDirectory + "\Logs\TelriLinRequests_({0}).txt", DateTime.Today.ToString("dd-MM-yyyy"))

        ' ApiBaseUrl and TokenUrl are JsonIgnore fields, so the token body carries only client_id,
        ' client_secret, audience and grant_type.
        authRequest = New TokenRequest()
        authRequest.ApiBaseUrl = base_address
        authRequest.client_id = client_id
        authRequest.client_secret = client_secret
        authRequest.audience = audience
        authRequest.grant_type = grant_type
        authRequest.TokenUrl = connectionUrl
    End Sub

    Public Function SendAuthorizedPost(request As LoanDocument) As ApiResponse2

        Dim apiResult As ApiResponse2 = New ApiResponse2()

        ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
        ' A new token is fetched on every post; an exception from the token call leaves this
        ' method before any loan request is built.
        Dim authToken As String = GetAuthenticationBearer().access_token

        Dim restClient As RestClient = New RestClient(authRequest.ApiBaseUrl)
        Dim restRequest As RestRequest = New RestRequest(authRequest.ApiBaseUrl + "/credit-requests", Method.POST)

        'add headers
        restRequest.AddHeader("content-type", "application/json")
        restRequest.AddHeader("Authorization", "Bearer " & authToken)

        Dim serializerSettings As New JsonSerializerSettings
        ' Null fields of the loan document are left out of the JSON instead of being sent as null.
        serializerSettings.NullValueHandling = NullValueHandling.Ignore

        'define parameter
        restRequest.AddParameter("application/json", JsonConvert.SerializeObject(request, serializerSettings), ParameterType.RequestBody)

        Dim ApiErrors = New List(Of String) 'errors from the BE Api or RestSharp

        'Execute request
        Dim restResponse As IRestResponse = restClient.Execute(restRequest)
        ' Logged before any status handling, so every outcome is recorded, including status 0
        ' where no response body exists.
        File.AppendAllText(LogPath, DateTime.Now.ToString() + " - " + restResponse.StatusCode.ToString() + " - " + restResponse.Content + vbNewLine)

        ' 202 Accepted leaves both lists Nothing; statuses outside the listed cases, such as 200
        ' or 3xx, also fall through with only the status code set below.
        Select Case restResponse.StatusCode
            Case HttpStatusCode.Accepted
                'Everything went fine
            Case 400 To 499
                apiResult.StatusCode = restResponse.StatusCode

                Dim validationMessages = New List(Of String)

                'deserialize bad request error(s)
                ' An empty or non-JSON body leaves the list Nothing; the body is in the log.
                Dim ApiErrorList As ApiResponse = Nothing
                Try
                    ApiErrorList = JsonConvert.DeserializeObject(Of ApiResponse)(restResponse.Content)
                Catch ex As JsonException
                End Try

                ' Only a body whose type is "validation_errors" and that has an errors list
                ' produces messages; any other 4xx body leaves _validationMessages Nothing.
                If ApiErrorList IsNot Nothing AndAlso ApiErrorList.type = "validation_errors" AndAlso ApiErrorList.errors IsNot Nothing Then
                    For Each [error] In ApiErrorList.errors
                        validationMessages.Add([error].message)
                    Next
                    apiResult._validationMessages = validationMessages
                End If

            ' Status 0 means no HTTP response came back, for example a connection failure;
            ' RestSharp's ErrorMessage gives the reason and TeC-001 marks the case.
            Case 0
                apiResult.StatusCode = "TeC-001"
                ApiErrors.Add(restResponse.ErrorMessage)

                apiResult._errorDetails = ApiErrors
            Case 500 To 599
                'server error

                ApiErrors.Add(restResponse.StatusDescription)
                apiResult._errorDetails = ApiErrors
        End Select

        'store the general status code, whether the request fails or works; no answer keeps TeC-001
        If restResponse.StatusCode <> 0 Then apiResult.StatusCode = restResponse.StatusCode
        Return apiResult
    End Function


    Private Function GetAuthenticationBearer() As AccessTokenResponse
        ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
        'Calling authentication
        Dim restClient As New RestClient(authRequest.TokenUrl)
        Dim restRequest As New RestRequest("/token", Method.POST)

        Dim serializerSettings As New JsonSerializerSettings
        serializerSettings.NullValueHandling = NullValueHandling.Ignore

        ' Clearing the parameters first means the JSON body and content-type header are the only
        ' ones sent.
        restRequest.Parameters.Clear()
        restRequest.AddParameter("application/json", JsonConvert.SerializeObject(authRequest, serializerSettings), ParameterType.RequestBody)
        restRequest.AddHeader("content-type", "application/json")

        'Execute
        Dim restResponse As IRestResponse = restClient.Execute(restRequest)

        ' Only 201 Created counts as success; any other status, even 200 OK, throws.
        If restResponse.StatusCode = HttpStatusCode.Created Then
        Else
            Throw New Exception("Error creating Evrora access token")
        End If
        Return JsonConvert.DeserializeObject(Of AccessTokenResponse)(restResponse.Content)

    End Function
End Class
