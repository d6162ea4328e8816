Public NotInheritable Class IniReader
    ''' <summary>
    ''' Reads into a 500-character buffer. An empty result returns defaultValue, so a missing key and
    ''' an empty value both give defaultValue.
    ''' </summary>
    Public Shared Function ReadIniValue(ByVal fileName As String, ByVal section As String, ByVal key As String, ByVal defaultValue As String) As String
        Dim sb As New System.Text.StringBuilder(500)
        IniNative.GetPrivateProfileString(section, key, "", sb, sb.Capacity, fileName)
        Dim res As String = sb.ToString()
        If Len(res) = 0 Then res = defaultValue
        Return res
    End Function
    Public Shared Function TryWriteIniValue(ByVal fileName As String, ByVal section As String, ByVal key As String, ByVal value As String) As Boolean
        Dim ret As Boolean
        Try
            ' Returns False only when this call throws. Its return value is never checked.
            IniNative.WritePrivateProfileString(section, key, value, fileName)
            ret = True
        Catch ex As Exception
            ret = False
        End Try
        Return ret
    End Function
    ''' <summary>
    ''' Moves each character across the 128 boundary, so 65 becomes 193 and 193 becomes 65. text is
    ''' passed ByVal, so the caller's string is left unchanged.
    ''' </summary>
    Public Shared Function FlipHighBit(ByVal text As String) As String
        Dim code As String = String.Empty
        Dim i, length As Integer
        'dit is meer een encryptie dan een compressie
        length = Len(text)
        For i = 1 To length
            If Asc(Mid(text, i, 1)) < 128 Then
                code = Asc(Mid(text, i, 1)) + 128
            ElseIf Asc(Mid(text, i, 1)) > 128 Then
                code = Asc(Mid(text, i, 1)) - 128
            End If
            ' The Mid statement overwrites the character in place in the local copy.
            Mid(text, i, 1) = Chr(CInt(code))
        Next i
        Return text
    End Function
End Class
