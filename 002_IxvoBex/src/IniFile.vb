Imports System.Text

''' <summary>
''' Win32 INI file calls (kernel32); section, key and file paths are passed straight through.
''' </summary>
Friend NotInheritable Class IniFile
    Public Declare Function GetPrivateProfileString Lib "kernel32" (ByVal section As String, ByVal key As String, ByVal defaultValue As String, ByVal returnedValue As StringBuilder, ByVal size As Integer, ByVal fileName As String) As Integer
    Public Declare Function WritePrivateProfileString Lib "kernel32" (ByVal section As String, ByVal key As String, ByVal value As String, ByVal fileName As String) As Boolean
End Class
