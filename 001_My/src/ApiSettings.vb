''' <summary>
''' Connection values of LoanApiClient: mo the base URL, mp and mq the two sign-in values, mr the
''' token URL. Password and UserName hand back mp and mq, which LoadProfileLookup sets.
''' </summary>
Public NotInheritable Class ApiSettings
    Public mo As String
    Public mp As String
    Public mq As String
    Public mr As String

    Public ReadOnly Property Password As String
        Get
            Return mp
        End Get
    End Property

    Public ReadOnly Property UserName As String
        Get
            Return mq
        End Get
    End Property
End Class
