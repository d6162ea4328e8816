''' <summary>
''' Reads and writes the INI-style settings files through the Win32 profile calls.
''' </summary>
Public Class ConfigFile

    Private Declare Function GetPrivateProfileString Lib "kernel32" (ByVal section As String, ByVal key As String, ByVal defaultValue As String, ByVal returnedValue As Text.StringBuilder, ByVal size As Integer, ByVal fileName As String) As Integer
    Private Declare Function WritePrivateProfileString Lib "kernel32" (ByVal section As String, ByVal key As String, ByVal value As String, ByVal fileName As String) As Boolean

    Public Shared Function ReadValue(ByVal fileName As String, ByVal section As String, ByVal key As String, ByVal defaultValue As String) As String

        Dim buffer As New Text.StringBuilder(500)
        Dim value As String

        GetPrivateProfileString(section, key, String.Empty, buffer, buffer.Capacity, fileName)
        value = buffer.ToString()

        ' A missing key and a key with an empty value both give the default.
        If value.Length = 0 Then value = defaultValue

        Return value

    End Function

    Public Shared Function WriteValue(ByVal fileName As String, ByVal section As String, ByVal key As String, ByVal value As String) As Boolean

        Return WritePrivateProfileString(section, key, value, fileName)

    End Function

End Class
