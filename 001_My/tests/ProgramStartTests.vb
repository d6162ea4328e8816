Imports System.IO

Public Class ProgramStartTests
    ''' <summary>
    ''' App.exe started with a run type, the separator and a case id (all digits under the stand-in)
    ''' reads the INI at start, then stops in OfferWorkflow.Run on the hidden key of the ApiBaseUrl
    ''' setting, before it writes a line to its log.
    ''' </summary>
    <Fact>
    Public Sub StartStopsOnTheHiddenSettingsKeyBeforeLogging()
        Dim built As String = Path.GetDirectoryName(GetType(IniReader).Assembly.Location)
        Dim runDir As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(runDir)
        Try
            For Each name In {"App.exe", "App.exe.config", "Newtonsoft.Json.dll", "RestSharp.dll", "libkernel32.so"}
                File.Copy(Path.Combine(built, name), Path.Combine(runDir, name))
            Next
            Dim start As New ProcessStartInfo("mono", "App.exe 309514372309510209" & "42") With {
                .WorkingDirectory = runDir, .UseShellExecute = False, .RedirectStandardError = True, .RedirectStandardOutput = True}

            Dim app As Process = Process.Start(start)
            Dim errors As String = app.StandardError.ReadToEnd()
            app.WaitForExit()

            Assert.NotEqual(0, app.ExitCode)
            Assert.Contains("SettingsPropertyNotFoundException: 309498023", errors)
            Assert.Contains("OfferWorkflow.Run", errors)
            Assert.False(File.Exists(Path.Combine(runDir, "309513979")), "the log was written")
            Assert.Equal(5, Directory.GetFiles(runDir).Length)
        Finally
            Directory.Delete(runDir, True)
        End Try
    End Sub
End Class
