''' <summary>
''' Stand-in for 001_My's hidden-string table: Resolve(n) hands back the number's own digits as
''' text (Resolve(309513731) = "309513731"). The program's real strings are not here.
''' </summary>
Public NotInheritable Class StringResolver
    Public Shared Function Resolve(id As Integer) As String
        Return id.ToString()
    End Function
End Class
