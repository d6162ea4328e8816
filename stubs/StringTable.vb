' Stand-in for the hidden-string table of 007_part (StringTable.gu). It decodes nothing: gu(n)
' hands back the number's own digits as text, gu(1143027268) = "1143027268". A job that needs
' the real string stops where such a digits-only text is used as a file name or pattern.
Public Class StringTable

    Public Shared Function gu(ByVal number As Integer) As String

        Return number.ToString()

    End Function

End Class
