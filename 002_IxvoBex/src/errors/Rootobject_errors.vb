' Error body types with plain fields: a response id plus _Error entries holding a code, a message
' and property names.
Namespace errors
Public Class Rootobject
    Public errorResponseId As String
    Public errors As List(Of _Error)
End Class

Public Class _Error
    Public code As String
    Public message As String
    Public involvedProperties As List(Of String)
End Class

End Namespace
