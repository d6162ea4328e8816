''' <summary>
''' Reply of LookupOffer: the numeric status, the message and the parsed requests.
''' </summary>
Public NotInheritable Class EvidenceBatch
    Public ResultCode As String
    Public Message As String
    Public Requests As RequestList
End Class
