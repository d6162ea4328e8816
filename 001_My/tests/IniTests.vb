Imports System.IO

Public Class IniTests
    ''' <summary>
    ''' IniReader's write and read go through IniNative's kernel32 calls to the stand-in; a key
    ''' that is not there gives the caller's default.
    ''' </summary>
    <Fact>
    Public Sub WritesThenReadsBackAndFallsBackToDefault()
        Dim file As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".ini")
        Try
            Assert.True(IniReader.TryWriteIniValue(file, "Database", "Server", "pg01"))
            Assert.Contains("Server=pg01", IO.File.ReadAllText(file))
            Assert.Equal("pg01", IniReader.ReadIniValue(file, "Database", "Server", "none"))
            Assert.Equal("none", IniReader.ReadIniValue(file, "Database", "Port", "none"))
        Finally
            IO.File.Delete(file)
        End Try
    End Sub
End Class
