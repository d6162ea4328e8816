''' <summary>
''' A stored secret is a file of that name beside the program; its text, without the line end,
''' is the secret.
''' </summary>
Public Class CredentialStore

    Public Shared Function Read(ByVal name As String) As String

        Dim fileName As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, name)

        If IO.File.Exists(fileName) Then
            Return IO.File.ReadAllText(fileName).TrimEnd(ControlChars.Cr, ControlChars.Lf)
        End If

        Return String.Empty

    End Function

End Class
