''' <summary>
''' Wraps a single string that is Nothing by default.
''' </summary>
Public NotInheritable Class TextHolder
    Public Text As String
End Class
