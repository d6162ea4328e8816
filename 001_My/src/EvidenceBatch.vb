''' <summary>
''' Reply of LookupOffer: mx the numeric status, my the message, mz the parsed requests.
''' </summary>
Public NotInheritable Class EvidenceBatch
    Public mx As String
    Public my As String
    Public mz As RequestList

    Public ReadOnly Property ResultCode As String
        Get
            Return mx
        End Get
    End Property
End Class
