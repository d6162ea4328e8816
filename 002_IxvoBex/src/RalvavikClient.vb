Imports RestSharp
Imports Newtonsoft.Json
Imports System.Net
Imports IxvoBex.Ralvavik

''' <summary>
''' Calls the lender's application service: POST api/applications, PUT api/applications/{id} and
''' POST api/applications/{id}/remarks, with the apiKey and businessPartnerId in the headers.
''' </summary>
Friend Class RalvavikClient

    ''' <summary>
    ''' Holds the endpoint, API key and business partner id set once in the constructor; Execute
    ''' reads all three on every request.
    ''' </summary>
    Private access As RalvavikAccessControl
    Private viaApi As Boolean

    Sub New(endpoint As String, businessPartnerId As String, apiKey As String, fApi As Boolean)
        access = New RalvavikAccessControl()
        access.apiUrl = endpoint
        access.businessPartnerId = businessPartnerId
        access.apiKey = apiKey
        viaApi = fApi
    End Sub

    ''' <summary>
    ''' Passes Nothing as the id, so a new application gets its id only from the applicationId
    ''' response header.
    ''' </summary>
    Public Function CreateApplication(request As ApplicationRequest) As ApiResponse
        Return SendApplication(New RestRequest("api/applications", Method.POST), request, Nothing)
    End Function

    Public Function UpdateApplication(request As ApplicationRequest, applicationId As String) As ApiResponse
        ' The id is appended to the path as given, and it stays in the result unless the response
        ' carries an applicationId header.
        Return SendApplication(New RestRequest("api/applications/" & applicationId, Method.PUT), request, applicationId)
    End Function

    ''' <summary>
    ''' Turns a RestSharp response into an ApiResponse: 204 fills applicationId, 4xx, 5xx and 0 fill
    ''' rootobjectErros, and any other status sets only StatusCode.
    ''' </summary>
    Private Function SendApplication(restRequest As RestRequest, request As ApplicationRequest, applicationId As String) As ApiResponse
        Dim apiResult As ApiResponse = New ApiResponse()
        Dim restResponse As IRestResponse = Execute(restRequest, request)

        ' HttpStatusCode is an Integer enum, so the numeric ranges below match it directly, e.g.
        ' 404 falls in 400 To 499.
        Select Case restResponse.StatusCode
            Case HttpStatusCode.NoContent
                'Everything went fine; a new application's id comes in a header
                apiResult.applicationId = applicationId
                For Each header In restResponse.Headers
                    ' The header name is compared case-sensitively, and if several match, the last
                    ' one wins.
                    If header.Name = "applicationId" Then apiResult.applicationId = header.Value
                Next
            Case 400 To 499
                'deserialize bad request error(s)
                apiResult.rootobjectErros = JsonConvert.DeserializeObject(Of RootobjectErros)(restResponse.Content)
            ' RestSharp reports 0 when no HTTP reply arrived at all, so the transport error text
            ' is the only message available.
            Case 0
                apiResult.rootobjectErros = ErrorList(restResponse.ErrorMessage)
            Case 500 To 599
                'server error
                apiResult.rootobjectErros = ErrorList(restResponse.StatusDescription)
        End Select

        'store the general status code, whether the request fails or works
        apiResult.StatusCode = CInt(restResponse.StatusCode).ToString()
        Return apiResult
    End Function

    ''' <summary>
    ''' Posts one remark and returns the numeric status as text, plus a message: the status
    ''' description, the first lender error on 4xx, or the transport error on 0.
    ''' </summary>
    Public Function SubmitRemark(applicationId As String, remark As Remark) As remarkResponse
        Dim remarkResult As New remarkResponse
        Dim restResponse As IRestResponse = Execute(New RestRequest("api/applications/" & applicationId & "/remarks", Method.POST), remark)

        remarkResult.statusCode = CInt(restResponse.StatusCode).ToString()
        remarkResult.message = restResponse.StatusDescription
        Select Case restResponse.StatusCode
            Case 400 To 499
                remarkResult.errors = JsonConvert.DeserializeObject(Of errors.Rootobject)(restResponse.Content)
                ' Each level of the parsed body may be missing, so all are checked before index 0
                ' is read.
                If remarkResult.errors IsNot Nothing AndAlso remarkResult.errors.errors IsNot Nothing AndAlso remarkResult.errors.errors.Count > 0 Then
                    remarkResult.message = remarkResult.errors.errors(0).message
                End If
            Case 0
                remarkResult.message = restResponse.ErrorMessage
        End Select
        Return remarkResult
    End Function

    ''' <summary>
    ''' Builds a new RestClient for every call and sends the body as JSON with the three headers;
    ''' callers interpret the response.
    ''' </summary>
    Private Function Execute(restRequest As RestRequest, body As Object) As IRestResponse
        ' ServicePointManager is process-wide, so this forces TLS 1.2 for every later connection
        ' in the process, not only this client's.
        ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
        Dim restClient As RestClient = New RestClient(access.apiUrl)

        'add headers
        restRequest.AddHeader("content-type", "application/json")
        restRequest.AddHeader("apiKey", access.apiKey)
        restRequest.AddHeader("businessPartnerId", access.businessPartnerId)

        Dim serializerSettings As New JsonSerializerSettings
        ' Ignoring nulls leaves unset properties out of the JSON instead of sending them as null.
        serializerSettings.NullValueHandling = NullValueHandling.Ignore

        'define parameter
        restRequest.AddParameter("application/json", JsonConvert.SerializeObject(body, serializerSettings), ParameterType.RequestBody)
        Return restClient.Execute(restRequest)
    End Function

    ''' <summary>
    ''' Wraps one message in the same shape as a deserialized 4xx body, so callers read transport
    ''' and server failures the same way as lender errors.
    ''' </summary>
    Private Shared Function ErrorList(message As String) As RootobjectErros
        Return New RootobjectErros With {.errors = New List(Of _Error) From {New _Error With {.message = message}}}
    End Function
End Class
