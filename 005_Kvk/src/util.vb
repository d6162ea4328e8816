''' <summary>
''' Static helpers for settings files and for reversible text scrambling. ReadINI reads a key
''' through WinApi.GetPrivateProfileString into a 500-character buffer and returns sDefault when the
''' result is empty, so a stored empty value also yields the default. WriteIni passes sDefault as
''' the value to write and returns False only if that call throws. SimpleCrypt moves each character
''' code by 128, up if below 128 and down if above, so "A" (65) becomes 193 and a second pass turns
''' it back into 65.
''' </summary>
Public Class util
    Public Shared Function ReadINI(ByVal sFile As String, ByVal sSection As String, ByVal sKey As String, ByVal sDefault As String) As String
        Dim sRet As Text.StringBuilder = New Text.StringBuilder(500)
        WinApi.GetPrivateProfileString(sSection, sKey, "", sRet, sRet.Capacity, sFile)
        Dim returnValue As String = sRet.ToString()

        If Len(returnValue) = 0 Then returnValue = sDefault

        Return returnValue
    End Function
    Public Shared Function WriteIni(ByVal sFile As String, ByVal sSection As String, ByVal sKey As String, ByVal sDefault As String) As Boolean
        Try
            WinApi.WritePrivateProfileString(sSection, sKey, sDefault, sFile)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    Public Shared Function SimpleCrypt(ByVal Text As String) As String
        Dim sKonv As String = ""
        Dim iTmp As Integer
        For iTmp = 1 To Len(Text)
            If Asc(Mid$(Text, iTmp, 1)) < 128 Then
                sKonv = Asc(Mid$(Text, iTmp, 1)) + 128
            ElseIf Asc(Mid$(Text, iTmp, 1)) > 128 Then
                sKonv = Asc(Mid$(Text, iTmp, 1)) - 128
            End If
            Mid$(Text, iTmp, 1) = Chr(sKonv)
        Next
        Return Text
    End Function
End Class
