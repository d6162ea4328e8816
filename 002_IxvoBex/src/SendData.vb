' Containers with plain fields: a request with its message type, API endpoint settings, a remark
' text, and an outcome flag with error text.
Imports IxvoBex.Ralvavik
Public Class SendData
    Public request As ApplicationRequest
    Public messageType As String
    Public fdnVerkeerData As FdnVerkeerData
End Class

Public Class RalvavikAccessControl
    Public apiUrl As String
    Public apiKey As String
    Public businessPartnerId As String
End Class

Public Class Remark
    Public text As String
End Class

Public Class Response
    Public ResponseValid As Boolean
    Public ErrorMessage As String
    Public ErrorCode As String
End Class
