Imports System.IO
Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Drives InstallerForm as the program builds it. Each test gets a working folder laid out as the
''' window reads it: the config under F:\Projekte\..\migration (the kernel32 stand-in maps '\' to
''' '/', so "F:" is a folder here), pq/PQ.dll with its ENV_ lines and the batch stand-in beside it
''' in pq/tf/FODs, the Kitchen stand-in in bin/, and the .wab file under pg.
''' </summary>
Public Class InstallerFormTests
    Implements IDisposable

    ''' <summary>
    ''' The samples and batch files are copied from this root into the working folder for each test.
    ''' </summary>
    Private ReadOnly _root As String = FindRoot(AppDomain.CurrentDomain.BaseDirectory)
    ''' <summary>
    ''' xUnit creates a new instance for every test, so each test gets its own empty temp folder.
    ''' </summary>
    Private ReadOnly _work As String = Path.Combine(Path.GetTempPath(), "mc-" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' Saved because the constructor switches the current directory to the working folder, and
    ''' Dispose must switch it back.
    ''' </summary>
    Private ReadOnly _previous As String = Environment.CurrentDirectory
    Private ReadOnly _dataRoot As String = Path.Combine(_work, "F:", "Projekte", "claude", "cms", "nornevia")
    ''' <summary>
    ''' The password file lives beside the test binary, not in the working folder, so Dispose
    ''' deletes it on its own; File.Delete does nothing when the file is absent.
    ''' </summary>
    Private ReadOnly _password As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, ".db-password")
    Private _form As InstallerForm

    Public Sub New()
        ' CreateDirectory also creates every missing parent, so this one call builds the whole
        ' data-root chain.
        Directory.CreateDirectory(Path.Combine(_dataRoot, "migration"))
        ' The sample's paths start at @RUN@, the working folder.
        File.WriteAllText(Path.Combine(_dataRoot, "migration", "config.toml"), File.ReadAllText(Sample("config.toml")).Replace("@RUN@", _work))
        Directory.CreateDirectory(Path.Combine(_work, "pq", "tf", "FODs"))
        File.Copy(Sample("PQ.dll"), Path.Combine(_work, "pq", "PQ.dll"))
        ' The batch script goes beside PQ.dll under tf/FODs.
        File.Copy(Path.Combine(_root, "stubs", "Batch", "runPostgresQLfod.bat"), Path.Combine(_work, "pq", "tf", "FODs", "runPostgresQLfod.bat"))
        Directory.CreateDirectory(Path.Combine(_work, "bin"))
        File.Copy(Path.Combine(_root, "stubs", "Batch", "Kitchen.bat"), Path.Combine(_work, "bin", "Kitchen.bat"))
        ' Created in advance so the copy of the .wab file below has a target folder.
        Directory.CreateDirectory(Path.Combine(_work, "pg", "tf", "FODs"))
        Directory.CreateDirectory(Path.Combine(_work, "logs"))
        ' Both log files are those the .wab names; the import test expects one log line for each.
        File.Copy(Sample("cms_live_100001010101.log"), Path.Combine(_work, "logs", "cms_live_100001010101.log"))
        File.Copy(Sample("cms_ak_100001010101.log"), Path.Combine(_work, "logs", "cms_ak_100001010101.log"))
        ' The form's relative paths, such as logs/..., resolve against this folder, so it must be
        ' set before Show.
        Environment.CurrentDirectory = _work
        ' The code's own spelling of the path: under MONO_IOMAP=all it lands in pg/tf/FODs.
        File.Copy(Sample("forwarder_cms_fm_to_gs.wab"), _work & "/pg\tf\FODs\forwarder_cms_fm_to_gs.wab")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The form is disposed first; after the directory is restored, the recursive delete
        ' removes everything the test created under the working folder.
        If _form IsNot Nothing Then _form.Dispose()
        Environment.CurrentDirectory = _previous
        File.Delete(_password)
        Directory.Delete(_work, True)
    End Sub

    <Fact>
    Public Sub LoadFillsTheWindowFromTheConfig()
        Show()

        ' Each expected value comes from the sample config, with @RUN@ already replaced by the
        ' working folder.
        Assert.Equal("postgres", _form.ServerPasswordBox.Text)
        Assert.Equal("cms_neu", _form.DatabaseNameBox.Text)
        Assert.Equal(_work & "/bin/Kitchen.bat", _form.SourceFileBox.Text)
        Assert.Equal("2019", _form.YearFromBox.Text)
        ' Each schema pair ends with CRLF, the last one included.
        Assert.Equal("cms_live;cms_live_sys" & vbCrLf & "cms_ak;cms_ak_sys" & vbCrLf, _form.ScriptBox.Text)
        Assert.Contains("create schema cms_neu", _form.SummaryBox.Text)
        ' And evaluates both sides, so both buttons must be enabled.
        Assert.True(_form.RunButton.Enabled And _form.InputPqButton.Enabled)
    End Sub

    <Fact>
    Public Sub EnvLinesFillHostAndPort()
        ' The sample config has no [database] host or port: they come from PQ.dll's ENV_ lines.
        Show()

        Assert.Equal("127.0.0.1", _form.ServerNameBox.Text)
        Assert.Equal("5432", _form.PortBox.Text)
    End Sub

    <Fact>
    Public Sub EditsAndCloseAreWrittenBack()
        Show()
        _form.DatabaseNameBox.Text = "cms_2021"
        _form.LibraryPathBox.Text = "other.dll"
        ' Closing the form triggers the write-back; the asserts below expect the lines joined by
        ' LF.
        _form.Close()

        Dim text As String = File.ReadAllText(Path.Combine(_dataRoot, "migration", "config.toml"))
        Assert.Contains("[[database]]" & vbLf & "password=postgres" & vbLf & "database=cms_2021", text)
        Assert.Contains("postgresql80_path=other.dll", text)
        Assert.Contains("[database]" & vbLf & "postgresql_host=127.0.0.1" & vbLf & "postgresql_port=5432", text)
    End Sub

    <Fact>
    Public Sub KitchenGetsItsArgumentsAndReleasesTheTool()
        ' The trailing line feed is trimmed when the secret is read, so the logged length counts
        ' only the letters (6).
        File.WriteAllText(_password, "geheim" & vbLf)
        Show()
        ' The tab is selected first so the button is on the visible page when it is clicked.
        Click(_form.DatabaseTab, _form.RunButton)

        ' The tool runs asynchronously, so the test polls until the log and the step text show it
        ' has finished.
        WaitFor(Function() _form.LogBox.Text.Contains("read, done") And _form.CurrentStepBox.Text = "Tool 'kitchen' freigegeben!")
        Assert.Contains("Kitchen: job '" & Path.Combine(_work, "pg") & "'", _form.LogBox.Text)
        Assert.Contains("Kitchen: password given (6 characters)", _form.LogBox.Text)
    End Sub

    <Fact>
    Public Sub StepStartsTheBatchOnlyWithAPassword()
        Show()
        ' HandleDmlFiles enables the step buttons; it stops at its hidden file name here.
        _form.Step3Button.Enabled = True
        ' With no library path set, the missing password is still what is reported.
        Dim library As String = _form.LibraryPathBox.Text
        ' Clearing the library path shows that the password check is reported before any library
        ' problem.
        _form.LibraryPathBox.Text = ""
        Click(_form.SqlTab, _form.Step3Button)
        Assert.Equal("Kein Password angegeben!", _form.ErrorBox.Text)
        ' An empty log shows that nothing was started before the password check failed.
        Assert.Equal("", _form.LogBox.Text)

        _form.LibraryPathBox.Text = library
        _form.PasswordBox.Text = "postgres"
        Click(_form.SqlTab, _form.Step3Button)

        ' Once a password is given, the batch runs, connects, and reports the flow that it did not
        ' run.
        WaitFor(Function() _form.LogBox.Text.Contains("connected to postgres") And _form.ErrorBox.Text.Contains("flow 'init_database' not run"))
        Assert.Contains("runPostgresQLfod: flow 'init_database'", _form.LogBox.Text)
    End Sub

    <Fact>
    Public Sub BackupRunsTheGivenPsqlCallsThroughTheBatch()
        Show()
        ' Enabled by hand, because the step that normally enables this button is not run here.
        _form.PrepareButton.Enabled = True
        _form.PasswordBox.Text = "postgres"
        Click(_form.SqlTab, _form.PrepareButton)

        ' The given psql command carries --encoding=UTF8, which psql does not know.
        WaitFor(Function() _form.ErrorBox.Text.Contains("unrecognized option '--encoding=UTF8'"))
        ' The full psql command line appears in the log before its error shows up in the error
        ' box.
        Assert.Contains("psql -d cms_dev -a -f /tf/cms_to_postgresql_schema.sql --encoding=UTF8", _form.LogBox.Text)
        ' The apply button is enabled even though the psql call failed.
        Assert.True(_form.ApplyButton.Enabled)
    End Sub

    <Fact>
    Public Sub SavedStatementsLeaveEmptySchemasInCmsDev()
        ' This works on a real local PostgreSQL server: cms_dev is dropped and recreated so every
        ' run starts empty.
        CreateCmsDev()
        ' A schema with one table is created first, to check that the saved statements empty it
        ' but keep it.
        Psql("cms_dev", "CREATE SCHEMA cms_live_sys; CREATE TABLE cms_live_sys.t (id int)")
        Show()
        Click(_form.ScriptTab, _form.RunScriptButton)

        Assert.Equal("OK", _form.CurrentStepBox.Text)
        Assert.Contains(vbTab & "drop schema cms_ak from cms_ak_sys", _form.LogBox.Text)
        ' psql -A separates columns with |, so the result reads as the sorted cms schemas, then
        ' the table count: both schemas remain and no tables are left.
        Assert.Equal("cms_ak_sys,cms_live_sys|0", Psql("cms_dev", "SELECT (SELECT string_agg(nspname, ',' ORDER BY nspname) FROM pg_namespace WHERE nspname LIKE 'cms%'), (SELECT count(*) FROM pg_tables WHERE schemaname LIKE 'cms%')"))
    End Sub

    <Fact>
    Public Sub FinalizeShowsTheServersErrorOnItsUseStatement()
        CreateCmsDev()
        Show()
        Click(_form.FinalizeTab, _form.FinalizeButton)

        ' Only begin is logged, because the use statement fails right after it.
        Assert.Equal("begin" & vbCrLf, _form.LogBox.Text)
        Assert.Contains("syntax error", _form.ErrorBox.Text)
        ' The step text stays empty because the step never completed.
        Assert.Equal("", _form.CurrentStepBox.Text)
    End Sub

    <Fact>
    Public Sub MigrationStartChecksTheYearsAndShowsTheServersError()
        CreateCmsDev()
        Show()
        _form.YearFromBox.Text = "2019a"
        ' Answer clicks through every message box and returns their texts: a non-numeric year
        ' gives the confirmation first and then the format error.
        Assert.Equal({"Sind Sie sicher?", "Eingabe der Jahreszahlen als Zahlen nötig (z.B. '2020')"}, Answer(Sub() Click(_form.GeneralTab, _form.ValidateYearsButton)))

        ' The given "use 2019;" is no PostgreSQL statement: the server's error shows in the Error box.
        _form.YearFromBox.Text = "2019"
        ' With a numeric year, only the confirmation appears before the statement is sent.
        Assert.Equal({"Sind Sie sicher?"}, Answer(Sub() Click(_form.GeneralTab, _form.ValidateYearsButton)))
        Assert.Equal("begin" & vbCrLf, _form.LogBox.Text)
        Assert.Contains("syntax error", _form.ErrorBox.Text)
    End Sub

    <Fact>
    Public Sub ImportLogsEachFileTheWabNames()
        Show()
        Click(_form.LogTab, _form.ImportButton)

        Assert.Equal("cms_live: AK wird in Datei 'logs/cms_live_100001010101.log' geWABt." & vbCrLf &
                     "cms_ak: AK wird in Datei 'logs/cms_ak_100001010101.log' NICHT geWABt!" & vbCrLf, _form.LogBox.Text)
        ' The progress value is 2, one step per log file the .wab names.
        Assert.Equal(2, _form.ImportProgress.Value)
    End Sub

    <Fact>
    Public Sub RenameSetsTheMarkerAndRewritesTheInitScript()
        ' The data root is read and written as a settings file: here it is one, without a config.
        Directory.Delete(_dataRoot, True)
        ' An empty file now stands where the data-root folder was, so the settings calls read and
        ' write that file.
        File.WriteAllText(_dataRoot, "")
        ' The script path is the first two characters of the base directory followed by the
        ' backslash path the form uses.
        Dim script As String = AppDomain.CurrentDomain.BaseDirectory.Substring(0, 2) & "\tf\cms_to_postgresql_init.sql"
        Dim folder As String = Path.GetDirectoryName(script)
        ' made ends at the topmost folder this test creates; for example, if only /a exists and
        ' the folder is /a/b/c, it ends at /a/b, so Finally removes only what the test added.
        Dim made As String = If(Directory.Exists(folder), Nothing, folder)
        Do While made IsNot Nothing AndAlso Not Directory.Exists(Path.GetDirectoryName(made))
            made = Path.GetDirectoryName(made)
        Loop
        Directory.CreateDirectory(folder)
        File.WriteAllText(script, "ALTER DATABASE cms_dev RENAME TO cms_alt;" & vbLf & "-- more" & vbLf)
        Try
            Show()
            _form.DatabaseNameBox.Text = "cms_2021"
            Click(_form.ConfigTab, _form.ApplyButton)

            Assert.Equal("ALTER DATABASE cms_dev RENAME TO cms_2021;" & vbLf & "-- more" & vbLf, File.ReadAllText(script))
            ' The data root is written as a settings file, with a key named [database] holding the
            ' new name.
            Assert.Equal("[[database]]" & vbLf & "database=postgres" & vbLf & "[database]=cms_2021" & vbLf, File.ReadAllText(_dataRoot))
            Assert.Equal("Datenbank umbenannt", _form.LogBox.Text)
        Finally
            File.Delete(script)
            If made IsNot Nothing Then Directory.Delete(made, True)
        End Try
    End Sub

    Private Sub Show()
        ' A fresh form for each call; the field keeps it so Dispose can dispose it.
        _form = New InstallerForm()
        _form.Show()
        ' Pumping messages once lets the Load handler and the first layout run before the asserts.
        Application.DoEvents()
    End Sub

    Private Sub Click(ByVal tab As TabPage, ByVal button As Button)
        _form.MainTabs.SelectedTab = tab
        ' PerformClick raises Click only if the button can be selected, which needs its tab page
        ' shown, so messages are pumped after the tab switch.
        Application.DoEvents()
        button.PerformClick()
    End Sub

    ' Answers each message box the action opens with Yes (or OK) and returns their texts, which
    ' Mono's message box keeps in msgbox_text.
    Private Function Answer(ByVal action As Action) As String()
        Dim texts As New List(Of String)
        ' A modal message box runs its own message loop, which still raises this timer's Tick, so
        ' the handler can answer boxes opened inside action.
        Using timer As New Timer With {.Interval = 50}
            AddHandler timer.Tick, Sub()
                                       ' ToArray takes a snapshot, because closing a box changes
                                       ' OpenForms during the loop.
                                       For Each box As Form In Application.OpenForms.Cast(Of Form)().ToArray()
                                           If box IsNot _form And box.DialogResult = DialogResult.None Then
                                               texts.Add(CStr(box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box)))
                                               ' Setting DialogResult on a modal form closes it,
                                               ' and action continues past the message box call.
                                               box.DialogResult = DialogResult.Yes
                                           End If
                                       Next
                                   End Sub
            timer.Start()
            ' The action runs inside the Using block so the timer is still running while its
            ' message boxes are open.
            action()
        End Using
        Return texts.ToArray()
    End Function

    Private Sub WaitFor(ByVal condition As Func(Of Boolean))
        ' Ten seconds at most; each pass sleeps 20 ms and then pumps messages so background output
        ' can reach the text boxes.
        Dim limit As DateTime = DateTime.Now.AddSeconds(10)
        Do Until condition() Or DateTime.Now > limit
            Threading.Thread.Sleep(20)
            Application.DoEvents()
        Loop
        ' The condition is checked once more, and a failure message shows the log and error boxes
        ' as they are at timeout.
        Assert.True(condition(), _form.LogBox.Text & "|" & _form.ErrorBox.Text)
    End Sub

    Private Function Sample(ByVal name As String) As String
        Return Path.Combine(_root, "007_part", "samples", name)
    End Function

    Private Shared Sub CreateCmsDev()
        Psql("postgres", "DROP DATABASE IF EXISTS cms_dev")
        Psql("postgres", "CREATE DATABASE cms_dev")
    End Sub

    Private Shared Function Psql(ByVal database As String, ByVal sql As String) As String
        ' -At prints bare values without headers or alignment, and ON_ERROR_STOP=1 turns any SQL
        ' error into a non-zero exit, which the assert below catches.
        Dim start As New ProcessStartInfo("psql", "-h 127.0.0.1 -p 5432 -U postgres -At -v ON_ERROR_STOP=1 -d " & database & " -c """ & sql & """")
        start.UseShellExecute = False
        start.RedirectStandardOutput = True
        Using run As Process = Process.Start(start)
            ' Output is read to the end before WaitForExit, so a full pipe cannot block the
            ' process.
            Dim output As String = run.StandardOutput.ReadToEnd().Trim()
            run.WaitForExit()
            Assert.Equal(0, run.ExitCode)
            Return output
        End Using
    End Function

    Private Shared Function FindRoot(ByVal folder As String) As String
        Do Until File.Exists(Path.Combine(folder, "Security.sln"))
            ' The separator is trimmed so GetDirectoryName moves to the parent rather than only
            ' removing the trailing separator.
            folder = Path.GetDirectoryName(folder.TrimEnd(Path.DirectorySeparatorChar))
        Loop
        Return folder
    End Function

End Class
