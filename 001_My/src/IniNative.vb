''' <summary>
''' The kernel32 INI calls IniReader uses: read (GetPrivateProfileString) and write
''' (WritePrivateProfileString).
''' </summary>
Friend NotInheritable Class IniNative
    Friend Declare Ansi Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (ByVal section As String, ByVal key As String, ByVal defaultValue As String, ByVal returnedValue As System.Text.StringBuilder, ByVal size As Integer, ByVal fileName As String) As Integer
    Friend Declare Ansi Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" (ByVal section As String, ByVal key As String, ByVal value As String, ByVal fileName As String) As Integer
End Class
