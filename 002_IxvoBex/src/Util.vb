' Contains a container for a status, error body and message, plus shared helpers. IniReader reads
' and writes INI values through IniFile's profile-string calls and offers a character-flipping
' transform.
Imports System.Runtime.CompilerServices
Imports System.Text
Imports IxvoBex.errors

Public Class remarkResponse
    Public statusCode As String
    ''' <summary>
    ''' Rootobject here resolves to IxvoBex.errors.Rootobject through the Imports.
    ''' </summary>
    Public errors As Rootobject
    Public message As String
End Class

Public Class IniReader

#Region "INI"


    ''' <summary>
    ''' Gets INI setting
    ''' </summary>
    Public Shared Function ReadINI(ByVal sFile As String, ByVal sSection As String,
  ByVal sKey As String, ByVal sDefault As String) As String

        Dim sBuffer As New StringBuilder(500)
        Dim sTemp As String

        ' String.Empty is passed as the API default, so a missing key and a key with an empty
        ' value both fall back to sDefault. Values longer than the buffer's 500-character capacity
        ' are cut short.
        IniFile.GetPrivateProfileString(sSection, sKey, String.Empty, sBuffer, sBuffer.Capacity, sFile)
        sTemp = sBuffer.ToString()
        If Len(sTemp) = 0 Then sTemp = sDefault
        ReadINI = sTemp

    End Function

    ''' <summary>
    ''' Writes string to INI
    ''' </summary>
    Public Shared Function WriteIni(ByVal sFile As String, ByVal sSection As String,
 ByVal sKey As String, ByVal sValue As String) As Boolean
        Try
            IniFile.WritePrivateProfileString(sSection, sKey, sValue, sFile)
            ' Returns True whenever the call finishes without an exception.
            WriteIni = True
        Catch
            WriteIni = False
        End Try
    End Function
#End Region

    ''' <summary>
    ''' Each character below code 128 is raised by 128 and each above it lowered by 128; for example
    ''' 'A' (65) becomes Chr(193).
    ''' </summary>
    Public Shared Function SimpleCrypt(Text As String) As String
        Dim i As Integer
        Dim [Char] As String = String.Empty

        For i = 1 To Len(Text) Step 1
            If Asc(Mid(Text, i, 1)) < 128 Then
                [Char] = Asc(Mid(Text, i, 1)) + 128
            ElseIf Asc(Mid(Text, i, 1)) > 128 Then
                [Char] = Asc(Mid(Text, i, 1)) - 128
            End If
            ' The Mid statement overwrites the character in place. It changes only the local copy,
            ' because Text is passed ByVal.
            Mid(Text, i, 1) = Chr(CInt([Char]))
        Next
        Return Text
    End Function


End Class
