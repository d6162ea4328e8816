' Sets up and drives a database migration from a Windows Forms window. On load it reads paths,
' credentials, years, host and port, and a numbered list of schema statements from a config file
' through ConfigFile, fills the boxes, and enables buttons from what is filled in. Buttons either
' start an external program or batch file, or open ODBC connections to a local PostgreSQL server
' and run SQL. Child output and error lines come back on pool threads and are marshalled to LogBox
' and ErrorBox through the LineHandler delegates. TextChanged and FormClosing handlers write box
' values straight back to the config, so setting a box in code also saves it.
Imports System.ComponentModel
Imports System.Threading
Imports System.Data.Odbc
Imports System.Text.RegularExpressions

Partial Public Class InstallerForm

    ''' <summary>
    ''' Filled by LoadEnvironmentVariables, one entry per ENV_ line. A later line with the same key overwrites
    ''' an earlier one. Every process started by StartProcess gets these entries.
    ''' </summary>
    Private _environmentVariables As New Dictionary(Of String, String)

    ''' <summary>
    ''' Set once in OnFormLoad. Every ConfigFile call reads or writes through one of these two
    ''' paths, so they must be set before any other handler runs.
    ''' </summary>
    Private _dataRoot As String
    Private _configPath As String
    ''' <summary>
    ''' Read in OnFormLoad and used only to fill ServerPasswordBox and the message text. The ODBC
    ''' methods read the password from the config again each time.
    ''' </summary>
    Private _serverPassword As String

    ''' <summary>
    ''' One entry per kitchen_paramN value, in index order. ExecuteSavedStatements expects each
    ''' entry as "source;schema".
    ''' </summary>
    Private _pendingStatements As New List(Of String)

    ''' <summary>
    ''' Delegate instances passed to Invoke from the reader threads, so that AppendLog and
    ''' AppendError run on the UI thread.
    ''' </summary>
    Public OutputWriter As New LineHandler(AddressOf AppendLog)
    Public ErrorWriter As New LineHandler(AddressOf AppendError)

    Public Sub New()

        InitializeComponent()

        ' Wired at run time after InitializeComponent has created the buttons, not through a
        ' Handles clause.
        AddHandler DefaultFlowButton.Click, AddressOf HandleDmlFiles
        AddHandler InputPqButton.Click, AddressOf HandleTables

    End Sub

    Private Sub BrowseSourceFile(ByVal sender As Object, ByVal e As EventArgs) Handles BrowseSourceButton.Click

        Dim dialog As New OpenFileDialog
        Dim initialDirectory As String
        Dim result As System.Windows.Forms.DialogResult

        If SourceFileBox.Text.Length > 0 Then
            ' Opens the dialog in the folder of the file picked last time.
            initialDirectory = IO.Path.GetDirectoryName(SourceFileBox.Text)
        Else
            initialDirectory = AppDomain.CurrentDomain.BaseDirectory
        End If

        With dialog
            .InitialDirectory = initialDirectory
            .Filter = " (*.exe)|*.exe|Alle Dateien|*.*"
            .FilterIndex = 1
            .Title = " auswählen"
            .Multiselect = False
        End With

        result = dialog.ShowDialog

        If result = System.Windows.Forms.DialogResult.OK Then

            SourceFileBox.Text = dialog.FileName
            ' Run needs both a target folder and a source file. With Boolean operands, And gives
            ' the same result as AndAlso here.
            Me.RunButton.Enabled = TargetFolderBox.Text.Length > 0 And SourceFileBox.Text.Length > 0
            ' The years button stays enabled only while the toml file under tf next to the
            ' executable is absent and Run is enabled.
            Me.ValidateYearsButton.Enabled = Not System.IO.File.Exists(AppDomain.CurrentDomain.BaseDirectory & "\tf\cms_to_postgresql.toml") And Me.RunButton.Enabled

        End If

        dialog.Dispose()
        dialog = Nothing

    End Sub

    ''' <summary>
    ''' Order matters here. The config paths come first, then the password and database name, then
    ''' the summary, tool paths, button states, ENV_ entries, years, host and port, the drive
    ''' labels, and last the statement list.
    ''' </summary>
    Private Sub OnFormLoad(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load

        Dim value As String
        Dim message As String

        ' One specific machine and user account get a different drive root. In both branches the
        ' config path is migration\config.toml under that root.
        If Environment.MachineName = "DEVPC-01" And Environment.UserName = "dev.user" Then
            _dataRoot = "C:\MCP\claude\cms\nornevia"
            _configPath = "C:\MCP\claude\cms\nornevia\migration\config.toml"
        Else
            _dataRoot = "F:\Projekte\claude\cms\nornevia"
            _configPath = "F:\Projekte\claude\cms\nornevia\migration\config.toml"
        End If

        ' When the password read back equals the fallback argument, a value from _dataRoot is
        ' copied into the config and shown in the box.
        If ConfigFile.ReadValue(_configPath, "[database]", "password", "dev.user") = "dev.user" Then
            _serverPassword = ConfigFile.ReadValue(_dataRoot, "[database]", "[database]", "dev.user")
            ConfigFile.WriteValue(_configPath, "[database]", "password", _serverPassword)
            ServerPasswordBox.Text = _serverPassword
        End If

        ' Setting the text fires SaveServerPassword, which writes the value straight back under
        ' [database]/password.
        ServerPasswordBox.Text = ConfigFile.ReadValue(_configPath, "[database]", "password", "dev.user")
        ' Setting this text fires SaveDatabaseName, which writes the name back and rebuilds the
        ' summary.
        DatabaseNameBox.Text = ConfigFile.ReadValue(_configPath, "[database]", "database", String.Empty)

        ' When the database key under _dataRoot is "postgres", the form only shows setup
        ' instructions and then stops the process with End. Nothing after this runs, and
        ' FormClosing is not raised, so SaveSettings does not write anything. ApplyDatabaseName
        ' writes exactly this value, so the next start takes this branch.
        If ConfigFile.ReadValue(_dataRoot, "[database]", "database", "") = "postgres" Then

            _serverPassword = ConfigFile.ReadValue(_configPath, "[database]", "password", "dev.user")

            message = "Um die Datenbank für das von Ihnen nicht genutzte DBM-System"
            message &= vbCrLf
            message &= "anzulegen, rufe die Datei tf\create_empty_postgres_db.bat auf!"
            message &= vbCrLf
            message &= "Verwenden Sie Username 'nornevia' und Password '" & _serverPassword & "'." & vbCrLf
            message &= "Datenbankname 'cms_dev' verwenden!"

            MsgBox(message)
            End

        Else
            ' Fills the two SQL preview boxes from the current database name.
            Me.BuildSummary()

        End If

        TargetFolderBox.Text = ConfigFile.ReadValue(_configPath, "[fod]", "postgresql_path", String.Empty)
        SourceFileBox.Text = ConfigFile.ReadValue(_configPath, "[fod]", "pdi_path", String.Empty)

        If SourceFileBox.Text.Length = 0 Then

            ' Fallback path to Kitchen.bat under the folder stored in the user key of _dataRoot.
            ' It is taken only if that file exists.
            value = ConfigFile.ReadValue(_dataRoot, "[database]", "user", "") & "\tf\pdi\7.2.0-GA\Data Integration\Kitchen.bat"

            If IO.File.Exists(value) Then
                SourceFileBox.Text = value
            End If

        End If

        ' Library path taken from the config; otherwise a fixed bin directory if it exists;
        ' otherwise empty.
        value = ConfigFile.ReadValue(_configPath, "[fod]", "postgresql80_path", String.Empty)

        If value.Length = 0 Then

            value = "C:\fod\postgresql\8.2\bin"

            If Not IO.Directory.Exists(value) Then
                value = String.Empty
            End If

        End If

        LibraryPathBox.Text = value

        ' The same enable rules as in the browse handlers. InputPqButton also needs a library
        ' path.
        RunButton.Enabled = TargetFolderBox.Text.Length > 0 And SourceFileBox.Text.Length > 0
        Me.InputPqButton.Enabled = LibraryPathBox.Text.Length > 0 And RunButton.Enabled
        Me.ValidateYearsButton.Enabled = True

        If LibraryPathBox.Text.Length > 0 Then
            ' ENV_ lines may set PortBox and ServerNameBox here. The reads of host and port below
            ' run later, so at load the config values overwrite the ENV_ values.
            Me.LoadEnvironmentVariables(LibraryPathBox.Text)
        End If

        YearFromBox.Text = ConfigFile.ReadValue(_configPath, "[migration]", "cms_from", "2020")
        YearToBox.Text = ConfigFile.ReadValue(_configPath, "[migration]", "cms_to", "2020")

        ' These keys use the section name "database" without brackets. SaveServerName and SavePort
        ' write the same names, so the values round-trip.
        ServerNameBox.Text = ConfigFile.ReadValue(_configPath, "database", "postgresql_host", "")
        PortBox.Text = ConfigFile.ReadValue(_configPath, "database", "postgresql_port", "")

        ' Takes the first two characters of the base directory as the drive. With base "D:\app\"
        ' the label reads "D:\tf\cms_to_postgresql_init.sql".
        Me.BaseDriveLabel.Text = AppDomain.CurrentDomain.BaseDirectory.Substring(0, 2) & "\tf\cms_to_postgresql_init.sql"
        Me.TargetDriveLabel.Text = AppDomain.CurrentDomain.BaseDirectory.Substring(0, 2) & "\tf\cms_to_postgresql_init.sql"

        ' Runs last, so ScriptBox is filled after every other box has been set.
        Me.LoadSqlStatements()

    End Sub

    ''' <summary>
    ''' Reads kitchen_param1, kitchen_param2 and so on until the first empty value, so a gap ends
    ''' the list. With params 1, 2 and 4, only 1 and 2 are loaded. Each value is appended both to
    ''' ScriptBox and to _pendingStatements, so a second call would add duplicates. Always returns
    ''' True.
    ''' </summary>
    Private Function LoadSqlStatements() As Boolean

        Dim index As Integer = 1
        Dim statement As String

        statement = ConfigFile.ReadValue(_configPath, "[migration]", "kitchen_param" & index.ToString, String.Empty)

        Do While statement.Length > 0

            Me.ScriptBox.Text &= statement & vbCrLf

            _pendingStatements.Add(statement)

            index = index + 1
            statement = ConfigFile.ReadValue(_configPath, "[migration]", "kitchen_param" & index.ToString, String.Empty)

        Loop

        Return True

    End Function

    ''' <summary>
    ''' Returns False when the file does not exist and True otherwise, even if no line matched.
    ''' </summary>
    Private Function LoadEnvironmentVariables(ByVal fileName As String) As Boolean

        Dim parts() As String
        Dim line As String

        If System.IO.File.Exists(fileName) Then

            For Each line In System.IO.File.ReadAllLines(fileName)

                ' A line must be longer than the four-character prefix. The prefix test is
                ' case-insensitive through ToUpper, but the key keeps its original case.
                If line.Length > 4 Then
                    If line.ToUpper.Substring(0, 4) = "ENV_" Then

                        ' Split breaks at every '='. "ENV_A=b=c" stores key "A" with value "b". A
                        ' line without '=' has no parts(1), and the exception leaves the method.
                        parts = line.Substring(4).Split("="c)
                        _environmentVariables(parts(0)) = parts(1)

                        ' These key comparisons are case-sensitive, so "fod_postgresql_port" is
                        ' stored but does not update the box.
                        If parts(0) = "FOD_POSTGRESQL_PORT" Then
                            PortBox.Text = parts(1)
                        End If

                        If parts(0) = "FOD_POSTGRESQL_HOST" Then
                            ServerNameBox.Text = parts(1)
                        End If

                    End If
                End If

            Next

            Return True

        Else
            Return False

        End If

    End Function

    Private Sub BrowseTargetFolder(ByVal sender As Object, ByVal e As EventArgs) Handles BrowseFolderButton.Click

        If Me.FolderDialog.ShowDialog = System.Windows.Forms.DialogResult.OK Then

            TargetFolderBox.Text = Me.FolderDialog.SelectedPath

            Me.RunButton.Enabled = TargetFolderBox.Text.Length > 0 And SourceFileBox.Text.Length > 0
            Me.InputPqButton.Enabled = LibraryPathBox.Text.Length > 0 And RunButton.Enabled
            ' Here the file checked is cms_to_postgresql_pdi.bat, while BrowseSourceFile checks
            ' the toml file.
            Me.ValidateYearsButton.Enabled = Not System.IO.File.Exists(AppDomain.CurrentDomain.BaseDirectory & "\tf\cms_to_postgresql_pdi.bat") And Me.RunButton.Enabled

        End If

    End Sub

    ''' <summary>
    ''' Saves only the three tool paths and the database name. Host, port and password are saved on
    ''' each text change, and the years only when they are validated.
    ''' </summary>
    Private Sub SaveSettings(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing

        ConfigFile.WriteValue(_configPath, "[fod]", "postgresql_path", TargetFolderBox.Text)
        ConfigFile.WriteValue(_configPath, "[fod]", "pdi_path", SourceFileBox.Text)
        ConfigFile.WriteValue(_configPath, "[fod]", "postgresql80_path", LibraryPathBox.Text)

        ConfigFile.WriteValue(_configPath, "[database]", "database", Me.DatabaseNameBox.Text)

    End Sub

    ''' <summary>
    ''' Starts the program from SourceFileBox with arguments built from the target folder, a
    ''' database value and a stored password, then returns at once without waiting. Output reaches
    ''' the log boxes through the data-received handlers, and exit is reported in CurrentStepBox.
    ''' </summary>
    Private Sub RunKitchen(ByVal sender As Object, ByVal e As EventArgs) Handles RunButton.Click

        Dim runner As New Process
        Dim startInfo As New ProcessStartInfo
        Dim database As String
        Dim password As String = CredentialStore.Read(".db-password")

        Me.LogBox.Clear()
        Me.ErrorBox.Clear()
        Me.CurrentStepBox.Clear()

        database = ConfigFile.ReadValue(_dataRoot, "[database]", "[database]", "")

        With startInfo
            .FileName = Me.SourceFileBox.Text
            .WorkingDirectory = AppDomain.CurrentDomain.BaseDirectory
            ' With target "C:\x", database "db" and password "p", this gives /file:"C:\x"
            ' -rep="FOD_POSTGRESQL_HOST/db/bin/;FOD_POSTGRESQL_PORT/5432/;p" /silent /norep C:\x.
            ' The port is fixed at 5432, whatever PortBox holds.
            .Arguments = "/file:""" & Me.TargetFolderBox.Text & """ -rep=""FOD_POSTGRESQL_HOST/" & database & "/bin/;FOD_POSTGRESQL_PORT/5432/;" & password & """ /silent /norep " & Me.TargetFolderBox.Text & " "
            .CreateNoWindow = True
            .WindowStyle = ProcessWindowStyle.Normal
            ' Redirecting the streams requires UseShellExecute to be False, which is set below.
            .RedirectStandardOutput = True
            .RedirectStandardError = True
            .UseShellExecute = False
        End With

        ' Exited is raised only when EnableRaisingEvents is True.
        runner.EnableRaisingEvents = True

        Application.DoEvents()

        AddHandler runner.ErrorDataReceived, AddressOf Me.OnErrorReceived
        AddHandler runner.OutputDataReceived, AddressOf Me.OnOutputReceived

        runner.EnableRaisingEvents = True
        AddHandler runner.Exited, AddressOf Me.OnProcessExited

        runner.StartInfo = startInfo
        runner.Start()

        ' The asynchronous reads must begin after Start; calling them earlier throws.
        runner.BeginErrorReadLine()
        runner.BeginOutputReadLine()

    End Sub

    Private Sub BrowseLibrary(ByVal sender As Object, ByVal e As EventArgs) Handles BrowseLibraryButton.Click

        Dim dialog As New OpenFileDialog
        Dim initialDirectory As String
        Dim result As System.Windows.Forms.DialogResult

        If LibraryPathBox.Text.Length > 0 Then
            initialDirectory = IO.Path.GetDirectoryName(LibraryPathBox.Text)
        Else
            initialDirectory = AppDomain.CurrentDomain.BaseDirectory
        End If

        With dialog
            .InitialDirectory = initialDirectory
            .Filter = " (*.dll)|*.dll|Alle Dateien|*.*"
            .FilterIndex = 1
            .Title = "PostgreSQL-Bibliothek PQ.dll auswählen"
            .Multiselect = False
        End With

        result = dialog.ShowDialog

        If result = System.Windows.Forms.DialogResult.OK Then

            LibraryPathBox.Text = dialog.FileName

            ' The library is now set, so InputPqButton follows the state of RunButton.
            Me.InputPqButton.Enabled = RunButton.Enabled
            Me.LoadEnvironmentVariables(LibraryPathBox.Text)

        End If

        dialog.Dispose()
        dialog = Nothing

    End Sub

    ''' <summary>
    ''' Each step button passes a flow name and an empty job, so StartProcess takes its flow branch.
    ''' </summary>
    Private Sub RunStep1(ByVal sender As Object, ByVal e As EventArgs) Handles Step1Button.Click

        Me.StartProcess("flow_manager_default", String.Empty)

    End Sub

    Private Sub RunStep2(ByVal sender As Object, ByVal e As EventArgs) Handles Step2Button.Click

        Me.StartProcess("flow_manager", String.Empty)

    End Sub

    ''' <summary>
    ''' Runs runPostgresQLfod.bat from the FODs folder under the library folder, passing host and
    ''' flow (or job). The child environment holds the ENV_ entries plus password, host and port
    ''' from the boxes. Returns True once the process has started, not when it succeeds. The callers
    ''' in this form ignore the result.
    ''' </summary>
    Private Function StartProcess(ByVal flow As String, ByVal job As String) As Boolean

        Dim runner As New Process
        Dim startInfo As New ProcessStartInfo
        Dim host As String
        Dim result As Boolean

        Dim workingDirectory As String
        host = ServerNameBox.Text
        Dim port As String = PortBox.Text

        ' Nothing is started without a password. The message goes to ErrorBox and the function
        ' returns False.
        If Me.PasswordBox.Text.Length > 0 Then

            ' This needs a path in LibraryPathBox. The batch file and its working directory are located
            ' relative to the folder of the selected DLL.
            workingDirectory = System.IO.Path.GetDirectoryName(LibraryPathBox.Text) & "\tf\FODs"

            Me.LogBox.Clear()
            Me.ErrorBox.Clear()
            Me.CurrentStepBox.Clear()

            With startInfo
                .FileName = workingDirectory & "\runPostgresQLfod.bat"
                .WorkingDirectory = workingDirectory
                If flow.Length > 0 Then
                    ' With flow "housekeeping" and host "h", the arguments are "/C h
                    ' d:\fod6d\v5.1.2 <base>\tf\FODs\ housekeeping ".
                    .Arguments = "/C " & host & " d:\fod6d\v5.1.2 " & AppDomain.CurrentDomain.BaseDirectory & "\tf\FODs\ " & flow & " "
                Else
                    ' With an empty flow, the job text follows the literal flow_manager.
                    ' PrepareFiles uses this branch to pass whole psql command lines.
                    .Arguments = "/C " & host & " d:\fod6d\v5.1.2 flow_manager" & " " & job & " "
                End If

                Dim pair As System.Collections.Generic.KeyValuePair(Of String, String)

                ' The ENV_ entries are copied first, so the three fixed keys below overwrite any
                ' ENV_ entry of the same name. The box values for host and port win.
                For Each pair In _environmentVariables
                    .EnvironmentVariables(pair.Key) = pair.Value
                Next

                .EnvironmentVariables("POSTGRESQL80DBPASSWORD") = Me.PasswordBox.Text
                .EnvironmentVariables("FOD_POSTGRESQL_HOST") = host
                .EnvironmentVariables("FOD_POSTGRESQL_PORT") = port

                .CreateNoWindow = True
                .WindowStyle = ProcessWindowStyle.Normal
                .RedirectStandardOutput = True
                .RedirectStandardError = True
                .UseShellExecute = False
            End With

            runner.EnableRaisingEvents = True

            Application.DoEvents()

            AddHandler runner.ErrorDataReceived, AddressOf Me.OnErrorReceived
            AddHandler runner.OutputDataReceived, AddressOf Me.OnOutputReceived

            runner.EnableRaisingEvents = True
            AddHandler runner.Exited, AddressOf Me.OnProcessExited

            runner.StartInfo = startInfo
            runner.Start()

            runner.BeginErrorReadLine()
            runner.BeginOutputReadLine()

            ' Only means the process started. Failures inside the batch show up only in the log
            ' boxes.
            result = True

        Else
            Me.ErrorBox.Text = "Kein Password angegeben!"

            result = False

        End If

        Return result

    End Function

    ''' <summary>
    ''' Must run on the UI thread. Moving the caret to the end and scrolling keeps the newest line
    ''' visible.
    ''' </summary>
    Public Sub AppendLog(ByVal text As String)

        Me.LogBox.AppendText(text & vbCrLf)
        Me.LogBox.SelectionStart = Me.LogBox.Text.Length
        Me.LogBox.ScrollToCaret()

    End Sub

    Public Sub AppendError(ByVal text As String)

        Me.ErrorBox.AppendText(text & vbCrLf)
        Me.ErrorBox.SelectionStart = Me.ErrorBox.Text.Length
        Me.ErrorBox.ScrollToCaret()

    End Sub

    ''' <summary>
    ''' Raised on a pool thread once per line. Invoke blocks that thread until the UI thread has
    ''' appended the line. At end of stream e.Data is Nothing, which appends an empty line.
    ''' </summary>
    Public Sub OnOutputReceived(ByVal sender As Object, ByVal e As System.Diagnostics.DataReceivedEventArgs)

        If Me.InvokeRequired Then
            Me.Invoke(OutputWriter, e.Data)
        Else
            AppendLog(e.Data)
        End If

    End Sub

    ''' <summary>
    ''' Same marshalling as OnOutputReceived, for standard error into ErrorBox.
    ''' </summary>
    Public Sub OnErrorReceived(ByVal sender As Object, ByVal e As System.Diagnostics.DataReceivedEventArgs)

        If Me.InvokeRequired Then
            Me.Invoke(ErrorWriter, e.Data)
        Else
            AppendError(e.Data)
        End If

    End Sub

    ''' <summary>
    ''' Asks for confirmation, checks the format and range of both years, saves them, then runs
    ''' ExecuteCommandPair with them. A "No" answer does nothing.
    ''' </summary>
    Private Sub ValidateYears(ByVal sender As Object, ByVal e As EventArgs) Handles ValidateYearsButton.Click

        Dim password As String = CredentialStore.Read(".db-password")

        Dim yearFrom As String
        Dim yearTo As String

        yearFrom = YearFromBox.Text
        yearTo = YearToBox.Text

        Dim yearPattern As Regex
        Dim answer As System.Windows.Forms.DialogResult

        yearPattern = New Regex("^[0-9]{4}$")

        answer = MessageBox.Show("Sind Sie sicher?", "Kopiervorgang", MessageBoxButtons.YesNo)

        If answer = System.Windows.Forms.DialogResult.Yes Then

            ' The pattern is anchored at both ends, so the text must be exactly four digits.
            If yearPattern.Match(yearFrom).Success And yearPattern.Match(yearTo).Success Then

                ' The range is inclusive. "1989" passes the pattern but fails here, and "2022"
                ' passes both. CInt cannot fail because the pattern allows only digits.
                If CInt(yearFrom) >= 1990 And CInt(yearFrom) <= 2022 And CInt(yearTo) >= 1990 And CInt(yearTo) <= 2022 Then

                    ' The years are written only after both checks pass, so the config never holds
                    ' a rejected year.
                    ConfigFile.WriteValue(_configPath, "[migration]", "cms_from", yearFrom)
                    ConfigFile.WriteValue(_configPath, "[migration]", "cms_to", yearTo)

                    Me.LogBox.Clear()
                    Me.ErrorBox.Clear()
                    Me.CurrentStepBox.Clear()

                    Me.ExecuteCommandPair(yearFrom, yearTo)

                Else

                    MsgBox("Jahreszahlen sind nur im Bereich 1990 - 2022 zulässig!")

                End If

            Else
                MsgBox("Eingabe der Jahreszahlen als Zahlen nötig (z.B. '2020')")

            End If

        End If

    End Sub

    Private Sub RunStep3(ByVal sender As Object, ByVal e As EventArgs) Handles Step3Button.Click

        Me.StartProcess("init_database", String.Empty)

    End Sub

    Private Sub RunStep4(ByVal sender As Object, ByVal e As EventArgs) Handles Step4Button.Click

        Me.StartProcess("housekeeping", String.Empty)

    End Sub

#Disable Warning

    ''' <summary>
    ''' Exited is raised on a thread-pool thread because no SynchronizingObject is set. Invoke
    ''' passes the text on as the argument of SetCurrentStep.
    ''' </summary>
    Private Sub OnProcessExited(ByVal sender As Object, ByVal e As EventArgs)

        ' Both RunKitchen and StartProcess attach this handler, so the same text appears whichever
        ' process exited.
        If Me.InvokeRequired Then
            Me.Invoke(New System.Action(Of String)(AddressOf SetCurrentStep), "Tool 'kitchen' freigegeben!")
        Else
            SetCurrentStep("Tool 'kitchen' freigegeben!")
        End If

    End Sub

    Public Sub SetCurrentStep(ByVal text As String)

        Me.CurrentStepBox.Text = text

    End Sub

#Enable Warning

    ''' <summary>
    ''' Runs the init and then the schema SQL file through psql, using the empty-flow branch of
    ''' StartProcess. The pause of about one second does not wait for the first process to finish,
    ''' so the two can overlap. With an empty PasswordBox neither starts, but ApplyButton is still
    ''' enabled.
    ''' </summary>
    Private Sub PrepareFiles(ByVal sender As Object, ByVal e As EventArgs) Handles PrepareButton.Click

        Dim dataPath, command As String

        dataPath = ConfigFile.ReadValue(_dataRoot, "[database]", "path", String.Empty)
        command = "psql -d cms_dev -a -f """ & dataPath & "\tf\cms_to_postgresql_init.sql"" --encoding=UTF8"

        Me.StartProcess(String.Empty, command)
        Me.WaitAndPump(1)

        dataPath = ConfigFile.ReadValue(_dataRoot, "[database]", "path", String.Empty)
        command = "psql -d cms_dev -a -f """ & dataPath & "\tf\cms_to_postgresql_schema.sql"" --encoding=UTF8"

        Me.StartProcess(String.Empty, command)

        Me.ApplyButton.Enabled = True

    End Sub

    ''' <summary>
    ''' With name "abc", SummaryBox gets a leading line break, the comment line and "create schema
    ''' abc". ExtraOutputBox gets the comment, a blank line and "CREATE DATABASE abc;".
    ''' </summary>
    Private Sub BuildSummary()

        Dim text As String

        text = vbCrLf & "-- Verschiebt die Systemtabellen"
        text &= vbCrLf
        text = text & "create schema " & DatabaseNameBox.Text

        Me.SummaryBox.Text = text

        text = "-- ALTER SCRIPT FÜR ""cms_dev"""
        text &= vbCrLf
        text &= vbCrLf
        text = text & "CREATE DATABASE " & DatabaseNameBox.Text & ";"

        Me.ExtraOutputBox.Text = text

    End Sub

    ''' <summary>
    ''' Wraps BuildSummary in an event-handler signature so it can be attached to an event.
    ''' </summary>
    Private Sub RefreshSummary(ByVal sender As Object, ByVal e As EventArgs)

        Me.BuildSummary()

    End Sub

    ''' <summary>
    ''' Writes "postgres" as the database key under _dataRoot, which sends the next OnFormLoad into
    ''' its message-and-End branch. It also stores the new name and rewrites the leading ALTER
    ''' DATABASE line of the init SQL file shown in the drive labels.
    ''' </summary>
    Private Sub ApplyDatabaseName(ByVal sender As Object, ByVal e As EventArgs) Handles ApplyButton.Click

        ConfigFile.WriteValue(_dataRoot, "[database]", "database", "postgres")
        ConfigFile.WriteValue(_dataRoot, "[database]", "[database]", DatabaseNameBox.Text)

        Dim statement As String
        Dim fileName As String
        Dim content As String

        statement = "ALTER DATABASE cms_dev RENAME TO " & DatabaseNameBox.Text & ";"

        fileName = AppDomain.CurrentDomain.BaseDirectory.Substring(0, 2) & "\tf\cms_to_postgresql_init.sql"

        content = System.IO.File.ReadAllText(fileName)

        ' Without Multiline, ^ matches only at the very start of the file, and .+ stops at the end
        ' of the line. So if the file starts with ALTER DATABASE, that first line becomes this
        ' statement and the rest is kept; otherwise the file is written back unchanged.
        content = Regex.Replace(content, "^ALTER DATABASE.+", statement, RegexOptions.IgnoreCase)
        System.IO.File.WriteAllText(fileName, content)

        Me.LogBox.Text = "Datenbank umbenannt"

        Me.CurrentStepBox.Text = "Datei geändert!"

    End Sub

    ''' <summary>
    ''' Fires on every keystroke and also when OnFormLoad sets the text, so each change is written
    ''' to the config at once.
    ''' </summary>
    Private Sub SaveServerPassword(ByVal sender As Object, ByVal e As EventArgs) Handles ServerPasswordBox.TextChanged

        ConfigFile.WriteValue(_configPath, "[database]", "password", ServerPasswordBox.Text)

    End Sub

    Private Sub SaveDatabaseName(ByVal sender As Object, ByVal e As EventArgs) Handles DatabaseNameBox.TextChanged

        ConfigFile.WriteValue(_configPath, "[database]", "database", DatabaseNameBox.Text)
        Me.BuildSummary()

    End Sub

#Disable Warning
    ''' <summary>
    ''' Loops from 0 through seconds*100 inclusive. For 1 that is 101 sleeps of 10 ms, just over one
    ''' second. For 0 it is one sleep. DoEvents keeps the window responsive and lets marshalled log
    ''' lines appear while waiting.
    ''' </summary>
    Private Sub WaitAndPump(ByVal seconds As Integer)

        Dim limit, index As Integer

        limit = seconds * 100

        For index = 0 To limit

            Thread.Sleep(10)
            Application.DoEvents()

        Next

    End Sub
#Enable Warning

    ''' <summary>
    ''' Starts init_database, pauses about a second, then starts default_database without waiting
    ''' for the first to exit.
    ''' </summary>
    Private Sub RunAll(ByVal sender As Object, ByVal e As EventArgs) Handles RunAllButton.Click

        Me.StartProcess("init_database", String.Empty)

        Me.WaitAndPump(1)

        Me.StartProcess("default_database", String.Empty)

    End Sub

    Private Sub SaveServerName(ByVal sender As Object, ByVal e As EventArgs) Handles ServerNameBox.TextChanged

        ConfigFile.WriteValue(_configPath, "database", "postgresql_host", ServerNameBox.Text)

    End Sub

    Private Sub SavePort(ByVal sender As Object, ByVal e As EventArgs) Handles PortBox.TextChanged

        ConfigFile.WriteValue(_configPath, "database", "postgresql_port", PortBox.Text)

    End Sub

    ''' <summary>
    ''' Connects to cms_dev on localhost as postgres with the password from the config, then runs
    ''' two statements built from the two arguments. Always returns True; connection failures go to
    ''' a message box and statement failures to ErrorBox.
    ''' </summary>
    Private Function ExecuteCommandPair(ByVal first As String, ByVal second As String) As Boolean

        Dim attempts As Integer
        Dim connection As OdbcConnection
        Dim connected As Boolean
        Dim password As String = String.Empty
        Dim sql As String
        Dim command As OdbcCommand
        Dim errorText As String

        Dim driver As String = "{PostgreSQL UNICODE(x64)}"
        Dim user As String = "postgres"

        connected = False
        errorText = String.Empty

        connection = New OdbcConnection

        If connection.State <> System.Data.ConnectionState.Open Then

            password = ConfigFile.ReadValue(_configPath, "[database]", "password", "dev.user")

            connection.ConnectionString = "Server=localhost;Database=cms_dev;Pwd=" & password & ";Port=5432;Uid=" & user & ";Driver=" & driver & ";"

            ' attempts starts at 0 and is incremented after the test, so Open is tried up to nine
            ' times with no pause. errorText keeps only the last exception message.
            Do While attempts <= 8 And Not connected

                attempts = attempts + 1

                Try
                    connection.Open()
                    connected = True
                Catch ex As Exception
                    errorText = "Fehler: " & ex.Message
                    connected = False
                End Try

            Loop

        Else
            connected = True

        End If

        If Not connected Then
            MsgBox("Die Verbindung auf Server 'localhost', Datenbank 'cms_dev', " & password & errorText)
        Else

            Try

                ' first and second each get their ';' before they go into the statements below.
                first = first & ";"
                second = second & ";"

                ' With first "2020" and second "2021", this runs "use 2020;" and then "DROP SCHEMA
                ' IF EXISTS  2021;".
                sql = "use " & first

                command = New OdbcCommand(sql, connection)

                ' "begin" and "commit" are log labels only; no transaction is opened on the
                ' connection.
                Me.LogBox.Text &= "begin" & vbCrLf
                command.ExecuteNonQuery()

                sql = "DROP SCHEMA IF EXISTS  " & second

                command.CommandText = sql

                Me.LogBox.Text &= "commit" & vbCrLf

                command.ExecuteNonQuery()

                Me.CurrentStepBox.Text = "OK"

            Catch ex As Exception
                ' The first statement that throws skips the rest. This runs on the UI thread from
                ' a click, so AppendError is called directly.
                Me.AppendError("Fehler: " & ex.Message)
            End Try

            If connection.State = System.Data.ConnectionState.Open Then

                connection.Close()
                connection.Dispose()

            End If

        End If

        Return True

    End Function

    Private Function ExecuteSavedStatements() As Boolean

        Dim attempts As Integer
        Dim connection As OdbcConnection
        Dim connected As Boolean
        Dim password As String = String.Empty
        Dim schema As String
        Dim errorText As String

        Dim command As OdbcCommand

        Dim sourceName As String
        Dim parts() As String
        Dim statement As String
        Dim sql As String

        Dim driver As String = "{PostgreSQL UNICODE(x64)}"
        Dim user As String = "postgres"

        connected = False
        errorText = String.Empty

        connection = New OdbcConnection

        Me.LogBox.Clear()
        Me.ErrorBox.Clear()
        Me.CurrentStepBox.Clear()

        If connection.State <> System.Data.ConnectionState.Open Then

            password = ConfigFile.ReadValue(_configPath, "[database]", "password", "dev.user")

            connection.ConnectionString = "Server=localhost;Database=cms_dev;Pwd=" & password & ";Port=5432;Uid=" & user & ";Driver=" & driver & ";"

            Do While attempts <= 8 And Not connected

                attempts = attempts + 1

                Try
                    connection.Open()
                    connected = True
                Catch ex As Exception
                    errorText = "Fehler: " & ex.Message
                    connected = False
                End Try

            Loop

        Else
            connected = True

        End If

        If Not connected Then
            MsgBox("Die Verbindung auf Server 'localhost', Datenbank 'cms_dev', " & password & errorText)
        Else

            Try

                ' One command object is reused, and only its text changes per entry.
                command = New OdbcCommand(String.Empty, connection)

                For Each statement In _pendingStatements

                    parts = statement.Split(";"c)
                    sourceName = parts(0)
                    schema = parts(1)

                    sql = "/* " & sourceName & " */ DROP SCHEMA IF EXISTS " & schema & " CASCADE; CREATE SCHEMA " & schema & ";"

                    command.CommandText = sql

                    Me.LogBox.Text &= vbTab & "drop schema " & sourceName & " from " & schema & vbCrLf
                    command.ExecuteNonQuery()

                Next

                Me.CurrentStepBox.Text = "OK"

            Catch ex As Exception
                Me.AppendError("Fehler: " & ex.Message)
            End Try

            If connection.State = System.Data.ConnectionState.Open Then

                connection.Close()
                connection.Dispose()

            End If

        End If

        Return True

    End Function

    Private Sub RunSavedStatements(ByVal sender As Object, ByVal e As EventArgs) Handles RunScriptButton.Click

        Me.ExecuteSavedStatements()

    End Sub

    ''' <summary>
    ''' Reads the .wab file under the target folder and finds each quoted name followed by a path
    ''' value that contains &lt;datum_start&gt;. For each match it fills the placeholder with a
    ''' fixed digit string, reads that file, and logs whether it holds a #logtxt marker or still
    ''' contains the placeholder. A missing target file throws out of the handler.
    ''' </summary>
    Private Sub ImportRegexFiles(ByVal sender As Object, ByVal e As EventArgs) Handles ImportButton.Click

        Dim counter As Integer
        Dim content As String
        Dim fileName As String

        fileName = Me.TargetFolderBox.Text & "\tf\FODs\forwarder_cms_fm_to_gs.wab"
        content = System.IO.File.ReadAllText(fileName)

        Dim matches As MatchCollection
        Dim entryName As String
        Dim entry As System.Text.RegularExpressions.Match

        Dim options As RegexOptions = RegexOptions.Singleline

        ' Group 1 is the quoted text before a colon. With Singleline, .+? crosses line breaks
        ' lazily up to the nearest path="..." whose value contains <datum_start>. Group 2 is the
        ' whole path value.
        Dim pattern As New Regex("""([^""]+)"":.+?path=""(.+?(<datum_start>)[^""]*)""", options)

        Me.LogBox.Clear()
        Me.ErrorBox.Clear()
        Me.CurrentStepBox.Clear()

        matches = pattern.Matches(content)

        If matches.Count > 0 Then

            ' Maximum equals the match count, so the counter reaches it exactly at the last entry.
            Me.ImportProgress.Maximum = matches.Count

            For Each entry In matches

                counter = counter + 1
                Me.ImportProgress.Value = counter

                entryName = entry.Groups(1).Value

                fileName = entry.Groups(2).Value.Replace("<datum_start>", "100001010101")

                content = System.IO.File.ReadAllText(fileName)

                ' The third test already covers the first two, so any #logtxt followed by a quote
                ' counts.
                If content.IndexOf("#logtxt"" level") > -1 Or content.IndexOf("#logtxt"" append") > -1 Or content.IndexOf("#logtxt""") > -1 Then
                    Me.LogBox.Text &= entryName & ": AK wird in Datei '" & fileName & "' geWABt." & vbCrLf
                End If

                ' Both messages can be logged for the same entry.
                If content.IndexOf("<datum_start>") > -1 Then
                    Me.LogBox.Text &= entryName & ": AK wird in Datei '" & fileName & "' NICHT geWABt!" & vbCrLf
                End If

            Next

        End If

    End Sub

    ''' <summary>
    ''' Connects like ExecuteCommandPair, then runs three statements in order. The first that throws
    ''' skips the rest and its message goes to ErrorBox.
    ''' </summary>
    Private Sub FinalizeDatabase(ByVal sender As Object, ByVal e As EventArgs) Handles FinalizeButton.Click

        Dim attempts As Integer
        Dim connection As OdbcConnection
        Dim connected As Boolean
        Dim sql As String
        Dim command As OdbcCommand
        Dim password As String = String.Empty
        Dim errorText As String

        Dim driver As String = "{PostgreSQL UNICODE(x64)}"
        Dim user As String = "postgres"

        connected = False
        errorText = String.Empty

        connection = New OdbcConnection

        If connection.State <> System.Data.ConnectionState.Open Then

            password = ConfigFile.ReadValue(_configPath, "[database]", "password", "dev.user")

            connection.ConnectionString = "Server=localhost;Database=cms_dev;Pwd=" & password & ";Port=5432;Uid=" & user & ";Driver=" & driver & ";"

            Do While attempts <= 8 And Not connected

                attempts = attempts + 1

                Try
                    connection.Open()
                    connected = True
                Catch ex As Exception
                    errorText = "Fehler: " & ex.Message
                    connected = False
                End Try

            Loop

        Else
            connected = True

        End If

        If Not connected Then
            MsgBox("Die Verbindung auf Server 'localhost', Datenbank 'cms_dev', " & password & errorText)
        Else

            Try

                sql = "use baseline; go drop table ""b_to_gs_32""; go"

                command = New OdbcCommand(sql, connection)

                Me.LogBox.Text &= "begin" & vbCrLf
                command.ExecuteNonQuery()

                sql = "DROP SCHEMA IF EXISTS  ein_ig cascade"

                command.CommandText = sql

                Me.LogBox.Text &= "commit" & vbCrLf

                command.ExecuteNonQuery()

                ' Several statements go in one command text, separated by semicolons.
                sql = "DROP SCHEMA IF EXISTS  ein_ig cascade" &
                      "; CREATE SCHEMA ein_ig;" &
                      "ALTER SCHEMA ein_ig OWNER TO postgres;" &
                      "create table ein_ig.ein (id bigint);" &
                      "select * from ein_ig.ein;"

                command.CommandText = sql

                Me.LogBox.Text &= "bla" & vbCrLf

                command.ExecuteNonQuery()

                Me.CurrentStepBox.Text = "OK"

            Catch ex As Exception
                Me.AppendError("Fehler: " & ex.Message)
            End Try

            If connection.State = System.Data.ConnectionState.Open Then

                connection.Close()
                connection.Dispose()

            End If

        End If

    End Sub

    ''' <summary>
    ''' Its signature matches AppendLog and AppendError, so Invoke can pass one line of text to
    ''' either.
    ''' </summary>
    Public Delegate Sub LineHandler(ByVal line As String)

End Class
