''' <summary>
''' Reference, channel, status and source strings with an untyped payload object that can carry any
''' value.
''' </summary>
Public NotInheritable Class ContactDetails2
    Public Reference As String
    Public Channel As String
    Public Payload As Object
    Public Status As String
    Public Source As String
End Class
