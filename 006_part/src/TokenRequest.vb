Imports Newtonsoft.Json

''' <summary>
''' Field names are sent verbatim as JSON keys, snake case included.
''' </summary>
Public Class TokenRequest

    <JsonIgnore> ' Excludes this field from serialization
    Public ApiBaseUrl As String
    Public client_id As String
    Public client_secret As String
    Public audience As String
    Public grant_type As String

    <JsonIgnore> ' Excludes this field from serialization
    Public TokenUrl As String
End Class
