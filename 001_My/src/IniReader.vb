Public NotInheritable Class IniReader
    ''' <summary>
    ''' Reads into a 500-character buffer. An empty result returns aC, so a missing key and an empty
    ''' value both give aC.
    ''' </summary>
    Public Shared Function ReadIniValue(ByVal str As String, ByVal aC1 As String, ByVal aC2 As String, ByVal aC As String) As String
        Dim sb As New System.Text.StringBuilder(500)
        Dim compLen As Integer
        compLen = IniNative.GetPrivateProfileString(aC1, aC2, "", sb, sb.Capacity, str)
        Dim res As String = sb.ToString()
        If Len(res) = 0 Then res = aC
        Return res
    End Function
    Public Shared Function TryReadIniValue(ByVal str As String, ByVal aC1 As String, ByVal aC2 As String, ByVal aC As String) As Boolean
        Dim ret As Boolean
        Try
            Dim compLen As Integer
            ' Returns False only when this call throws. compLen is never checked.
            compLen = IniNative.WritePrivateProfileString(aC1, aC2, aC, str)
            ret = True
        Catch ex As Exception
            ret = False
        End Try
        Return ret
    End Function
    ''' <summary>
    ''' Moves each character across the 128 boundary, so 65 becomes 193 and 193 becomes 65. aC is
    ''' passed ByVal, so the caller's string is left unchanged.
    ''' </summary>
    Public Shared Function FlipHighBit(ByVal aC As String) As String
        Dim ak As String = String.Empty
        Dim i, length As Integer
        'dit is meer een encryptie dan een compressie
        length = Len(aC)
        For i = 1 To length
            If Asc(Mid(aC, i, 1)) < 128 Then
                ak = Asc(Mid(aC, i, 1)) + 128
            ElseIf Asc(Mid(aC, i, 1)) > 128 Then
                ak = Asc(Mid(aC, i, 1)) - 128
            End If
            ' The Mid statement overwrites the character in place in the local copy.
            Mid(aC, i, 1) = Chr(CInt(ak))
        Next i
        Return aC
    End Function
End Class
