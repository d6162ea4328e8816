<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class InstallerForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso _components IsNot Nothing Then
                _components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me._components = New System.ComponentModel.Container()
        Me.BrowseFolderButton = New System.Windows.Forms.Button()
        Me.FolderDialog = New System.Windows.Forms.FolderBrowserDialog()
        Me.TargetFolderLabel = New System.Windows.Forms.Label()
        Me.TargetFolderBox = New System.Windows.Forms.TextBox()
        Me.SourceFileLabel = New System.Windows.Forms.Label()
        Me.SourceFileBox = New System.Windows.Forms.TextBox()
        Me.BrowseSourceButton = New System.Windows.Forms.Button()
        Me.SourceFileDialog = New System.Windows.Forms.OpenFileDialog()
        Me.RunButton = New System.Windows.Forms.Button()
        Me.DefaultFlowButton = New System.Windows.Forms.Button()
        Me.Step1Button = New System.Windows.Forms.Button()
        Me.Step2Button = New System.Windows.Forms.Button()
        Me.LibraryPathBox = New System.Windows.Forms.TextBox()
        Me.BrowseLibraryButton = New System.Windows.Forms.Button()
        Me.LibraryPathLabel = New System.Windows.Forms.Label()
        Me.InputPqButton = New System.Windows.Forms.Button()
        Me.LogBox = New System.Windows.Forms.TextBox()
        Me.LogLabel = New System.Windows.Forms.Label()
        Me.ErrorBox = New System.Windows.Forms.TextBox()
        Me.ErrorLabel = New System.Windows.Forms.Label()
        Me.Step3Button = New System.Windows.Forms.Button()
        Me.Step4Button = New System.Windows.Forms.Button()
        Me.ProgressTimer = New System.Windows.Forms.Timer(Me._components)
        Me.CurrentStepBox = New System.Windows.Forms.TextBox()
        Me.PasswordLabel = New System.Windows.Forms.Label()
        Me.PasswordBox = New System.Windows.Forms.TextBox()
        Me.PrepareButton = New System.Windows.Forms.Button()
        Me.PortBox = New System.Windows.Forms.TextBox()
        Me.PortLabel = New System.Windows.Forms.Label()
        Me.ServerLabel = New System.Windows.Forms.Label()
        Me.ServerNameBox = New System.Windows.Forms.TextBox()
        Me.SummaryBox = New System.Windows.Forms.TextBox()
        Me.ApplyButton = New System.Windows.Forms.Button()
        Me.MainTabs = New System.Windows.Forms.TabControl()
        Me.OptionsTab = New System.Windows.Forms.TabPage()
        Me.OptionsLabel = New System.Windows.Forms.Label()
        Me.ServerPasswordBox = New System.Windows.Forms.TextBox()
        Me.ServerPasswordLabel = New System.Windows.Forms.Label()
        Me.DatabaseNameLabel = New System.Windows.Forms.Label()
        Me.DatabaseNameBox = New System.Windows.Forms.TextBox()
        Me.GeneralTab = New System.Windows.Forms.TabPage()
        Me.DescriptionBox = New System.Windows.Forms.TextBox()
        Me.ValidateYearsButton = New System.Windows.Forms.Button()
        Me.YearToBox = New System.Windows.Forms.TextBox()
        Me.YearToLabel = New System.Windows.Forms.Label()
        Me.YearFromBox = New System.Windows.Forms.TextBox()
        Me.YearFromLabel = New System.Windows.Forms.Label()
        Me.FinalizeTab = New System.Windows.Forms.TabPage()
        Me.FinalizeButton = New System.Windows.Forms.Button()
        Me.FinalizeIntroBox = New System.Windows.Forms.TextBox()
        Me.ScriptTab = New System.Windows.Forms.TabPage()
        Me.ScriptIntroBox = New System.Windows.Forms.TextBox()
        Me.ScriptBox = New System.Windows.Forms.TextBox()
        Me.RunScriptButton = New System.Windows.Forms.Button()
        Me.DatabaseTab = New System.Windows.Forms.TabPage()
        Me.LogTab = New System.Windows.Forms.TabPage()
        Me.ImportProgress = New System.Windows.Forms.ProgressBar()
        Me.LogIntroBox = New System.Windows.Forms.TextBox()
        Me.ImportButton = New System.Windows.Forms.Button()
        Me.SqlTab = New System.Windows.Forms.TabPage()
        Me.RunAllButton = New System.Windows.Forms.Button()
        Me.ConfigTab = New System.Windows.Forms.TabPage()
        Me.TargetDriveLabel = New System.Windows.Forms.Label()
        Me.ExtraOutputBox = New System.Windows.Forms.TextBox()
        Me.BaseDriveLabel = New System.Windows.Forms.Label()
        Me.MessageLabel = New System.Windows.Forms.Label()
        Me.MainTabs.SuspendLayout()
        Me.OptionsTab.SuspendLayout()
        Me.GeneralTab.SuspendLayout()
        Me.FinalizeTab.SuspendLayout()
        Me.ScriptTab.SuspendLayout()
        Me.DatabaseTab.SuspendLayout()
        Me.LogTab.SuspendLayout()
        Me.SqlTab.SuspendLayout()
        Me.ConfigTab.SuspendLayout()
        Me.SuspendLayout()
        '
        'BrowseFolderButton
        '
        Me.BrowseFolderButton.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BrowseFolderButton.Location = New System.Drawing.Point(806, 32)
        Me.BrowseFolderButton.Name = "Button1"
        Me.BrowseFolderButton.Size = New System.Drawing.Size(134, 38)
        Me.BrowseFolderButton.TabIndex = 4
        Me.BrowseFolderButton.Text = "&durchsuchen ..."
        Me.BrowseFolderButton.UseVisualStyleBackColor = True
        '
        'TargetFolderLabel
        '
        Me.TargetFolderLabel.AutoSize = True
        Me.TargetFolderLabel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TargetFolderLabel.Location = New System.Drawing.Point(40, 40)
        Me.TargetFolderLabel.Name = "Label1"
        Me.TargetFolderLabel.Size = New System.Drawing.Size(117, 16)
        Me.TargetFolderLabel.TabIndex = 6
        Me.TargetFolderLabel.Text = "PostgreSQL-Pfad"
        '
        'TargetFolderBox
        '
        Me.TargetFolderBox.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.TargetFolderBox.Enabled = False
        Me.TargetFolderBox.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TargetFolderBox.Location = New System.Drawing.Point(218, 40)
        Me.TargetFolderBox.Name = "UPI_Input"
        Me.TargetFolderBox.Size = New System.Drawing.Size(534, 22)
        Me.TargetFolderBox.TabIndex = 0
        '
        'SourceFileLabel
        '
        Me.SourceFileLabel.AutoSize = True
        Me.SourceFileLabel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SourceFileLabel.Location = New System.Drawing.Point(40, 154)
        Me.SourceFileLabel.Name = "Label2"
        Me.SourceFileLabel.Size = New System.Drawing.Size(137, 16)
        Me.SourceFileLabel.TabIndex = 8
        Me.SourceFileLabel.Text = "pdi-ce-7.2.0.0-240"
        '
        'SourceFileBox
        '
        Me.SourceFileBox.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.SourceFileBox.Enabled = False
        Me.SourceFileBox.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SourceFileBox.Location = New System.Drawing.Point(218, 148)
        Me.SourceFileBox.Name = "UPI_PDI_Input"
        Me.SourceFileBox.Size = New System.Drawing.Size(534, 22)
        Me.SourceFileBox.TabIndex = 0
        '
        'BrowseSourceButton
        '
        Me.BrowseSourceButton.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BrowseSourceButton.Location = New System.Drawing.Point(806, 143)
        Me.BrowseSourceButton.Name = "Button2"
        Me.BrowseSourceButton.Size = New System.Drawing.Size(134, 38)
        Me.BrowseSourceButton.TabIndex = 5
        Me.BrowseSourceButton.Text = "&durchsuchen ..."
        Me.BrowseSourceButton.UseVisualStyleBackColor = True
        '
        'SourceFileDialog
        '
        Me.SourceFileDialog.FileName = "pdi"
        '
        'RunButton
        '
        Me.RunButton.Enabled = False
        Me.RunButton.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RunButton.Location = New System.Drawing.Point(806, 257)
        Me.RunButton.Name = "UPI_First_Flow_Start"
        Me.RunButton.Size = New System.Drawing.Size(134, 38)
        Me.RunButton.TabIndex = 6
        Me.RunButton.Text = "Kitchen"
        Me.RunButton.UseVisualStyleBackColor = True
        '
        'DefaultFlowButton
        '
        Me.DefaultFlowButton.Enabled = False
        Me.DefaultFlowButton.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DefaultFlowButton.Location = New System.Drawing.Point(699, 162)
        Me.DefaultFlowButton.Name = "UPI_Default_Flow_Start"
        Me.DefaultFlowButton.Size = New System.Drawing.Size(231, 38)
        Me.DefaultFlowButton.TabIndex = 11
        Me.DefaultFlowButton.Text = "Ausführen flow_manager_default"
        Me.DefaultFlowButton.UseVisualStyleBackColor = True
        '
        'Step1Button
        '
        Me.Step1Button.Enabled = False
        Me.Step1Button.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Step1Button.Location = New System.Drawing.Point(43, 276)
        Me.Step1Button.Name = "UPI_Immo_Flow_Start"
        Me.Step1Button.Size = New System.Drawing.Size(231, 38)
        Me.Step1Button.TabIndex = 14
        Me.Step1Button.Text = "Ausführen flow_manager"
        Me.Step1Button.UseVisualStyleBackColor = True
        '
        'Step2Button
        '
        Me.Step2Button.Enabled = False
        Me.Step2Button.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Step2Button.Location = New System.Drawing.Point(364, 276)
        Me.Step2Button.Name = "UPI_Custom_Flow_Start"
        Me.Step2Button.Size = New System.Drawing.Size(231, 38)
        Me.Step2Button.TabIndex = 15
        Me.Step2Button.Text = "Ausführen (ins fod2c-Verzeichnis)"
        Me.Step2Button.UseVisualStyleBackColor = True
        '
        'LibraryPathBox
        '
        Me.LibraryPathBox.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.LibraryPathBox.Enabled = False
        Me.LibraryPathBox.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LibraryPathBox.Location = New System.Drawing.Point(194, 37)
        Me.LibraryPathBox.Name = "UPI_pq_input"
        Me.LibraryPathBox.Size = New System.Drawing.Size(534, 22)
        Me.LibraryPathBox.TabIndex = 16
        '
        'BrowseLibraryButton
        '
        Me.BrowseLibraryButton.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BrowseLibraryButton.Location = New System.Drawing.Point(796, 29)
        Me.BrowseLibraryButton.Name = "Button2"
        Me.BrowseLibraryButton.Size = New System.Drawing.Size(134, 38)
        Me.BrowseLibraryButton.TabIndex = 9
        Me.BrowseLibraryButton.Text = "&durchsuchen ..."
        Me.BrowseLibraryButton.UseVisualStyleBackColor = True
        '
        'LibraryPathLabel
        '
        Me.LibraryPathLabel.AutoSize = True
        Me.LibraryPathLabel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LibraryPathLabel.Location = New System.Drawing.Point(40, 40)
        Me.LibraryPathLabel.Name = "UPI_pq_text"
        Me.LibraryPathLabel.Size = New System.Drawing.Size(122, 16)
        Me.LibraryPathLabel.TabIndex = 18
        Me.LibraryPathLabel.Text = "PostgreSQL-DLL:"
        '
        'InputPqButton
        '
        Me.InputPqButton.Enabled = False
        Me.InputPqButton.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.InputPqButton.Location = New System.Drawing.Point(43, 162)
        Me.InputPqButton.Name = "UPI_pq_flow_Start"
        Me.InputPqButton.Size = New System.Drawing.Size(231, 38)
        Me.InputPqButton.TabIndex = 10
        Me.InputPqButton.Text = "Input PQ.DLL"
        Me.InputPqButton.UseVisualStyleBackColor = True
        '
        'LogBox
        '
        Me.LogBox.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LogBox.Location = New System.Drawing.Point(1007, 49)
        Me.LogBox.Multiline = True
        Me.LogBox.Name = "UPI_Ausgabe"
        Me.LogBox.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.LogBox.Size = New System.Drawing.Size(570, 459)
        Me.LogBox.TabIndex = 20
        '
        'LogLabel
        '
        Me.LogLabel.AutoSize = True
        Me.LogLabel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LogLabel.Location = New System.Drawing.Point(1004, 24)
        Me.LogLabel.Name = "Label3"
        Me.LogLabel.Size = New System.Drawing.Size(31, 16)
        Me.LogLabel.TabIndex = 21
        Me.LogLabel.Text = "Info"
        '
        'ErrorBox
        '
        Me.ErrorBox.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ErrorBox.Location = New System.Drawing.Point(16, 421)
        Me.ErrorBox.Multiline = True
        Me.ErrorBox.Name = "UPI_Error"
        Me.ErrorBox.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.ErrorBox.Size = New System.Drawing.Size(981, 115)
        Me.ErrorBox.TabIndex = 22
        '
        'ErrorLabel
        '
        Me.ErrorLabel.AutoSize = True
        Me.ErrorLabel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ErrorLabel.Location = New System.Drawing.Point(13, 402)
        Me.ErrorLabel.Name = "Label4"
        Me.ErrorLabel.Size = New System.Drawing.Size(37, 16)
        Me.ErrorLabel.TabIndex = 23
        Me.ErrorLabel.Text = "Error"
        '
        'Step3Button
        '
        Me.Step3Button.Enabled = False
        Me.Step3Button.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Step3Button.Location = New System.Drawing.Point(43, 219)
        Me.Step3Button.Name = "UPI_Init_Database_Start"
        Me.Step3Button.Size = New System.Drawing.Size(231, 38)
        Me.Step3Button.TabIndex = 12
        Me.Step3Button.Text = "Ausführen flow_manager init_database"
        Me.Step3Button.UseVisualStyleBackColor = True
        '
        'Step4Button
        '
        Me.Step4Button.Enabled = False
        Me.Step4Button.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Step4Button.Location = New System.Drawing.Point(364, 219)
        Me.Step4Button.Name = "UPI_Housekeeping_Start"
        Me.Step4Button.Size = New System.Drawing.Size(231, 38)
        Me.Step4Button.TabIndex = 13
        Me.Step4Button.Text = "Ausführen flow_manager Housekeeping"
        Me.Step4Button.UseVisualStyleBackColor = True
        '
        'ProgressTimer
        '
        Me.ProgressTimer.Enabled = True
        '
        'CurrentStepBox
        '
        Me.CurrentStepBox.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CurrentStepBox.Location = New System.Drawing.Point(1007, 514)
        Me.CurrentStepBox.Name = "Statusanzeige"
        Me.CurrentStepBox.Size = New System.Drawing.Size(570, 22)
        Me.CurrentStepBox.TabIndex = 26
        '
        'PasswordLabel
        '
        Me.PasswordLabel.AutoSize = True
        Me.PasswordLabel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PasswordLabel.Location = New System.Drawing.Point(351, 91)
        Me.PasswordLabel.Name = "Label6"
        Me.PasswordLabel.Size = New System.Drawing.Size(83, 16)
        Me.PasswordLabel.TabIndex = 27
        Me.PasswordLabel.Text = "Passwort *"
        '
        'PasswordBox
        '
        Me.PasswordBox.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PasswordBox.Location = New System.Drawing.Point(453, 88)
        Me.PasswordBox.Name = "UPI_PC_Password"
        Me.PasswordBox.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.PasswordBox.Size = New System.Drawing.Size(132, 22)
        Me.PasswordBox.TabIndex = 8
        '
        'PrepareButton
        '
        Me.PrepareButton.Enabled = False
        Me.PrepareButton.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PrepareButton.Location = New System.Drawing.Point(364, 162)
        Me.PrepareButton.Name = "UPI_Create_Database_Start"
        Me.PrepareButton.Size = New System.Drawing.Size(231, 38)
        Me.PrepareButton.TabIndex = 32
        Me.PrepareButton.Text = "Sicherheitskopie cms_dev"
        Me.PrepareButton.UseVisualStyleBackColor = True
        '
        'PortBox
        '
        Me.PortBox.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PortBox.Location = New System.Drawing.Point(660, 88)
        Me.PortBox.Name = "UPI_PC_Port"
        Me.PortBox.Size = New System.Drawing.Size(68, 22)
        Me.PortBox.TabIndex = 9
        '
        'PortLabel
        '
        Me.PortLabel.AutoSize = True
        Me.PortLabel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PortLabel.Location = New System.Drawing.Point(610, 91)
        Me.PortLabel.Name = "Label8"
        Me.PortLabel.Size = New System.Drawing.Size(32, 16)
        Me.PortLabel.TabIndex = 31
        Me.PortLabel.Text = "Port"
        '
        'ServerLabel
        '
        Me.ServerLabel.AutoSize = True
        Me.ServerLabel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ServerLabel.Location = New System.Drawing.Point(40, 91)
        Me.ServerLabel.Name = "Label9"
        Me.ServerLabel.Size = New System.Drawing.Size(141, 16)
        Me.ServerLabel.TabIndex = 30
        Me.ServerLabel.Text = "Postgres-Host/IP"
        '
        'ServerNameBox
        '
        Me.ServerNameBox.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ServerNameBox.Location = New System.Drawing.Point(194, 88)
        Me.ServerNameBox.Name = "TextBox11"
        Me.ServerNameBox.Size = New System.Drawing.Size(124, 22)
        Me.ServerNameBox.TabIndex = 7
        '
        'SummaryBox
        '
        Me.SummaryBox.BackColor = System.Drawing.Color.WhiteSmoke
        Me.SummaryBox.Enabled = False
        Me.SummaryBox.Location = New System.Drawing.Point(43, 134)
        Me.SummaryBox.Multiline = True
        Me.SummaryBox.Name = "UPI_Rename_Schema_Statement_v_1_90"
        Me.SummaryBox.Size = New System.Drawing.Size(290, 164)
        Me.SummaryBox.TabIndex = 34
        '
        'ApplyButton
        '
        Me.ApplyButton.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ApplyButton.Location = New System.Drawing.Point(823, 276)
        Me.ApplyButton.Name = "UPI_Rename_Database_Start"
        Me.ApplyButton.Size = New System.Drawing.Size(134, 38)
        Me.ApplyButton.TabIndex = 33
        Me.ApplyButton.Text = "Datenbank umbenennen"
        Me.ApplyButton.UseVisualStyleBackColor = True
        '
        'MainTabs
        '
        Me.MainTabs.Controls.Add(Me.OptionsTab)
        Me.MainTabs.Controls.Add(Me.GeneralTab)
        Me.MainTabs.Controls.Add(Me.FinalizeTab)
        Me.MainTabs.Controls.Add(Me.ScriptTab)
        Me.MainTabs.Controls.Add(Me.DatabaseTab)
        Me.MainTabs.Controls.Add(Me.LogTab)
        Me.MainTabs.Controls.Add(Me.SqlTab)
        Me.MainTabs.Controls.Add(Me.ConfigTab)
        Me.MainTabs.Location = New System.Drawing.Point(12, 24)
        Me.MainTabs.Name = "TabControl1"
        Me.MainTabs.SelectedIndex = 0
        Me.MainTabs.Size = New System.Drawing.Size(989, 361)
        Me.MainTabs.TabIndex = 33
        '
        'OptionsTab
        '
        Me.OptionsTab.BackColor = System.Drawing.Color.WhiteSmoke
        Me.OptionsTab.Controls.Add(Me.OptionsLabel)
        Me.OptionsTab.Controls.Add(Me.ServerPasswordBox)
        Me.OptionsTab.Controls.Add(Me.ServerPasswordLabel)
        Me.OptionsTab.Controls.Add(Me.DatabaseNameLabel)
        Me.OptionsTab.Controls.Add(Me.DatabaseNameBox)
        Me.OptionsTab.Location = New System.Drawing.Point(4, 25)
        Me.OptionsTab.Name = "TabPage4"
        Me.OptionsTab.Padding = New System.Windows.Forms.Padding(3)
        Me.OptionsTab.Size = New System.Drawing.Size(981, 332)
        Me.OptionsTab.TabIndex = 4
        Me.OptionsTab.Text = "Datenbank umbenennen"
        '
        'OptionsLabel
        '
        Me.OptionsLabel.AutoSize = True
        Me.OptionsLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptionsLabel.Location = New System.Drawing.Point(70, 118)
        Me.OptionsLabel.Name = "Label12"
        Me.OptionsLabel.Size = New System.Drawing.Size(244, 13)
        Me.OptionsLabel.TabIndex = 38
        Me.OptionsLabel.Text = "(cms_dev: Tabellen & Schema 'public'  legen cms_dev_sys)"
        '
        'ServerPasswordBox
        '
        Me.ServerPasswordBox.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ServerPasswordBox.Location = New System.Drawing.Point(359, 40)
        Me.ServerPasswordBox.Name = "TextBox7"
        Me.ServerPasswordBox.Size = New System.Drawing.Size(124, 22)
        Me.ServerPasswordBox.TabIndex = 37
        '
        'ServerPasswordLabel
        '
        Me.ServerPasswordLabel.AutoSize = True
        Me.ServerPasswordLabel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ServerPasswordLabel.Location = New System.Drawing.Point(40, 40)
        Me.ServerPasswordLabel.Name = "Label9"
        Me.ServerPasswordLabel.Size = New System.Drawing.Size(292, 16)
        Me.ServerPasswordLabel.TabIndex = 36
        Me.ServerPasswordLabel.Text = "Passwort für postgresql-Server 'postgres'"
        '
        'DatabaseNameLabel
        '
        Me.DatabaseNameLabel.AutoSize = True
        Me.DatabaseNameLabel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DatabaseNameLabel.Location = New System.Drawing.Point(40, 93)
        Me.DatabaseNameLabel.Name = "Label10"
        Me.DatabaseNameLabel.Size = New System.Drawing.Size(249, 16)
        Me.DatabaseNameLabel.TabIndex = 34
        Me.DatabaseNameLabel.Text = "existierende Datenbank von cms_dev umbenennen"
        '
        'DatabaseNameBox
        '
        Me.DatabaseNameBox.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DatabaseNameBox.Location = New System.Drawing.Point(359, 93)
        Me.DatabaseNameBox.Name = "TextBox8"
        Me.DatabaseNameBox.Size = New System.Drawing.Size(124, 22)
        Me.DatabaseNameBox.TabIndex = 35
        '
        'GeneralTab
        '
        Me.GeneralTab.BackColor = System.Drawing.Color.WhiteSmoke
        Me.GeneralTab.Controls.Add(Me.DescriptionBox)
        Me.GeneralTab.Controls.Add(Me.ValidateYearsButton)
        Me.GeneralTab.Controls.Add(Me.YearToBox)
        Me.GeneralTab.Controls.Add(Me.YearToLabel)
        Me.GeneralTab.Controls.Add(Me.YearFromBox)
        Me.GeneralTab.Controls.Add(Me.YearFromLabel)
        Me.GeneralTab.Location = New System.Drawing.Point(4, 25)
        Me.GeneralTab.Name = "TabPage1"
        Me.GeneralTab.Padding = New System.Windows.Forms.Padding(3)
        Me.GeneralTab.Size = New System.Drawing.Size(981, 332)
        Me.GeneralTab.TabIndex = 0
        Me.GeneralTab.Text = "Migrationstools starten"
        '
        'DescriptionBox
        '
        Me.DescriptionBox.BackColor = System.Drawing.Color.WhiteSmoke
        Me.DescriptionBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.DescriptionBox.Location = New System.Drawing.Point(41, 30)
        Me.DescriptionBox.Multiline = True
        Me.DescriptionBox.Name = "TextBox10"
        Me.DescriptionBox.ReadOnly = True
        Me.DescriptionBox.Size = New System.Drawing.Size(456, 69)
        Me.DescriptionBox.TabIndex = 4
        Me.DescriptionBox.Text = "Mit diesem Tool kann die Datenbank .db nach PG überführt werden. Nach der Konfigur" &
    "ation kann die Überführung mit Klick auf 'Migration starten' gestartet werden."
        '
        'ValidateYearsButton
        '
        Me.ValidateYearsButton.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ValidateYearsButton.Location = New System.Drawing.Point(41, 201)
        Me.ValidateYearsButton.Name = "UPI_migration_kitchen_start"
        Me.ValidateYearsButton.Size = New System.Drawing.Size(328, 29)
        Me.ValidateYearsButton.TabIndex = 3
        Me.ValidateYearsButton.Text = "Migration starten"
        Me.ValidateYearsButton.UseVisualStyleBackColor = True
        '
        'YearToBox
        '
        Me.YearToBox.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.YearToBox.Location = New System.Drawing.Point(297, 145)
        Me.YearToBox.Name = "UPI_migration_kitchen_cms_name"
        Me.YearToBox.Size = New System.Drawing.Size(74, 22)
        Me.YearToBox.TabIndex = 2
        Me.YearToBox.Text = "2020"
        '
        'YearToLabel
        '
        Me.YearToLabel.AutoSize = True
        Me.YearToLabel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.YearToLabel.Location = New System.Drawing.Point(38, 145)
        Me.YearToLabel.Name = "UPI_migration_kitchen_cms_to"
        Me.YearToLabel.Size = New System.Drawing.Size(161, 16)
        Me.YearToLabel.TabIndex = 1
        Me.YearToLabel.Text = "Ordner im .db-Verzeichnis"
        '
        'YearFromBox
        '
        Me.YearFromBox.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.YearFromBox.Location = New System.Drawing.Point(295, 111)
        Me.YearFromBox.Name = "UPI_migration_kitchen_cms_from"
        Me.YearFromBox.Size = New System.Drawing.Size(74, 22)
        Me.YearFromBox.TabIndex = 1
        Me.YearFromBox.Text = "2020"
        '
        'YearFromLabel
        '
        Me.YearFromLabel.AutoSize = True
        Me.YearFromLabel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.YearFromLabel.Location = New System.Drawing.Point(38, 111)
        Me.YearFromLabel.Name = "UPI_migration_kitchen_cms_from"
        Me.YearFromLabel.Size = New System.Drawing.Size(220, 16)
        Me.YearFromLabel.TabIndex = 0
        Me.YearFromLabel.Text = "Jahr Datenbank .db-Verzeichnis"
        '
        'FinalizeTab
        '
        Me.FinalizeTab.BackColor = System.Drawing.Color.WhiteSmoke
        Me.FinalizeTab.Controls.Add(Me.FinalizeButton)
        Me.FinalizeTab.Controls.Add(Me.FinalizeIntroBox)
        Me.FinalizeTab.Location = New System.Drawing.Point(4, 25)
        Me.FinalizeTab.Name = "TabPage7"
        Me.FinalizeTab.Padding = New System.Windows.Forms.Padding(3)
        Me.FinalizeTab.Size = New System.Drawing.Size(981, 332)
        Me.FinalizeTab.TabIndex = 7
        Me.FinalizeTab.Text = "Customs in Flow_manager default einbinden"
        '
        'FinalizeButton
        '
        Me.FinalizeButton.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FinalizeButton.Location = New System.Drawing.Point(41, 201)
        Me.FinalizeButton.Name = "UPI_Rename_Movie_Start"
        Me.FinalizeButton.Size = New System.Drawing.Size(328, 29)
        Me.FinalizeButton.TabIndex = 7
        Me.FinalizeButton.Text = "Ausführen"
        Me.FinalizeButton.UseVisualStyleBackColor = True
        '
        'FinalizeIntroBox
        '
        Me.FinalizeIntroBox.BackColor = System.Drawing.Color.WhiteSmoke
        Me.FinalizeIntroBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.FinalizeIntroBox.Location = New System.Drawing.Point(41, 30)
        Me.FinalizeIntroBox.Multiline = True
        Me.FinalizeIntroBox.Name = "TextBox15"
        Me.FinalizeIntroBox.ReadOnly = True
        Me.FinalizeIntroBox.Size = New System.Drawing.Size(456, 57)
        Me.FinalizeIntroBox.TabIndex = 6
        Me.FinalizeIntroBox.Text = "Custom-DLLs in einem bestimmten Ordnerim Sourcecode nach customBrueckenschlaege. " &
    "und customBrueckenschlaege.dll auf customs. umbenennen."
        '
        'ScriptTab
        '
        Me.ScriptTab.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ScriptTab.Controls.Add(Me.ScriptIntroBox)
        Me.ScriptTab.Controls.Add(Me.ScriptBox)
        Me.ScriptTab.Controls.Add(Me.RunScriptButton)
        Me.ScriptTab.Location = New System.Drawing.Point(4, 25)
        Me.ScriptTab.Name = "TabPage5"
        Me.ScriptTab.Padding = New System.Windows.Forms.Padding(3)
        Me.ScriptTab.Size = New System.Drawing.Size(981, 332)
        Me.ScriptTab.TabIndex = 5
        Me.ScriptTab.Text = "Eigenleistungen einbauen"
        '
        'ScriptIntroBox
        '
        Me.ScriptIntroBox.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ScriptIntroBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ScriptIntroBox.Location = New System.Drawing.Point(41, 30)
        Me.ScriptIntroBox.Multiline = True
        Me.ScriptIntroBox.Name = "TextBox14"
        Me.ScriptIntroBox.ReadOnly = True
        Me.ScriptIntroBox.Size = New System.Drawing.Size(456, 26)
        Me.ScriptIntroBox.TabIndex = 5
        Me.ScriptIntroBox.Text = "pdi und fod-Dateien mit Eigenleistungen selbst überschreiben."
        '
        'ScriptBox
        '
        Me.ScriptBox.Location = New System.Drawing.Point(41, 62)
        Me.ScriptBox.Multiline = True
        Me.ScriptBox.Name = "TextBox2"
        Me.ScriptBox.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.ScriptBox.Size = New System.Drawing.Size(328, 216)
        Me.ScriptBox.TabIndex = 1
        '
        'RunScriptButton
        '
        Me.RunScriptButton.Location = New System.Drawing.Point(41, 284)
        Me.RunScriptButton.Name = "Button2"
        Me.RunScriptButton.Size = New System.Drawing.Size(328, 29)
        Me.RunScriptButton.TabIndex = 0
        Me.RunScriptButton.Text = "Einbinden"
        Me.RunScriptButton.UseVisualStyleBackColor = True
        '
        'DatabaseTab
        '
        Me.DatabaseTab.BackColor = System.Drawing.Color.WhiteSmoke
        Me.DatabaseTab.Controls.Add(Me.RunButton)
        Me.DatabaseTab.Controls.Add(Me.BrowseSourceButton)
        Me.DatabaseTab.Controls.Add(Me.BrowseFolderButton)
        Me.DatabaseTab.Controls.Add(Me.SourceFileBox)
        Me.DatabaseTab.Controls.Add(Me.SourceFileLabel)
        Me.DatabaseTab.Controls.Add(Me.TargetFolderBox)
        Me.DatabaseTab.Controls.Add(Me.TargetFolderLabel)
        Me.DatabaseTab.Location = New System.Drawing.Point(4, 25)
        Me.DatabaseTab.Name = "TabPage2"
        Me.DatabaseTab.Padding = New System.Windows.Forms.Padding(3)
        Me.DatabaseTab.Size = New System.Drawing.Size(981, 332)
        Me.DatabaseTab.TabIndex = 1
        Me.DatabaseTab.Text = "Kitchen"
        '
        'LogTab
        '
        Me.LogTab.BackColor = System.Drawing.Color.WhiteSmoke
        Me.LogTab.Controls.Add(Me.ImportProgress)
        Me.LogTab.Controls.Add(Me.LogIntroBox)
        Me.LogTab.Controls.Add(Me.ImportButton)
        Me.LogTab.Location = New System.Drawing.Point(4, 25)
        Me.LogTab.Name = "TabPage6"
        Me.LogTab.Padding = New System.Windows.Forms.Padding(3)
        Me.LogTab.Size = New System.Drawing.Size(981, 332)
        Me.LogTab.TabIndex = 6
        Me.LogTab.Text = "CMS-Datenbasis migrieren"
        '
        'ImportProgress
        '
        Me.ImportProgress.Location = New System.Drawing.Point(41, 113)
        Me.ImportProgress.Name = "start_fod_migration_progress"
        Me.ImportProgress.Size = New System.Drawing.Size(328, 23)
        Me.ImportProgress.TabIndex = 7
        '
        'LogIntroBox
        '
        Me.LogIntroBox.BackColor = System.Drawing.Color.WhiteSmoke
        Me.LogIntroBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.LogIntroBox.Location = New System.Drawing.Point(41, 30)
        Me.LogIntroBox.Multiline = True
        Me.LogIntroBox.Name = "UPI_pq_txt"
        Me.LogIntroBox.ReadOnly = True
        Me.LogIntroBox.Size = New System.Drawing.Size(456, 26)
        Me.LogIntroBox.TabIndex = 6
        Me.LogIntroBox.Text = "Diese Scripte migrieren die Datenbanken cms_live und cms_AK."
        '
        'ImportButton
        '
        Me.ImportButton.Location = New System.Drawing.Point(41, 62)
        Me.ImportButton.Name = "start_fod_migration_button"
        Me.ImportButton.Size = New System.Drawing.Size(328, 29)
        Me.ImportButton.TabIndex = 1
        Me.ImportButton.Text = "Migration starten"
        Me.ImportButton.UseVisualStyleBackColor = True
        '
        'SqlTab
        '
        Me.SqlTab.BackColor = System.Drawing.Color.WhiteSmoke
        Me.SqlTab.Controls.Add(Me.RunAllButton)
        Me.SqlTab.Controls.Add(Me.PortLabel)
        Me.SqlTab.Controls.Add(Me.PortBox)
        Me.SqlTab.Controls.Add(Me.PrepareButton)
        Me.SqlTab.Controls.Add(Me.PasswordBox)
        Me.SqlTab.Controls.Add(Me.ServerNameBox)
        Me.SqlTab.Controls.Add(Me.PasswordLabel)
        Me.SqlTab.Controls.Add(Me.ServerLabel)
        Me.SqlTab.Controls.Add(Me.Step1Button)
        Me.SqlTab.Controls.Add(Me.Step2Button)
        Me.SqlTab.Controls.Add(Me.Step4Button)
        Me.SqlTab.Controls.Add(Me.Step3Button)
        Me.SqlTab.Controls.Add(Me.BrowseLibraryButton)
        Me.SqlTab.Controls.Add(Me.LibraryPathBox)
        Me.SqlTab.Controls.Add(Me.LibraryPathLabel)
        Me.SqlTab.Controls.Add(Me.DefaultFlowButton)
        Me.SqlTab.Controls.Add(Me.InputPqButton)
        Me.SqlTab.Location = New System.Drawing.Point(4, 25)
        Me.SqlTab.Name = "TabPage3"
        Me.SqlTab.Padding = New System.Windows.Forms.Padding(3)
        Me.SqlTab.Size = New System.Drawing.Size(981, 332)
        Me.SqlTab.TabIndex = 2
        Me.SqlTab.Text = "Fod-Datenbasis einrichten"
        '
        'RunAllButton
        '
        Me.RunAllButton.Enabled = False
        Me.RunAllButton.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RunAllButton.Location = New System.Drawing.Point(699, 219)
        Me.RunAllButton.Name = "UPI_Truncate_Database_Start"
        Me.RunAllButton.Size = New System.Drawing.Size(231, 38)
        Me.RunAllButton.TabIndex = 33
        Me.RunAllButton.Text = "Ausführen flow_manager truncate"
        Me.RunAllButton.UseVisualStyleBackColor = True
        '
        'ConfigTab
        '
        Me.ConfigTab.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ConfigTab.Controls.Add(Me.TargetDriveLabel)
        Me.ConfigTab.Controls.Add(Me.ExtraOutputBox)
        Me.ConfigTab.Controls.Add(Me.BaseDriveLabel)
        Me.ConfigTab.Controls.Add(Me.MessageLabel)
        Me.ConfigTab.Controls.Add(Me.ApplyButton)
        Me.ConfigTab.Controls.Add(Me.SummaryBox)
        Me.ConfigTab.Location = New System.Drawing.Point(4, 25)
        Me.ConfigTab.Name = "TabPage9"
        Me.ConfigTab.Padding = New System.Windows.Forms.Padding(3)
        Me.ConfigTab.Size = New System.Drawing.Size(981, 332)
        Me.ConfigTab.TabIndex = 3
        Me.ConfigTab.Text = "CMS-Datenbasis umbenennen"
        '
        'TargetDriveLabel
        '
        Me.TargetDriveLabel.AutoSize = True
        Me.TargetDriveLabel.Location = New System.Drawing.Point(412, 98)
        Me.TargetDriveLabel.Name = "Label7"
        Me.TargetDriveLabel.Size = New System.Drawing.Size(73, 16)
        Me.TargetDriveLabel.TabIndex = 38
        Me.TargetDriveLabel.Text = "Preview"
        '
        'ExtraOutputBox
        '
        Me.ExtraOutputBox.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ExtraOutputBox.Enabled = False
        Me.ExtraOutputBox.Location = New System.Drawing.Point(415, 134)
        Me.ExtraOutputBox.Multiline = True
        Me.ExtraOutputBox.Name = "UPI_Rename_Database_Preview"
        Me.ExtraOutputBox.Size = New System.Drawing.Size(290, 164)
        Me.ExtraOutputBox.TabIndex = 37
        '
        'BaseDriveLabel
        '
        Me.BaseDriveLabel.AutoSize = True
        Me.BaseDriveLabel.Location = New System.Drawing.Point(43, 98)
        Me.BaseDriveLabel.Name = "Label6"
        Me.BaseDriveLabel.Size = New System.Drawing.Size(61, 16)
        Me.BaseDriveLabel.TabIndex = 36
        Me.BaseDriveLabel.Text = "Schritt 1"
        '
        'MessageLabel
        '
        Me.MessageLabel.AutoSize = True
        Me.MessageLabel.Location = New System.Drawing.Point(40, 40)
        Me.MessageLabel.Name = "Label5"
        Me.MessageLabel.Size = New System.Drawing.Size(665, 16)
        Me.MessageLabel.TabIndex = 35
        Me.MessageLabel.Text = "Zu migrierende Datenbank .db aus dem Pfad .db-Verzeichnis auswählen. Der Name sol" &
    "l ein Jahr sein."
        '
        'InstallerForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1598, 548)
        Me.Controls.Add(Me.MainTabs)
        Me.Controls.Add(Me.CurrentStepBox)
        Me.Controls.Add(Me.ErrorLabel)
        Me.Controls.Add(Me.ErrorBox)
        Me.Controls.Add(Me.LogLabel)
        Me.Controls.Add(Me.LogBox)
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "main"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Migrations-Controller"
        Me.MainTabs.ResumeLayout(False)
        Me.OptionsTab.ResumeLayout(False)
        Me.OptionsTab.PerformLayout()
        Me.GeneralTab.ResumeLayout(False)
        Me.GeneralTab.PerformLayout()
        Me.FinalizeTab.ResumeLayout(False)
        Me.FinalizeTab.PerformLayout()
        Me.ScriptTab.ResumeLayout(False)
        Me.ScriptTab.PerformLayout()
        Me.DatabaseTab.ResumeLayout(False)
        Me.DatabaseTab.PerformLayout()
        Me.LogTab.ResumeLayout(False)
        Me.LogTab.PerformLayout()
        Me.SqlTab.ResumeLayout(False)
        Me.SqlTab.PerformLayout()
        Me.ConfigTab.ResumeLayout(False)
        Me.ConfigTab.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents BrowseFolderButton As System.Windows.Forms.Button
    Friend WithEvents FolderDialog As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents TargetFolderLabel As System.Windows.Forms.Label
    Friend WithEvents TargetFolderBox As System.Windows.Forms.TextBox
    Friend WithEvents SourceFileLabel As System.Windows.Forms.Label
    Friend WithEvents SourceFileBox As System.Windows.Forms.TextBox
    Friend WithEvents BrowseSourceButton As System.Windows.Forms.Button
    Friend WithEvents SourceFileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents RunButton As System.Windows.Forms.Button
    Friend WithEvents DefaultFlowButton As System.Windows.Forms.Button
    Friend WithEvents Step1Button As System.Windows.Forms.Button
    Friend WithEvents Step2Button As System.Windows.Forms.Button
    Friend WithEvents LibraryPathBox As System.Windows.Forms.TextBox
    Friend WithEvents BrowseLibraryButton As System.Windows.Forms.Button
    Friend WithEvents LibraryPathLabel As System.Windows.Forms.Label
    Friend WithEvents InputPqButton As System.Windows.Forms.Button
    Friend WithEvents LogBox As System.Windows.Forms.TextBox
    Friend WithEvents LogLabel As System.Windows.Forms.Label
    Friend WithEvents ErrorBox As System.Windows.Forms.TextBox
    Friend WithEvents ErrorLabel As System.Windows.Forms.Label
    Friend WithEvents Step3Button As System.Windows.Forms.Button
    Friend WithEvents Step4Button As System.Windows.Forms.Button
    Friend WithEvents ProgressTimer As System.Windows.Forms.Timer
    Friend WithEvents CurrentStepBox As System.Windows.Forms.TextBox
    Friend WithEvents PasswordLabel As System.Windows.Forms.Label
    Friend WithEvents PasswordBox As System.Windows.Forms.TextBox
    Friend WithEvents ServerLabel As System.Windows.Forms.Label
    Friend WithEvents ServerNameBox As System.Windows.Forms.TextBox
    Friend WithEvents PortBox As System.Windows.Forms.TextBox
    Friend WithEvents PortLabel As System.Windows.Forms.Label
    Friend WithEvents PrepareButton As System.Windows.Forms.Button
    Friend WithEvents SummaryBox As System.Windows.Forms.TextBox
    Friend WithEvents ApplyButton As System.Windows.Forms.Button
    Friend WithEvents MainTabs As System.Windows.Forms.TabControl
    Friend WithEvents GeneralTab As System.Windows.Forms.TabPage
    Friend WithEvents ValidateYearsButton As System.Windows.Forms.Button
    Friend WithEvents YearToBox As System.Windows.Forms.TextBox
    Friend WithEvents YearToLabel As System.Windows.Forms.Label
    Friend WithEvents YearFromBox As System.Windows.Forms.TextBox
    Friend WithEvents YearFromLabel As System.Windows.Forms.Label
    Friend WithEvents DatabaseTab As System.Windows.Forms.TabPage
    Friend WithEvents SqlTab As System.Windows.Forms.TabPage
    Friend WithEvents ConfigTab As System.Windows.Forms.TabPage
    Friend WithEvents OptionsTab As System.Windows.Forms.TabPage
    Friend WithEvents OptionsLabel As System.Windows.Forms.Label
    Friend WithEvents ServerPasswordBox As System.Windows.Forms.TextBox
    Friend WithEvents ServerPasswordLabel As System.Windows.Forms.Label
    Friend WithEvents DatabaseNameLabel As System.Windows.Forms.Label
    Friend WithEvents DatabaseNameBox As System.Windows.Forms.TextBox
    Friend WithEvents MessageLabel As System.Windows.Forms.Label
    Friend WithEvents RunAllButton As System.Windows.Forms.Button
    Friend WithEvents TargetDriveLabel As System.Windows.Forms.Label
    Friend WithEvents ExtraOutputBox As System.Windows.Forms.TextBox
    Friend WithEvents BaseDriveLabel As System.Windows.Forms.Label
    Friend WithEvents DescriptionBox As System.Windows.Forms.TextBox
    Friend WithEvents ScriptTab As System.Windows.Forms.TabPage
    Friend WithEvents RunScriptButton As System.Windows.Forms.Button
    Friend WithEvents ScriptIntroBox As System.Windows.Forms.TextBox
    Friend WithEvents ScriptBox As System.Windows.Forms.TextBox
    Friend WithEvents LogTab As System.Windows.Forms.TabPage
    Friend WithEvents LogIntroBox As System.Windows.Forms.TextBox
    Friend WithEvents ImportButton As System.Windows.Forms.Button
    Friend WithEvents ImportProgress As System.Windows.Forms.ProgressBar
    Friend WithEvents FinalizeTab As System.Windows.Forms.TabPage
    Friend WithEvents FinalizeButton As System.Windows.Forms.Button
    Friend WithEvents FinalizeIntroBox As System.Windows.Forms.TextBox

End Class
