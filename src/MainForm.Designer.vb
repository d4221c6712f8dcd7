Partial Class MainForm
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        components = New ComponentModel.Container()
        Dim resources As ComponentModel.ComponentResourceManager = New ComponentModel.ComponentResourceManager(GetType(MainForm))
        LBL_Title = New Label()
        TabControl1 = New TabControl()
        TabPage1 = New TabPage()
        GBX_UseLastOpenedProjects = New GroupBox()
        RDB_UseLastOpenedProjects_None = New RadioButton()
        RDB_UseLastOpenedProjects_MostRecent = New RadioButton()
        RDB_UseLastOpenedProjects_Selected = New RadioButton()
        BTN_DesktopShortcut = New Button()
        BTN_StartSelection = New Button()
        BTN_StartRecent = New Button()
        BTN_Start = New Button()
        GBX_StartupOptions = New GroupBox()
        TXT_webService = New TextBox()
        Txt_Batchserver = New TextBox()
        CBB_Variant = New ComboBox()
        CBX_LicenceMGR = New CheckBox()
        BTN_Browse_RequestOfflineLicense = New Button()
        BTN_Browse_OfflineLicense = New Button()
        TXT_RequestOfflineLicense_Path = New TextBox()
        TXT_OfflineLicense_Path = New TextBox()
        LBL_CustomArgument = New Label()
        TXT_CustomArgument = New TextBox()
        BTN_Browse_ReturnLicense = New Button()
        BTN_BROWSE_LICENCE = New Button()
        TXT_ReturnLicensePath = New TextBox()
        TXT_LicencePath = New TextBox()
        TXT_PathsScheme = New TextBox()
        CBX_NoUserRightsDialog = New CheckBox()
        CBX_RestartOnCrash = New CheckBox()
        CBX_AttachDebugger = New CheckBox()
        CBX_Auto = New CheckBox()
        CBX_PathsScheme = New CheckBox()
        CBX_ProjectManagement = New CheckBox()
        CBX_PartsManagement = New CheckBox()
        CBX_Nosplash = New CheckBox()
        CBX_Minimized = New CheckBox()
        CBX_Maximized = New CheckBox()
        CBX_autoRegAddon = New CheckBox()
        CBX_Quiet = New CheckBox()
        CBB_Frame = New ComboBox()
        CBX_Frame = New CheckBox()
        CBB_Language = New ComboBox()
        CBX_Language = New CheckBox()
        Panel1 = New Panel()
        CBX_OfflineLicense = New CheckBox()
        CBX_NoLicenseDialog = New CheckBox()
        CBX_UseSpecificLicence = New CheckBox()
        CBX_ReturnLicense = New CheckBox()
        CBX_RequestOfflineLicense = New CheckBox()
        Panel2 = New Panel()
        CBX_BatchServer = New CheckBox()
        CBX_webService = New CheckBox()
        CBX_NoRemoting = New CheckBox()
        GBX_Configuration = New GroupBox()
        TXT_Password = New TextBox()
        CBX_Password = New CheckBox()
        CBX_User = New CheckBox()
        CBB_User = New ComboBox()
        CBX_Station = New CheckBox()
        CBB_Station = New ComboBox()
        CBX_Company = New CheckBox()
        CBB_Company = New ComboBox()
        GBX_EplanVersion = New GroupBox()
        CBX_VERSION9 = New CheckBox()
        CBX_VERSION10 = New CheckBox()
        CBX_VERSION8 = New CheckBox()
        CBX_VERSION7 = New CheckBox()
        CBX_VERSION6 = New CheckBox()
        CBX_VERSION5 = New CheckBox()
        CBX_VERSION4 = New CheckBox()
        CBX_VERSION3 = New CheckBox()
        CBX_VERSION2 = New CheckBox()
        CBX_VERSION1 = New CheckBox()
        GBX_Projects = New GroupBox()
        BTN_Refresh = New Button()
        TabPage2 = New TabPage()
        TXT_EPLANVERSION10 = New TextBox()
        BTN_BROWSE_EPLAN10 = New Button()
        TXT_EPLANVERSIONNAME10 = New TextBox()
        TXT_EPLANVERSION9 = New TextBox()
        BTN_BROWSE_EPLAN9 = New Button()
        TXT_EPLANVERSIONNAME9 = New TextBox()
        TXT_EPLANVERSION8 = New TextBox()
        BTN_BROWSE_EPLAN8 = New Button()
        TXT_EPLANVERSIONNAME8 = New TextBox()
        TXT_EPLANVERSION7 = New TextBox()
        BTN_BROWSE_EPLAN7 = New Button()
        TXT_EPLANVERSIONNAME7 = New TextBox()
        LBL_EplanVersionLabel = New Label()
        LBL_EplanPathLabel = New Label()
        LBL_SettingsTitle = New Label()
        Btn_Clear = New Button()
        BTN_SearchEplanVersions = New Button()
        TXT_EPLANVERSION1 = New TextBox()
        BTN_BROWSE_EPLAN1 = New Button()
        TXT_EPLANVERSIONNAME1 = New TextBox()
        TXT_EPLANVERSION2 = New TextBox()
        BTN_BROWSE_EPLAN2 = New Button()
        TXT_EPLANVERSIONNAME2 = New TextBox()
        TXT_EPLANVERSION3 = New TextBox()
        BTN_BROWSE_EPLAN3 = New Button()
        TXT_EPLANVERSIONNAME3 = New TextBox()
        TXT_EPLANVERSION4 = New TextBox()
        BTN_BROWSE_EPLAN4 = New Button()
        TXT_EPLANVERSIONNAME4 = New TextBox()
        TXT_EPLANVERSION5 = New TextBox()
        BTN_BROWSE_EPLAN5 = New Button()
        TXT_EPLANVERSIONNAME5 = New TextBox()
        TXT_EPLANVERSION6 = New TextBox()
        BTN_BROWSE_EPLAN6 = New Button()
        TXT_EPLANVERSIONNAME6 = New TextBox()
        LinkLabel1 = New LinkLabel()
        ToolTip_Main = New ToolTip(components)
        TXT_LiveCommand = New TextBox()
        TabControl1.SuspendLayout()
        TabPage1.SuspendLayout()
        GBX_UseLastOpenedProjects.SuspendLayout()
        GBX_StartupOptions.SuspendLayout()
        Panel1.SuspendLayout()
        Panel2.SuspendLayout()
        GBX_Configuration.SuspendLayout()
        GBX_EplanVersion.SuspendLayout()
        GBX_Projects.SuspendLayout()
        TabPage2.SuspendLayout()
        SuspendLayout()
        ' 
        ' LBL_Title
        ' 
        LBL_Title.AutoSize = True
        LBL_Title.Font = New Font("Consolas", 18F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        LBL_Title.Location = New Point(28, 9)
        LBL_Title.Name = "LBL_Title"
        LBL_Title.Size = New Size(272, 28)
        LBL_Title.TabIndex = 0
        LBL_Title.Text = "Startup Suite"
        ' 
        ' TabControl1
        ' 
        TabControl1.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        TabControl1.Controls.Add(TabPage1)
        TabControl1.Controls.Add(TabPage2)
        TabControl1.Location = New Point(28, 55)
        TabControl1.Name = "TabControl1"
        TabControl1.SelectedIndex = 0
        TabControl1.Size = New Size(1745, 936)
        TabControl1.TabIndex = 2
        ' 
        ' TabPage1
        ' 
        TabPage1.Controls.Add(GBX_UseLastOpenedProjects)
        TabPage1.Controls.Add(BTN_DesktopShortcut)
        TabPage1.Controls.Add(BTN_StartSelection)
        TabPage1.Controls.Add(BTN_StartRecent)
        TabPage1.Controls.Add(BTN_Start)
        TabPage1.Controls.Add(GBX_StartupOptions)
        TabPage1.Controls.Add(GBX_Configuration)
        TabPage1.Controls.Add(GBX_EplanVersion)
        TabPage1.Controls.Add(GBX_Projects)
        TabPage1.Location = New Point(4, 23)
        TabPage1.Name = "TabPage1"
        TabPage1.Padding = New Padding(10)
        TabPage1.Size = New Size(1737, 909)
        TabPage1.TabIndex = 0
        TabPage1.Text = "Startup Options"
        TabPage1.UseVisualStyleBackColor = True
        ' 
        ' GBX_UseLastOpenedProjects
        ' 
        GBX_UseLastOpenedProjects.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        GBX_UseLastOpenedProjects.Controls.Add(RDB_UseLastOpenedProjects_None)
        GBX_UseLastOpenedProjects.Controls.Add(RDB_UseLastOpenedProjects_MostRecent)
        GBX_UseLastOpenedProjects.Controls.Add(RDB_UseLastOpenedProjects_Selected)
        GBX_UseLastOpenedProjects.Location = New Point(10, 778)
        GBX_UseLastOpenedProjects.Name = "GBX_UseLastOpenedProjects"
        GBX_UseLastOpenedProjects.Size = New Size(1714, 60)
        GBX_UseLastOpenedProjects.TabIndex = 4
        GBX_UseLastOpenedProjects.TabStop = False
        GBX_UseLastOpenedProjects.Text = "Use Last Opened Projects"
        ' 
        ' RDB_UseLastOpenedProjects_None
        ' 
        RDB_UseLastOpenedProjects_None.AutoSize = True
        RDB_UseLastOpenedProjects_None.Location = New Point(16, 22)
        RDB_UseLastOpenedProjects_None.Name = "RDB_UseLastOpenedProjects_None"
        RDB_UseLastOpenedProjects_None.Size = New Size(179, 18)
        RDB_UseLastOpenedProjects_None.TabIndex = 300
        RDB_UseLastOpenedProjects_None.Tag = "0"
        RDB_UseLastOpenedProjects_None.Text = "No projects are opened"
        ToolTip_Main.SetToolTip(RDB_UseLastOpenedProjects_None, "Start EPLAN without opening any projects")
        RDB_UseLastOpenedProjects_None.UseVisualStyleBackColor = True
        ' 
        ' RDB_UseLastOpenedProjects_MostRecent
        ' 
        RDB_UseLastOpenedProjects_MostRecent.AutoSize = True
        RDB_UseLastOpenedProjects_MostRecent.Checked = True
        RDB_UseLastOpenedProjects_MostRecent.Location = New Point(350, 22)
        RDB_UseLastOpenedProjects_MostRecent.Name = "RDB_UseLastOpenedProjects_MostRecent"
        RDB_UseLastOpenedProjects_MostRecent.Size = New Size(291, 18)
        RDB_UseLastOpenedProjects_MostRecent.TabIndex = 301
        RDB_UseLastOpenedProjects_MostRecent.TabStop = True
        RDB_UseLastOpenedProjects_MostRecent.Tag = "1"
        RDB_UseLastOpenedProjects_MostRecent.Text = "Most recently used projects are opened"
        ToolTip_Main.SetToolTip(RDB_UseLastOpenedProjects_MostRecent, "Automatically open the most recently used projects")
        RDB_UseLastOpenedProjects_MostRecent.UseVisualStyleBackColor = True
        ' 
        ' RDB_UseLastOpenedProjects_Selected
        ' 
        RDB_UseLastOpenedProjects_Selected.AutoSize = True
        RDB_UseLastOpenedProjects_Selected.Location = New Point(950, 22)
        RDB_UseLastOpenedProjects_Selected.Name = "RDB_UseLastOpenedProjects_Selected"
        RDB_UseLastOpenedProjects_Selected.Size = New Size(291, 18)
        RDB_UseLastOpenedProjects_Selected.TabIndex = 302
        RDB_UseLastOpenedProjects_Selected.Tag = "2"
        RDB_UseLastOpenedProjects_Selected.Text = "Selection (open the selected projects)"
        ToolTip_Main.SetToolTip(RDB_UseLastOpenedProjects_Selected, "Open Selected Projects")
        RDB_UseLastOpenedProjects_Selected.UseVisualStyleBackColor = True
        ' 
        ' BTN_DesktopShortcut
        ' 
        BTN_DesktopShortcut.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        BTN_DesktopShortcut.BackColor = Color.Silver
        BTN_DesktopShortcut.Font = New Font("Consolas", 9.75F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        BTN_DesktopShortcut.Location = New Point(1026, 844)
        BTN_DesktopShortcut.Name = "BTN_DesktopShortcut"
        BTN_DesktopShortcut.Size = New Size(147, 45)
        BTN_DesktopShortcut.TabIndex = 400
        BTN_DesktopShortcut.Text = "Create Shortcut"
        BTN_DesktopShortcut.UseVisualStyleBackColor = False
        ' 
        ' BTN_StartSelection
        ' 
        BTN_StartSelection.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        BTN_StartSelection.Font = New Font("Consolas", 9.75F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        BTN_StartSelection.Location = New Point(1215, 844)
        BTN_StartSelection.Name = "BTN_StartSelection"
        BTN_StartSelection.Size = New Size(147, 45)
        BTN_StartSelection.TabIndex = 401
        BTN_StartSelection.Text = "▶ Start Selected"
        BTN_StartSelection.UseVisualStyleBackColor = True
        ' 
        ' BTN_StartRecent
        ' 
        BTN_StartRecent.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        BTN_StartRecent.Font = New Font("Consolas", 9.75F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        BTN_StartRecent.Location = New Point(1398, 844)
        BTN_StartRecent.Name = "BTN_StartRecent"
        BTN_StartRecent.Size = New Size(147, 45)
        BTN_StartRecent.TabIndex = 402
        BTN_StartRecent.Text = "▶ Start Recent"
        BTN_StartRecent.UseVisualStyleBackColor = True
        ' 
        ' BTN_Start
        ' 
        BTN_Start.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        BTN_Start.BackColor = Color.Silver
        BTN_Start.Font = New Font("Consolas", 9.75F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        BTN_Start.Location = New Point(1575, 844)
        BTN_Start.Name = "BTN_Start"
        BTN_Start.Size = New Size(147, 45)
        BTN_Start.TabIndex = 403
        BTN_Start.Text = "▶ Start"
        ToolTip_Main.SetToolTip(BTN_Start, "Launch EPLAN with selected configuration")
        BTN_Start.UseVisualStyleBackColor = False
        ' 
        ' GBX_StartupOptions
        ' 
        GBX_StartupOptions.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        GBX_StartupOptions.Controls.Add(TXT_webService)
        GBX_StartupOptions.Controls.Add(Txt_Batchserver)
        GBX_StartupOptions.Controls.Add(CBB_Variant)
        GBX_StartupOptions.Controls.Add(CBX_LicenceMGR)
        GBX_StartupOptions.Controls.Add(BTN_Browse_RequestOfflineLicense)
        GBX_StartupOptions.Controls.Add(BTN_Browse_OfflineLicense)
        GBX_StartupOptions.Controls.Add(TXT_RequestOfflineLicense_Path)
        GBX_StartupOptions.Controls.Add(TXT_OfflineLicense_Path)
        GBX_StartupOptions.Controls.Add(LBL_CustomArgument)
        GBX_StartupOptions.Controls.Add(TXT_CustomArgument)
        GBX_StartupOptions.Controls.Add(BTN_Browse_ReturnLicense)
        GBX_StartupOptions.Controls.Add(BTN_BROWSE_LICENCE)
        GBX_StartupOptions.Controls.Add(TXT_ReturnLicensePath)
        GBX_StartupOptions.Controls.Add(TXT_LicencePath)
        GBX_StartupOptions.Controls.Add(TXT_PathsScheme)
        GBX_StartupOptions.Controls.Add(CBX_NoUserRightsDialog)
        GBX_StartupOptions.Controls.Add(CBX_RestartOnCrash)
        GBX_StartupOptions.Controls.Add(CBX_AttachDebugger)
        GBX_StartupOptions.Controls.Add(CBX_Auto)
        GBX_StartupOptions.Controls.Add(CBX_PathsScheme)
        GBX_StartupOptions.Controls.Add(CBX_ProjectManagement)
        GBX_StartupOptions.Controls.Add(CBX_PartsManagement)
        GBX_StartupOptions.Controls.Add(CBX_Nosplash)
        GBX_StartupOptions.Controls.Add(CBX_Minimized)
        GBX_StartupOptions.Controls.Add(CBX_Maximized)
        GBX_StartupOptions.Controls.Add(CBX_autoRegAddon)
        GBX_StartupOptions.Controls.Add(CBX_Quiet)
        GBX_StartupOptions.Controls.Add(CBB_Frame)
        GBX_StartupOptions.Controls.Add(CBX_Frame)
        GBX_StartupOptions.Controls.Add(CBB_Language)
        GBX_StartupOptions.Controls.Add(CBX_Language)
        GBX_StartupOptions.Controls.Add(Panel1)
        GBX_StartupOptions.Controls.Add(Panel2)
        GBX_StartupOptions.Location = New Point(342, 10)
        GBX_StartupOptions.Name = "GBX_StartupOptions"
        GBX_StartupOptions.Size = New Size(1382, 320)
        GBX_StartupOptions.TabIndex = 2
        GBX_StartupOptions.TabStop = False
        GBX_StartupOptions.Text = "Startup Options"
        ' 
        ' TXT_webService
        ' 
        TXT_webService.Location = New Point(880, 230)
        TXT_webService.Name = "TXT_webService"
        TXT_webService.Size = New Size(425, 22)
        TXT_webService.TabIndex = 84
        ToolTip_Main.SetToolTip(TXT_webService, "Enter the PathsScheme configuration file path")
        ' 
        ' Txt_Batchserver
        ' 
        Txt_Batchserver.Location = New Point(880, 201)
        Txt_Batchserver.Name = "Txt_Batchserver"
        Txt_Batchserver.Size = New Size(425, 22)
        Txt_Batchserver.TabIndex = 82
        ToolTip_Main.SetToolTip(Txt_Batchserver, "Enter the batch server port (default:50000)")
        ' 
        ' CBB_Variant
        ' 
        CBB_Variant.DropDownStyle = ComboBoxStyle.DropDownList
        CBB_Variant.FormattingEnabled = True
        CBB_Variant.Items.AddRange(New Object() {"""Electric P8""", "Fluid", "FluidMan", "ProPanel", "PPE", "View", "CPM", "FHC", "Education", "Trial"})
        CBB_Variant.Location = New Point(18, 19)
        CBB_Variant.MaxDropDownItems = 16
        CBB_Variant.Name = "CBB_Variant"
        CBB_Variant.Size = New Size(404, 22)
        CBB_Variant.TabIndex = 31
        ToolTip_Main.SetToolTip(CBB_Variant, "Select the EPLAN variant")
        ' 
        ' CBX_LicenceMGR
        ' 
        CBX_LicenceMGR.AutoSize = True
        CBX_LicenceMGR.Location = New Point(456, 47)
        CBX_LicenceMGR.Name = "CBX_LicenceMGR"
        CBX_LicenceMGR.Size = New Size(208, 18)
        CBX_LicenceMGR.TabIndex = 47
        CBX_LicenceMGR.Text = "Start with licence manager"
        ToolTip_Main.SetToolTip(CBX_LicenceMGR, "Launch EPLAN License Manager instead of main application")
        CBX_LicenceMGR.UseVisualStyleBackColor = True
        ' 
        ' BTN_Browse_RequestOfflineLicense
        ' 
        BTN_Browse_RequestOfflineLicense.Location = New Point(1311, 97)
        BTN_Browse_RequestOfflineLicense.Name = "BTN_Browse_RequestOfflineLicense"
        BTN_Browse_RequestOfflineLicense.Size = New Size(63, 27)
        BTN_Browse_RequestOfflineLicense.TabIndex = 69
        BTN_Browse_RequestOfflineLicense.Text = "..."
        BTN_Browse_RequestOfflineLicense.UseVisualStyleBackColor = True
        ' 
        ' BTN_Browse_OfflineLicense
        ' 
        BTN_Browse_OfflineLicense.Location = New Point(1311, 126)
        BTN_Browse_OfflineLicense.Name = "BTN_Browse_OfflineLicense"
        BTN_Browse_OfflineLicense.Size = New Size(63, 27)
        BTN_Browse_OfflineLicense.TabIndex = 72
        BTN_Browse_OfflineLicense.Text = "..."
        ToolTip_Main.SetToolTip(BTN_Browse_OfflineLicense, "Browse for licence file location")
        BTN_Browse_OfflineLicense.UseVisualStyleBackColor = True
        ' 
        ' TXT_RequestOfflineLicense_Path
        ' 
        TXT_RequestOfflineLicense_Path.Location = New Point(878, 97)
        TXT_RequestOfflineLicense_Path.Name = "TXT_RequestOfflineLicense_Path"
        TXT_RequestOfflineLicense_Path.Size = New Size(427, 22)
        TXT_RequestOfflineLicense_Path.TabIndex = 68
        ' 
        ' TXT_OfflineLicense_Path
        ' 
        TXT_OfflineLicense_Path.Location = New Point(878, 126)
        TXT_OfflineLicense_Path.Name = "TXT_OfflineLicense_Path"
        TXT_OfflineLicense_Path.Size = New Size(427, 22)
        TXT_OfflineLicense_Path.TabIndex = 71
        ToolTip_Main.SetToolTip(TXT_OfflineLicense_Path, "Path to the licence file (*.lic)")
        ' 
        ' LBL_CustomArgument
        ' 
        LBL_CustomArgument.AutoSize = True
        LBL_CustomArgument.Location = New Point(17, 237)
        LBL_CustomArgument.Name = "LBL_CustomArgument"
        LBL_CustomArgument.Size = New Size(112, 14)
        LBL_CustomArgument.TabIndex = 14
        LBL_CustomArgument.Text = "Custom Argument"
        ' 
        ' TXT_CustomArgument
        ' 
        TXT_CustomArgument.Font = New Font("Consolas", 9F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        TXT_CustomArgument.ForeColor = Color.Red
        TXT_CustomArgument.Location = New Point(17, 255)
        TXT_CustomArgument.Multiline = True
        TXT_CustomArgument.Name = "TXT_CustomArgument"
        TXT_CustomArgument.Size = New Size(612, 59)
        TXT_CustomArgument.TabIndex = 45
        ToolTip_Main.SetToolTip(TXT_CustomArgument, "Enter custom command-line arguments for EPLAN")
        ' 
        ' BTN_Browse_ReturnLicense
        ' 
        BTN_Browse_ReturnLicense.Location = New Point(1311, 42)
        BTN_Browse_ReturnLicense.Name = "BTN_Browse_ReturnLicense"
        BTN_Browse_ReturnLicense.Size = New Size(63, 27)
        BTN_Browse_ReturnLicense.TabIndex = 63
        BTN_Browse_ReturnLicense.Text = "..."
        BTN_Browse_ReturnLicense.UseVisualStyleBackColor = True
        ' 
        ' BTN_BROWSE_LICENCE
        ' 
        BTN_BROWSE_LICENCE.Location = New Point(1311, 68)
        BTN_BROWSE_LICENCE.Name = "BTN_BROWSE_LICENCE"
        BTN_BROWSE_LICENCE.Size = New Size(63, 27)
        BTN_BROWSE_LICENCE.TabIndex = 66
        BTN_BROWSE_LICENCE.Text = "..."
        ToolTip_Main.SetToolTip(BTN_BROWSE_LICENCE, "Browse for licence file location")
        BTN_BROWSE_LICENCE.UseVisualStyleBackColor = True
        ' 
        ' TXT_ReturnLicensePath
        ' 
        TXT_ReturnLicensePath.Location = New Point(878, 42)
        TXT_ReturnLicensePath.Name = "TXT_ReturnLicensePath"
        TXT_ReturnLicensePath.Size = New Size(427, 22)
        TXT_ReturnLicensePath.TabIndex = 62
        ' 
        ' TXT_LicencePath
        ' 
        TXT_LicencePath.Location = New Point(878, 68)
        TXT_LicencePath.Name = "TXT_LicencePath"
        TXT_LicencePath.Size = New Size(427, 22)
        TXT_LicencePath.TabIndex = 65
        ToolTip_Main.SetToolTip(TXT_LicencePath, "Path to the licence file (*.lic)")
        ' 
        ' TXT_PathsScheme
        ' 
        TXT_PathsScheme.Location = New Point(127, 201)
        TXT_PathsScheme.Name = "TXT_PathsScheme"
        TXT_PathsScheme.Size = New Size(502, 22)
        TXT_PathsScheme.TabIndex = 42
        ToolTip_Main.SetToolTip(TXT_PathsScheme, "Enter the PathsScheme configuration file path")
        ' 
        ' CBX_NoUserRightsDialog
        ' 
        CBX_NoUserRightsDialog.AutoSize = True
        CBX_NoUserRightsDialog.Location = New Point(456, 23)
        CBX_NoUserRightsDialog.Name = "CBX_NoUserRightsDialog"
        CBX_NoUserRightsDialog.Size = New Size(173, 18)
        CBX_NoUserRightsDialog.TabIndex = 46
        CBX_NoUserRightsDialog.Text = "No User Rights Dialog"
        ToolTip_Main.SetToolTip(CBX_NoUserRightsDialog, "Turn off calling user rights dialog. If user rights check fails, EPLAN application will terminate. This dialog will be shown per default if it is needed`.")
        CBX_NoUserRightsDialog.UseVisualStyleBackColor = True
        ' 
        ' CBX_RestartOnCrash
        ' 
        CBX_RestartOnCrash.AutoSize = True
        CBX_RestartOnCrash.Location = New Point(873, 288)
        CBX_RestartOnCrash.Name = "CBX_RestartOnCrash"
        CBX_RestartOnCrash.Size = New Size(138, 18)
        CBX_RestartOnCrash.TabIndex = 91
        CBX_RestartOnCrash.Text = "Restart on Crash"
        ToolTip_Main.SetToolTip(CBX_RestartOnCrash, "Restart EPLAN after a crash occurred.")
        CBX_RestartOnCrash.UseVisualStyleBackColor = True
        ' 
        ' CBX_AttachDebugger
        ' 
        CBX_AttachDebugger.AutoSize = True
        CBX_AttachDebugger.Location = New Point(684, 288)
        CBX_AttachDebugger.Name = "CBX_AttachDebugger"
        CBX_AttachDebugger.Size = New Size(131, 18)
        CBX_AttachDebugger.TabIndex = 90
        CBX_AttachDebugger.Text = "Attach Debugger"
        ToolTip_Main.SetToolTip(CBX_AttachDebugger, "Attach a debugger window")
        CBX_AttachDebugger.UseVisualStyleBackColor = True
        ' 
        ' CBX_Auto
        ' 
        CBX_Auto.AutoSize = True
        CBX_Auto.Location = New Point(1037, 288)
        CBX_Auto.Name = "CBX_Auto"
        CBX_Auto.Size = New Size(54, 18)
        CBX_Auto.TabIndex = 92
        CBX_Auto.Text = "Auto"
        ToolTip_Main.SetToolTip(CBX_Auto, "Close Eplan automatically after starting and executing the arguments")
        CBX_Auto.UseVisualStyleBackColor = True
        ' 
        ' CBX_PathsScheme
        ' 
        CBX_PathsScheme.AutoSize = True
        CBX_PathsScheme.Location = New Point(17, 204)
        CBX_PathsScheme.Name = "CBX_PathsScheme"
        CBX_PathsScheme.Size = New Size(103, 18)
        CBX_PathsScheme.TabIndex = 41
        CBX_PathsScheme.Text = "PathsScheme"
        ToolTip_Main.SetToolTip(CBX_PathsScheme, "Enable custom PathsScheme configuration")
        CBX_PathsScheme.UseVisualStyleBackColor = True
        ' 
        ' CBX_ProjectManagement
        ' 
        CBX_ProjectManagement.AutoSize = True
        CBX_ProjectManagement.Location = New Point(456, 81)
        CBX_ProjectManagement.Name = "CBX_ProjectManagement"
        CBX_ProjectManagement.Size = New Size(152, 18)
        CBX_ProjectManagement.TabIndex = 48
        CBX_ProjectManagement.Text = "Project Management"
        ToolTip_Main.SetToolTip(CBX_ProjectManagement, "Enable Project Management module at startup")
        CBX_ProjectManagement.UseVisualStyleBackColor = True
        ' 
        ' CBX_PartsManagement
        ' 
        CBX_PartsManagement.AutoSize = True
        CBX_PartsManagement.Location = New Point(456, 106)
        CBX_PartsManagement.Name = "CBX_PartsManagement"
        CBX_PartsManagement.Size = New Size(138, 18)
        CBX_PartsManagement.TabIndex = 49
        CBX_PartsManagement.Text = "Parts Management"
        ToolTip_Main.SetToolTip(CBX_PartsManagement, "Enable Parts Management module at startup")
        CBX_PartsManagement.UseVisualStyleBackColor = True
        ' 
        ' CBX_Nosplash
        ' 
        CBX_Nosplash.AutoSize = True
        CBX_Nosplash.Location = New Point(17, 103)
        CBX_Nosplash.Name = "CBX_Nosplash"
        CBX_Nosplash.Size = New Size(82, 18)
        CBX_Nosplash.TabIndex = 36
        CBX_Nosplash.Text = "NoSplash"
        ToolTip_Main.SetToolTip(CBX_Nosplash, "Start EPLAN without showing the splash screen")
        CBX_Nosplash.UseVisualStyleBackColor = True
        ' 
        ' CBX_Minimized
        ' 
        CBX_Minimized.AutoSize = True
        CBX_Minimized.Location = New Point(126, 102)
        CBX_Minimized.Name = "CBX_Minimized"
        CBX_Minimized.Size = New Size(89, 18)
        CBX_Minimized.TabIndex = 37
        CBX_Minimized.Text = "Minimized"
        ToolTip_Main.SetToolTip(CBX_Minimized, "Start EPLAN with minimized window")
        CBX_Minimized.UseVisualStyleBackColor = True
        ' 
        ' CBX_Maximized
        ' 
        CBX_Maximized.AutoSize = True
        CBX_Maximized.Location = New Point(338, 103)
        CBX_Maximized.Name = "CBX_Maximized"
        CBX_Maximized.Size = New Size(89, 18)
        CBX_Maximized.TabIndex = 38
        CBX_Maximized.Text = "Maximized"
        ToolTip_Main.SetToolTip(CBX_Maximized, "Start EPLAN with maximized window")
        CBX_Maximized.UseVisualStyleBackColor = True
        ' 
        ' CBX_autoRegAddon
        ' 
        CBX_autoRegAddon.AutoSize = True
        CBX_autoRegAddon.Location = New Point(17, 161)
        CBX_autoRegAddon.Name = "CBX_autoRegAddon"
        CBX_autoRegAddon.Size = New Size(124, 18)
        CBX_autoRegAddon.TabIndex = 40
        CBX_autoRegAddon.Text = "Register Addon"
        ToolTip_Main.SetToolTip(CBX_autoRegAddon, "New installed add-ons will be registered at startup.")
        CBX_autoRegAddon.UseVisualStyleBackColor = True
        ' 
        ' CBX_Quiet
        ' 
        CBX_Quiet.AutoSize = True
        CBX_Quiet.Location = New Point(17, 129)
        CBX_Quiet.Name = "CBX_Quiet"
        CBX_Quiet.Size = New Size(61, 18)
        CBX_Quiet.TabIndex = 39
        CBX_Quiet.Text = "Quiet"
        ToolTip_Main.SetToolTip(CBX_Quiet, "Start EPLAN without displaying dialogs or messages")
        CBX_Quiet.UseVisualStyleBackColor = True
        ' 
        ' CBB_Frame
        ' 
        CBB_Frame.FormattingEnabled = True
        CBB_Frame.Items.AddRange(New Object() {"0: Hides this window And passes activation to another window.", "1: Activates And displays the window. If the window Is minimized Or maximized, Windows restores it to its original size And position.", "2: Activates the window And displays it as an icon.", "3: Activates the window And displays it as a maximized window.", "4: Displays the window as an icon. The window that Is currently active remains active.", "5: Activates the window And displays it in its current size And position.", "6: Minimizes the window And activates the top-level window in the system's list.", "7: Displays the window as an icon. The window that is currently active remains active.", "8: Displays the window in its current state. The window that is currently active remains active.", "9: Activates and displays the window. If the window is minimized or maximized, Windows restores it to its original size and position."})
        CBB_Frame.Location = New Point(126, 73)
        CBB_Frame.MaxDropDownItems = 16
        CBB_Frame.Name = "CBB_Frame"
        CBB_Frame.Size = New Size(295, 22)
        CBB_Frame.TabIndex = 35
        ToolTip_Main.SetToolTip(CBB_Frame, "Determines how the EPLAN mainframe should be shown:")
        ' 
        ' CBX_Frame
        ' 
        CBX_Frame.AutoSize = True
        CBX_Frame.Location = New Point(17, 72)
        CBX_Frame.Name = "CBX_Frame"
        CBX_Frame.Size = New Size(61, 18)
        CBX_Frame.TabIndex = 34
        CBX_Frame.Text = "Frame"
        CBX_Frame.UseVisualStyleBackColor = True
        ' 
        ' CBB_Language
        ' 
        CBB_Language.FormattingEnabled = True
        CBB_Language.Items.AddRange(New Object() {"Brazilian pt_BR", "Chinese Simplified zh_CN", "Chinese Traditional zh_TW", "Czech cs_CZ", "Dutch nl_NL", "English en_US", "French fr_FR", "German de_DE", "Hungarian hu_HU", "Italian it_IT", "Japanese ja_JP", "Korean ko_KR", "Polish pl_PL", "Portuguese pt_PT", "Romanian ro_RO", "Russian ru_RU", "Spanish es_ES", "Swedish sv_SE", "Turkish tr_TR"})
        CBB_Language.Location = New Point(126, 46)
        CBB_Language.MaxDropDownItems = 16
        CBB_Language.Name = "CBB_Language"
        CBB_Language.Size = New Size(295, 22)
        CBB_Language.TabIndex = 33
        ToolTip_Main.SetToolTip(CBB_Language, "Select the language for EPLAN interface")
        ' 
        ' CBX_Language
        ' 
        CBX_Language.AutoSize = True
        CBX_Language.Location = New Point(18, 48)
        CBX_Language.Name = "CBX_Language"
        CBX_Language.Size = New Size(82, 18)
        CBX_Language.TabIndex = 32
        CBX_Language.Text = "Language"
        ToolTip_Main.SetToolTip(CBX_Language, "Enable language selection")
        CBX_Language.UseVisualStyleBackColor = True
        ' 
        ' Panel1
        ' 
        Panel1.BorderStyle = BorderStyle.FixedSingle
        Panel1.Controls.Add(CBX_OfflineLicense)
        Panel1.Controls.Add(CBX_NoLicenseDialog)
        Panel1.Controls.Add(CBX_UseSpecificLicence)
        Panel1.Controls.Add(CBX_ReturnLicense)
        Panel1.Controls.Add(CBX_RequestOfflineLicense)
        Panel1.Location = New Point(670, 11)
        Panel1.Name = "Panel1"
        Panel1.Size = New Size(706, 150)
        Panel1.TabIndex = 28
        ' 
        ' CBX_OfflineLicense
        ' 
        CBX_OfflineLicense.AutoSize = True
        CBX_OfflineLicense.Location = New Point(13, 117)
        CBX_OfflineLicense.Name = "CBX_OfflineLicense"
        CBX_OfflineLicense.Size = New Size(131, 18)
        CBX_OfflineLicense.TabIndex = 70
        CBX_OfflineLicense.Text = "Offline licence"
        ToolTip_Main.SetToolTip(CBX_OfflineLicense, "Use a specific licence file for EPLAN startup")
        CBX_OfflineLicense.UseVisualStyleBackColor = True
        ' 
        ' CBX_NoLicenseDialog
        ' 
        CBX_NoLicenseDialog.AutoSize = True
        CBX_NoLicenseDialog.Location = New Point(13, 5)
        CBX_NoLicenseDialog.Name = "CBX_NoLicenseDialog"
        CBX_NoLicenseDialog.Size = New Size(145, 18)
        CBX_NoLicenseDialog.TabIndex = 60
        CBX_NoLicenseDialog.Text = "No License Dialog"
        ToolTip_Main.SetToolTip(CBX_NoLicenseDialog, "Turn off calling license dialog.")
        CBX_NoLicenseDialog.UseVisualStyleBackColor = True
        ' 
        ' CBX_UseSpecificLicence
        ' 
        CBX_UseSpecificLicence.AutoSize = True
        CBX_UseSpecificLicence.Location = New Point(13, 59)
        CBX_UseSpecificLicence.Name = "CBX_UseSpecificLicence"
        CBX_UseSpecificLicence.Size = New Size(103, 18)
        CBX_UseSpecificLicence.TabIndex = 64
        CBX_UseSpecificLicence.Text = "Use licence"
        ToolTip_Main.SetToolTip(CBX_UseSpecificLicence, "Use a specific licence file for EPLAN startup")
        CBX_UseSpecificLicence.UseVisualStyleBackColor = True
        ' 
        ' CBX_ReturnLicense
        ' 
        CBX_ReturnLicense.AutoSize = True
        CBX_ReturnLicense.Location = New Point(13, 33)
        CBX_ReturnLicense.Name = "CBX_ReturnLicense"
        CBX_ReturnLicense.Size = New Size(124, 18)
        CBX_ReturnLicense.TabIndex = 61
        CBX_ReturnLicense.Text = "Return licence"
        CBX_ReturnLicense.UseVisualStyleBackColor = True
        ' 
        ' CBX_RequestOfflineLicense
        ' 
        CBX_RequestOfflineLicense.AutoSize = True
        CBX_RequestOfflineLicense.Location = New Point(13, 88)
        CBX_RequestOfflineLicense.Name = "CBX_RequestOfflineLicense"
        CBX_RequestOfflineLicense.Size = New Size(187, 18)
        CBX_RequestOfflineLicense.TabIndex = 67
        CBX_RequestOfflineLicense.Text = "Request Offline License"
        CBX_RequestOfflineLicense.UseVisualStyleBackColor = True
        ' 
        ' Panel2
        ' 
        Panel2.BorderStyle = BorderStyle.FixedSingle
        Panel2.Controls.Add(CBX_BatchServer)
        Panel2.Controls.Add(CBX_webService)
        Panel2.Controls.Add(CBX_NoRemoting)
        Panel2.Location = New Point(670, 173)
        Panel2.Name = "Panel2"
        Panel2.Size = New Size(706, 89)
        Panel2.TabIndex = 29
        ' 
        ' CBX_BatchServer
        ' 
        CBX_BatchServer.AutoSize = True
        CBX_BatchServer.Location = New Point(13, 26)
        CBX_BatchServer.Name = "CBX_BatchServer"
        CBX_BatchServer.Size = New Size(110, 18)
        CBX_BatchServer.TabIndex = 81
        CBX_BatchServer.Text = "Batch Server"
        ToolTip_Main.SetToolTip(CBX_BatchServer, "Use eplan as a batch server.")
        CBX_BatchServer.UseVisualStyleBackColor = True
        ' 
        ' CBX_webService
        ' 
        CBX_webService.AutoSize = True
        CBX_webService.Location = New Point(13, 55)
        CBX_webService.Name = "CBX_webService"
        CBX_webService.Size = New Size(103, 18)
        CBX_webService.TabIndex = 83
        CBX_webService.Text = "Web Service"
        ToolTip_Main.SetToolTip(CBX_webService, "Enable custom PathsScheme configuration")
        CBX_webService.UseVisualStyleBackColor = True
        ' 
        ' CBX_NoRemoting
        ' 
        CBX_NoRemoting.AutoSize = True
        CBX_NoRemoting.Location = New Point(13, 2)
        CBX_NoRemoting.Name = "CBX_NoRemoting"
        CBX_NoRemoting.Size = New Size(201, 18)
        CBX_NoRemoting.TabIndex = 80
        CBX_NoRemoting.Text = "No Remote Functionalities"
        ToolTip_Main.SetToolTip(CBX_NoRemoting, "No Eplan Remoting functionalities are available.")
        CBX_NoRemoting.UseVisualStyleBackColor = True
        ' 
        ' GBX_Configuration
        ' 
        GBX_Configuration.Controls.Add(TXT_Password)
        GBX_Configuration.Controls.Add(CBX_Password)
        GBX_Configuration.Controls.Add(CBX_User)
        GBX_Configuration.Controls.Add(CBB_User)
        GBX_Configuration.Controls.Add(CBX_Station)
        GBX_Configuration.Controls.Add(CBB_Station)
        GBX_Configuration.Controls.Add(CBX_Company)
        GBX_Configuration.Controls.Add(CBB_Company)
        GBX_Configuration.Location = New Point(176, 10)
        GBX_Configuration.Name = "GBX_Configuration"
        GBX_Configuration.Size = New Size(160, 320)
        GBX_Configuration.TabIndex = 1
        GBX_Configuration.TabStop = False
        GBX_Configuration.Text = "Configuration"
        ' 
        ' TXT_Password
        ' 
        TXT_Password.Location = New Point(6, 226)
        TXT_Password.Name = "TXT_Password"
        TXT_Password.Size = New Size(148, 22)
        TXT_Password.TabIndex = 17
        ToolTip_Main.SetToolTip(TXT_Password, "Enter the password for the user")
        ' 
        ' CBX_Password
        ' 
        CBX_Password.AutoSize = True
        CBX_Password.Location = New Point(13, 205)
        CBX_Password.Name = "CBX_Password"
        CBX_Password.Size = New Size(82, 18)
        CBX_Password.TabIndex = 16
        CBX_Password.Text = "Password"
        ToolTip_Main.SetToolTip(CBX_Password, "Enable user selection")
        CBX_Password.UseVisualStyleBackColor = True
        ' 
        ' CBX_User
        ' 
        CBX_User.AutoSize = True
        CBX_User.Location = New Point(15, 139)
        CBX_User.Name = "CBX_User"
        CBX_User.Size = New Size(54, 18)
        CBX_User.TabIndex = 14
        CBX_User.Text = "User"
        ToolTip_Main.SetToolTip(CBX_User, "Enable user selection")
        CBX_User.UseVisualStyleBackColor = True
        ' 
        ' CBB_User
        ' 
        CBB_User.DropDownStyle = ComboBoxStyle.DropDownList
        CBB_User.Enabled = False
        CBB_User.FormattingEnabled = True
        CBB_User.Location = New Point(6, 169)
        CBB_User.Name = "CBB_User"
        CBB_User.Size = New Size(148, 22)
        CBB_User.TabIndex = 15
        ToolTip_Main.SetToolTip(CBB_User, "Select the user account for EPLAN startup")
        ' 
        ' CBX_Station
        ' 
        CBX_Station.AutoSize = True
        CBX_Station.Location = New Point(15, 79)
        CBX_Station.Name = "CBX_Station"
        CBX_Station.Size = New Size(75, 18)
        CBX_Station.TabIndex = 12
        CBX_Station.Text = "Station"
        ToolTip_Main.SetToolTip(CBX_Station, "Enable station selection")
        CBX_Station.UseVisualStyleBackColor = True
        ' 
        ' CBB_Station
        ' 
        CBB_Station.DropDownStyle = ComboBoxStyle.DropDownList
        CBB_Station.Enabled = False
        CBB_Station.FormattingEnabled = True
        CBB_Station.Location = New Point(6, 105)
        CBB_Station.Name = "CBB_Station"
        CBB_Station.Size = New Size(148, 22)
        CBB_Station.TabIndex = 13
        ToolTip_Main.SetToolTip(CBB_Station, "Select the station configuration for EPLAN startup")
        ' 
        ' CBX_Company
        ' 
        CBX_Company.AutoSize = True
        CBX_Company.Location = New Point(13, 25)
        CBX_Company.Name = "CBX_Company"
        CBX_Company.Size = New Size(75, 18)
        CBX_Company.TabIndex = 10
        CBX_Company.Text = "Company"
        ToolTip_Main.SetToolTip(CBX_Company, "Enable company selection")
        CBX_Company.UseVisualStyleBackColor = True
        ' 
        ' CBB_Company
        ' 
        CBB_Company.DropDownStyle = ComboBoxStyle.DropDownList
        CBB_Company.Enabled = False
        CBB_Company.FormattingEnabled = True
        CBB_Company.Location = New Point(6, 47)
        CBB_Company.Name = "CBB_Company"
        CBB_Company.Size = New Size(148, 22)
        CBB_Company.TabIndex = 11
        ToolTip_Main.SetToolTip(CBB_Company, "Select the company configuration for EPLAN startup")
        ' 
        ' GBX_EplanVersion
        ' 
        GBX_EplanVersion.Controls.Add(CBX_VERSION9)
        GBX_EplanVersion.Controls.Add(CBX_VERSION10)
        GBX_EplanVersion.Controls.Add(CBX_VERSION8)
        GBX_EplanVersion.Controls.Add(CBX_VERSION7)
        GBX_EplanVersion.Controls.Add(CBX_VERSION6)
        GBX_EplanVersion.Controls.Add(CBX_VERSION5)
        GBX_EplanVersion.Controls.Add(CBX_VERSION4)
        GBX_EplanVersion.Controls.Add(CBX_VERSION3)
        GBX_EplanVersion.Controls.Add(CBX_VERSION2)
        GBX_EplanVersion.Controls.Add(CBX_VERSION1)
        GBX_EplanVersion.Location = New Point(10, 10)
        GBX_EplanVersion.Name = "GBX_EplanVersion"
        GBX_EplanVersion.Size = New Size(160, 320)
        GBX_EplanVersion.TabIndex = 0
        GBX_EplanVersion.TabStop = False
        GBX_EplanVersion.Text = "EPLAN Version"
        ' 
        ' CBX_VERSION9
        ' 
        CBX_VERSION9.AutoSize = True
        CBX_VERSION9.Location = New Point(15, 227)
        CBX_VERSION9.Name = "CBX_VERSION9"
        CBX_VERSION9.Size = New Size(15, 14)
        CBX_VERSION9.TabIndex = 8
        ToolTip_Main.SetToolTip(CBX_VERSION9, "Select EPLAN")
        CBX_VERSION9.UseVisualStyleBackColor = True
        ' 
        ' CBX_VERSION10
        ' 
        CBX_VERSION10.AutoSize = True
        CBX_VERSION10.Location = New Point(15, 252)
        CBX_VERSION10.Name = "CBX_VERSION10"
        CBX_VERSION10.Size = New Size(15, 14)
        CBX_VERSION10.TabIndex = 9
        ToolTip_Main.SetToolTip(CBX_VERSION10, "Select EPLAN")
        CBX_VERSION10.UseVisualStyleBackColor = True
        ' 
        ' CBX_VERSION8
        ' 
        CBX_VERSION8.AutoSize = True
        CBX_VERSION8.Location = New Point(15, 202)
        CBX_VERSION8.Name = "CBX_VERSION8"
        CBX_VERSION8.Size = New Size(15, 14)
        CBX_VERSION8.TabIndex = 7
        ToolTip_Main.SetToolTip(CBX_VERSION8, "Select EPLAN")
        CBX_VERSION8.UseVisualStyleBackColor = True
        ' 
        ' CBX_VERSION7
        ' 
        CBX_VERSION7.AutoSize = True
        CBX_VERSION7.Location = New Point(15, 177)
        CBX_VERSION7.Name = "CBX_VERSION7"
        CBX_VERSION7.Size = New Size(15, 14)
        CBX_VERSION7.TabIndex = 6
        ToolTip_Main.SetToolTip(CBX_VERSION7, "Select EPLAN")
        CBX_VERSION7.UseVisualStyleBackColor = True
        ' 
        ' CBX_VERSION6
        ' 
        CBX_VERSION6.AutoSize = True
        CBX_VERSION6.Location = New Point(15, 150)
        CBX_VERSION6.Name = "CBX_VERSION6"
        CBX_VERSION6.Size = New Size(15, 14)
        CBX_VERSION6.TabIndex = 5
        ToolTip_Main.SetToolTip(CBX_VERSION6, "Select EPLAN")
        CBX_VERSION6.UseVisualStyleBackColor = True
        ' 
        ' CBX_VERSION5
        ' 
        CBX_VERSION5.AutoSize = True
        CBX_VERSION5.Location = New Point(15, 125)
        CBX_VERSION5.Name = "CBX_VERSION5"
        CBX_VERSION5.Size = New Size(15, 14)
        CBX_VERSION5.TabIndex = 4
        ToolTip_Main.SetToolTip(CBX_VERSION5, "Select EPLAN")
        CBX_VERSION5.UseVisualStyleBackColor = True
        ' 
        ' CBX_VERSION4
        ' 
        CBX_VERSION4.AutoSize = True
        CBX_VERSION4.Location = New Point(15, 100)
        CBX_VERSION4.Name = "CBX_VERSION4"
        CBX_VERSION4.Size = New Size(15, 14)
        CBX_VERSION4.TabIndex = 3
        ToolTip_Main.SetToolTip(CBX_VERSION4, "Select EPLAN")
        CBX_VERSION4.UseVisualStyleBackColor = True
        ' 
        ' CBX_VERSION3
        ' 
        CBX_VERSION3.AutoSize = True
        CBX_VERSION3.Location = New Point(15, 75)
        CBX_VERSION3.Name = "CBX_VERSION3"
        CBX_VERSION3.Size = New Size(15, 14)
        CBX_VERSION3.TabIndex = 2
        ToolTip_Main.SetToolTip(CBX_VERSION3, "Select EPLAN")
        CBX_VERSION3.UseVisualStyleBackColor = True
        ' 
        ' CBX_VERSION2
        ' 
        CBX_VERSION2.AutoSize = True
        CBX_VERSION2.Location = New Point(15, 50)
        CBX_VERSION2.Name = "CBX_VERSION2"
        CBX_VERSION2.Size = New Size(15, 14)
        CBX_VERSION2.TabIndex = 1
        ToolTip_Main.SetToolTip(CBX_VERSION2, "Select EPLAN")
        CBX_VERSION2.UseVisualStyleBackColor = True
        ' 
        ' CBX_VERSION1
        ' 
        CBX_VERSION1.AutoSize = True
        CBX_VERSION1.Location = New Point(15, 25)
        CBX_VERSION1.Name = "CBX_VERSION1"
        CBX_VERSION1.Size = New Size(15, 14)
        CBX_VERSION1.TabIndex = 0
        ToolTip_Main.SetToolTip(CBX_VERSION1, "Select EPLAN")
        CBX_VERSION1.UseVisualStyleBackColor = True
        ' 
        ' GBX_Projects
        ' 
        GBX_Projects.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        GBX_Projects.Controls.Add(BTN_Refresh)
        GBX_Projects.Location = New Point(10, 340)
        GBX_Projects.Name = "GBX_Projects"
        GBX_Projects.Size = New Size(1714, 432)
        GBX_Projects.TabIndex = 3
        GBX_Projects.TabStop = False
        GBX_Projects.Text = "EPLAN Projects"
        ' 
        ' BTN_Refresh
        ' 
        BTN_Refresh.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        BTN_Refresh.Location = New Point(1599, 397)
        BTN_Refresh.Name = "BTN_Refresh"
        BTN_Refresh.Size = New Size(109, 29)
        BTN_Refresh.TabIndex = 250
        BTN_Refresh.Text = "Refresh"
        ToolTip_Main.SetToolTip(BTN_Refresh, "Reload project list from configured directories")
        BTN_Refresh.UseVisualStyleBackColor = True
        ' 
        ' TabPage2
        ' 
        TabPage2.Controls.Add(TXT_EPLANVERSION10)
        TabPage2.Controls.Add(BTN_BROWSE_EPLAN10)
        TabPage2.Controls.Add(TXT_EPLANVERSIONNAME10)
        TabPage2.Controls.Add(TXT_EPLANVERSION9)
        TabPage2.Controls.Add(BTN_BROWSE_EPLAN9)
        TabPage2.Controls.Add(TXT_EPLANVERSIONNAME9)
        TabPage2.Controls.Add(TXT_EPLANVERSION8)
        TabPage2.Controls.Add(BTN_BROWSE_EPLAN8)
        TabPage2.Controls.Add(TXT_EPLANVERSIONNAME8)
        TabPage2.Controls.Add(TXT_EPLANVERSION7)
        TabPage2.Controls.Add(BTN_BROWSE_EPLAN7)
        TabPage2.Controls.Add(TXT_EPLANVERSIONNAME7)
        TabPage2.Controls.Add(LBL_EplanVersionLabel)
        TabPage2.Controls.Add(LBL_EplanPathLabel)
        TabPage2.Controls.Add(LBL_SettingsTitle)
        TabPage2.Controls.Add(Btn_Clear)
        TabPage2.Controls.Add(BTN_SearchEplanVersions)
        TabPage2.Controls.Add(TXT_EPLANVERSION1)
        TabPage2.Controls.Add(BTN_BROWSE_EPLAN1)
        TabPage2.Controls.Add(TXT_EPLANVERSIONNAME1)
        TabPage2.Controls.Add(TXT_EPLANVERSION2)
        TabPage2.Controls.Add(BTN_BROWSE_EPLAN2)
        TabPage2.Controls.Add(TXT_EPLANVERSIONNAME2)
        TabPage2.Controls.Add(TXT_EPLANVERSION3)
        TabPage2.Controls.Add(BTN_BROWSE_EPLAN3)
        TabPage2.Controls.Add(TXT_EPLANVERSIONNAME3)
        TabPage2.Controls.Add(TXT_EPLANVERSION4)
        TabPage2.Controls.Add(BTN_BROWSE_EPLAN4)
        TabPage2.Controls.Add(TXT_EPLANVERSIONNAME4)
        TabPage2.Controls.Add(TXT_EPLANVERSION5)
        TabPage2.Controls.Add(BTN_BROWSE_EPLAN5)
        TabPage2.Controls.Add(TXT_EPLANVERSIONNAME5)
        TabPage2.Controls.Add(TXT_EPLANVERSION6)
        TabPage2.Controls.Add(BTN_BROWSE_EPLAN6)
        TabPage2.Controls.Add(TXT_EPLANVERSIONNAME6)
        TabPage2.Location = New Point(4, 24)
        TabPage2.Name = "TabPage2"
        TabPage2.Padding = New Padding(30)
        TabPage2.Size = New Size(1737, 908)
        TabPage2.TabIndex = 1
        TabPage2.Text = "Settings"
        TabPage2.UseVisualStyleBackColor = True
        ' 
        ' TXT_EPLANVERSION10
        ' 
        TXT_EPLANVERSION10.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        TXT_EPLANVERSION10.Location = New Point(33, 369)
        TXT_EPLANVERSION10.Name = "TXT_EPLANVERSION10"
        TXT_EPLANVERSION10.Size = New Size(754, 22)
        TXT_EPLANVERSION10.TabIndex = 1190
        ToolTip_Main.SetToolTip(TXT_EPLANVERSION10, "Path to EPLAN 2024 executable (eplan.exe)")
        ' 
        ' BTN_BROWSE_EPLAN10
        ' 
        BTN_BROWSE_EPLAN10.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        BTN_BROWSE_EPLAN10.Location = New Point(803, 369)
        BTN_BROWSE_EPLAN10.Name = "BTN_BROWSE_EPLAN10"
        BTN_BROWSE_EPLAN10.Size = New Size(170, 23)
        BTN_BROWSE_EPLAN10.TabIndex = 1191
        BTN_BROWSE_EPLAN10.Text = "Select EPLAN Folder"
        ToolTip_Main.SetToolTip(BTN_BROWSE_EPLAN10, "Browse for EPLAN 2024 installation folder")
        BTN_BROWSE_EPLAN10.UseVisualStyleBackColor = True
        ' 
        ' TXT_EPLANVERSIONNAME10
        ' 
        TXT_EPLANVERSIONNAME10.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        TXT_EPLANVERSIONNAME10.Location = New Point(989, 369)
        TXT_EPLANVERSIONNAME10.Name = "TXT_EPLANVERSIONNAME10"
        TXT_EPLANVERSIONNAME10.Size = New Size(100, 22)
        TXT_EPLANVERSIONNAME10.TabIndex = 1192
        ToolTip_Main.SetToolTip(TXT_EPLANVERSIONNAME10, "Display name for EPLAN 2024 version")
        ' 
        ' TXT_EPLANVERSION9
        ' 
        TXT_EPLANVERSION9.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        TXT_EPLANVERSION9.Location = New Point(33, 332)
        TXT_EPLANVERSION9.Name = "TXT_EPLANVERSION9"
        TXT_EPLANVERSION9.Size = New Size(754, 22)
        TXT_EPLANVERSION9.TabIndex = 1180
        ToolTip_Main.SetToolTip(TXT_EPLANVERSION9, "Path to EPLAN 2024 executable (eplan.exe)")
        ' 
        ' BTN_BROWSE_EPLAN9
        ' 
        BTN_BROWSE_EPLAN9.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        BTN_BROWSE_EPLAN9.Location = New Point(803, 332)
        BTN_BROWSE_EPLAN9.Name = "BTN_BROWSE_EPLAN9"
        BTN_BROWSE_EPLAN9.Size = New Size(170, 23)
        BTN_BROWSE_EPLAN9.TabIndex = 1181
        BTN_BROWSE_EPLAN9.Text = "Select EPLAN Folder"
        ToolTip_Main.SetToolTip(BTN_BROWSE_EPLAN9, "Browse for EPLAN 2024 installation folder")
        BTN_BROWSE_EPLAN9.UseVisualStyleBackColor = True
        ' 
        ' TXT_EPLANVERSIONNAME9
        ' 
        TXT_EPLANVERSIONNAME9.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        TXT_EPLANVERSIONNAME9.Location = New Point(989, 332)
        TXT_EPLANVERSIONNAME9.Name = "TXT_EPLANVERSIONNAME9"
        TXT_EPLANVERSIONNAME9.Size = New Size(100, 22)
        TXT_EPLANVERSIONNAME9.TabIndex = 1182
        ToolTip_Main.SetToolTip(TXT_EPLANVERSIONNAME9, "Display name for EPLAN 2024 version")
        ' 
        ' TXT_EPLANVERSION8
        ' 
        TXT_EPLANVERSION8.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        TXT_EPLANVERSION8.Location = New Point(33, 301)
        TXT_EPLANVERSION8.Name = "TXT_EPLANVERSION8"
        TXT_EPLANVERSION8.Size = New Size(754, 22)
        TXT_EPLANVERSION8.TabIndex = 1170
        ToolTip_Main.SetToolTip(TXT_EPLANVERSION8, "Path to EPLAN 2024 executable (eplan.exe)")
        ' 
        ' BTN_BROWSE_EPLAN8
        ' 
        BTN_BROWSE_EPLAN8.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        BTN_BROWSE_EPLAN8.Location = New Point(803, 301)
        BTN_BROWSE_EPLAN8.Name = "BTN_BROWSE_EPLAN8"
        BTN_BROWSE_EPLAN8.Size = New Size(170, 23)
        BTN_BROWSE_EPLAN8.TabIndex = 1171
        BTN_BROWSE_EPLAN8.Text = "Select EPLAN Folder"
        ToolTip_Main.SetToolTip(BTN_BROWSE_EPLAN8, "Browse for EPLAN 2024 installation folder")
        BTN_BROWSE_EPLAN8.UseVisualStyleBackColor = True
        ' 
        ' TXT_EPLANVERSIONNAME8
        ' 
        TXT_EPLANVERSIONNAME8.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        TXT_EPLANVERSIONNAME8.Location = New Point(989, 301)
        TXT_EPLANVERSIONNAME8.Name = "TXT_EPLANVERSIONNAME8"
        TXT_EPLANVERSIONNAME8.Size = New Size(100, 22)
        TXT_EPLANVERSIONNAME8.TabIndex = 1172
        ToolTip_Main.SetToolTip(TXT_EPLANVERSIONNAME8, "Display name for EPLAN 2024 version")
        ' 
        ' TXT_EPLANVERSION7
        ' 
        TXT_EPLANVERSION7.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        TXT_EPLANVERSION7.Location = New Point(33, 266)
        TXT_EPLANVERSION7.Name = "TXT_EPLANVERSION7"
        TXT_EPLANVERSION7.Size = New Size(754, 22)
        TXT_EPLANVERSION7.TabIndex = 1160
        ToolTip_Main.SetToolTip(TXT_EPLANVERSION7, "Path to EPLAN 2024 executable (eplan.exe)")
        ' 
        ' BTN_BROWSE_EPLAN7
        ' 
        BTN_BROWSE_EPLAN7.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        BTN_BROWSE_EPLAN7.Location = New Point(803, 266)
        BTN_BROWSE_EPLAN7.Name = "BTN_BROWSE_EPLAN7"
        BTN_BROWSE_EPLAN7.Size = New Size(170, 23)
        BTN_BROWSE_EPLAN7.TabIndex = 1161
        BTN_BROWSE_EPLAN7.Text = "Select EPLAN Folder"
        ToolTip_Main.SetToolTip(BTN_BROWSE_EPLAN7, "Browse for EPLAN 2024 installation folder")
        BTN_BROWSE_EPLAN7.UseVisualStyleBackColor = True
        ' 
        ' TXT_EPLANVERSIONNAME7
        ' 
        TXT_EPLANVERSIONNAME7.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        TXT_EPLANVERSIONNAME7.Location = New Point(989, 266)
        TXT_EPLANVERSIONNAME7.Name = "TXT_EPLANVERSIONNAME7"
        TXT_EPLANVERSIONNAME7.Size = New Size(100, 22)
        TXT_EPLANVERSIONNAME7.TabIndex = 1162
        ToolTip_Main.SetToolTip(TXT_EPLANVERSIONNAME7, "Display name for EPLAN 2024 version")
        ' 
        ' LBL_EplanVersionLabel
        ' 
        LBL_EplanVersionLabel.AutoSize = True
        LBL_EplanVersionLabel.Location = New Point(989, 63)
        LBL_EplanVersionLabel.Name = "LBL_EplanVersionLabel"
        LBL_EplanVersionLabel.Size = New Size(98, 14)
        LBL_EplanVersionLabel.TabIndex = 2
        LBL_EplanVersionLabel.Text = "Eplan Version"
        ' 
        ' LBL_EplanPathLabel
        ' 
        LBL_EplanPathLabel.AutoSize = True
        LBL_EplanPathLabel.Location = New Point(35, 63)
        LBL_EplanPathLabel.Name = "LBL_EplanPathLabel"
        LBL_EplanPathLabel.Size = New Size(77, 14)
        LBL_EplanPathLabel.TabIndex = 1
        LBL_EplanPathLabel.Text = "Eplan Path"
        ' 
        ' LBL_SettingsTitle
        ' 
        LBL_SettingsTitle.AutoSize = True
        LBL_SettingsTitle.Font = New Font("Consolas", 11F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        LBL_SettingsTitle.Location = New Point(35, 16)
        LBL_SettingsTitle.Name = "LBL_SettingsTitle"
        LBL_SettingsTitle.Size = New Size(656, 18)
        LBL_SettingsTitle.TabIndex = 0
        LBL_SettingsTitle.Text = "Configure up to 10 EPLAN versions. Browse to the EPLAN.exe file for each version."
        ' 
        ' Btn_Clear
        ' 
        Btn_Clear.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        Btn_Clear.Location = New Point(979, 16)
        Btn_Clear.Name = "Btn_Clear"
        Btn_Clear.Size = New Size(110, 23)
        Btn_Clear.TabIndex = 1001
        Btn_Clear.Text = "Clear all"
        Btn_Clear.UseVisualStyleBackColor = True
        ' 
        ' BTN_SearchEplanVersions
        ' 
        BTN_SearchEplanVersions.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        BTN_SearchEplanVersions.Location = New Point(803, 16)
        BTN_SearchEplanVersions.Name = "BTN_SearchEplanVersions"
        BTN_SearchEplanVersions.Size = New Size(170, 23)
        BTN_SearchEplanVersions.TabIndex = 1000
        BTN_SearchEplanVersions.Text = "Search for EPLAN Versions"
        ToolTip_Main.SetToolTip(BTN_SearchEplanVersions, "Automatically search for installed EPLAN versions")
        BTN_SearchEplanVersions.UseVisualStyleBackColor = True
        ' 
        ' TXT_EPLANVERSION1
        ' 
        TXT_EPLANVERSION1.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        TXT_EPLANVERSION1.Location = New Point(33, 88)
        TXT_EPLANVERSION1.Name = "TXT_EPLANVERSION1"
        TXT_EPLANVERSION1.Size = New Size(754, 22)
        TXT_EPLANVERSION1.TabIndex = 1100
        ToolTip_Main.SetToolTip(TXT_EPLANVERSION1, "Path to EPLAN 2.7 executable (eplan.exe)")
        ' 
        ' BTN_BROWSE_EPLAN1
        ' 
        BTN_BROWSE_EPLAN1.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        BTN_BROWSE_EPLAN1.Location = New Point(803, 88)
        BTN_BROWSE_EPLAN1.Name = "BTN_BROWSE_EPLAN1"
        BTN_BROWSE_EPLAN1.Size = New Size(170, 23)
        BTN_BROWSE_EPLAN1.TabIndex = 1101
        BTN_BROWSE_EPLAN1.Text = "Select EPLAN Folder"
        ToolTip_Main.SetToolTip(BTN_BROWSE_EPLAN1, "Browse for EPLAN 2.7 installation folder")
        BTN_BROWSE_EPLAN1.UseVisualStyleBackColor = True
        ' 
        ' TXT_EPLANVERSIONNAME1
        ' 
        TXT_EPLANVERSIONNAME1.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        TXT_EPLANVERSIONNAME1.Location = New Point(989, 88)
        TXT_EPLANVERSIONNAME1.Name = "TXT_EPLANVERSIONNAME1"
        TXT_EPLANVERSIONNAME1.Size = New Size(100, 22)
        TXT_EPLANVERSIONNAME1.TabIndex = 1102
        ToolTip_Main.SetToolTip(TXT_EPLANVERSIONNAME1, "Display name for EPLAN 2.7 version")
        ' 
        ' TXT_EPLANVERSION2
        ' 
        TXT_EPLANVERSION2.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        TXT_EPLANVERSION2.Location = New Point(33, 117)
        TXT_EPLANVERSION2.Name = "TXT_EPLANVERSION2"
        TXT_EPLANVERSION2.Size = New Size(754, 22)
        TXT_EPLANVERSION2.TabIndex = 1110
        ToolTip_Main.SetToolTip(TXT_EPLANVERSION2, "Path to EPLAN 2.8 executable (eplan.exe)")
        ' 
        ' BTN_BROWSE_EPLAN2
        ' 
        BTN_BROWSE_EPLAN2.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        BTN_BROWSE_EPLAN2.Location = New Point(803, 117)
        BTN_BROWSE_EPLAN2.Name = "BTN_BROWSE_EPLAN2"
        BTN_BROWSE_EPLAN2.Size = New Size(170, 23)
        BTN_BROWSE_EPLAN2.TabIndex = 1111
        BTN_BROWSE_EPLAN2.Text = "Select EPLAN Folder"
        ToolTip_Main.SetToolTip(BTN_BROWSE_EPLAN2, "Browse for EPLAN 2.8 installation folder")
        BTN_BROWSE_EPLAN2.UseVisualStyleBackColor = True
        ' 
        ' TXT_EPLANVERSIONNAME2
        ' 
        TXT_EPLANVERSIONNAME2.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        TXT_EPLANVERSIONNAME2.Location = New Point(989, 117)
        TXT_EPLANVERSIONNAME2.Name = "TXT_EPLANVERSIONNAME2"
        TXT_EPLANVERSIONNAME2.Size = New Size(100, 22)
        TXT_EPLANVERSIONNAME2.TabIndex = 1112
        ToolTip_Main.SetToolTip(TXT_EPLANVERSIONNAME2, "Display name for EPLAN 2.8 version")
        ' 
        ' TXT_EPLANVERSION3
        ' 
        TXT_EPLANVERSION3.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        TXT_EPLANVERSION3.Location = New Point(33, 146)
        TXT_EPLANVERSION3.Name = "TXT_EPLANVERSION3"
        TXT_EPLANVERSION3.Size = New Size(754, 22)
        TXT_EPLANVERSION3.TabIndex = 1120
        ToolTip_Main.SetToolTip(TXT_EPLANVERSION3, "Path to EPLAN 2.9 executable (eplan.exe)")
        ' 
        ' BTN_BROWSE_EPLAN3
        ' 
        BTN_BROWSE_EPLAN3.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        BTN_BROWSE_EPLAN3.Location = New Point(803, 146)
        BTN_BROWSE_EPLAN3.Name = "BTN_BROWSE_EPLAN3"
        BTN_BROWSE_EPLAN3.Size = New Size(170, 23)
        BTN_BROWSE_EPLAN3.TabIndex = 1121
        BTN_BROWSE_EPLAN3.Text = "Select EPLAN Folder"
        ToolTip_Main.SetToolTip(BTN_BROWSE_EPLAN3, "Browse for EPLAN 2.9 installation folder")
        BTN_BROWSE_EPLAN3.UseVisualStyleBackColor = True
        ' 
        ' TXT_EPLANVERSIONNAME3
        ' 
        TXT_EPLANVERSIONNAME3.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        TXT_EPLANVERSIONNAME3.Location = New Point(989, 146)
        TXT_EPLANVERSIONNAME3.Name = "TXT_EPLANVERSIONNAME3"
        TXT_EPLANVERSIONNAME3.Size = New Size(100, 22)
        TXT_EPLANVERSIONNAME3.TabIndex = 1122
        ToolTip_Main.SetToolTip(TXT_EPLANVERSIONNAME3, "Display name for EPLAN 2.9 version")
        ' 
        ' TXT_EPLANVERSION4
        ' 
        TXT_EPLANVERSION4.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        TXT_EPLANVERSION4.Location = New Point(33, 175)
        TXT_EPLANVERSION4.Name = "TXT_EPLANVERSION4"
        TXT_EPLANVERSION4.Size = New Size(754, 22)
        TXT_EPLANVERSION4.TabIndex = 1130
        ToolTip_Main.SetToolTip(TXT_EPLANVERSION4, "Path to EPLAN 2022 executable (eplan.exe)")
        ' 
        ' BTN_BROWSE_EPLAN4
        ' 
        BTN_BROWSE_EPLAN4.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        BTN_BROWSE_EPLAN4.Location = New Point(803, 175)
        BTN_BROWSE_EPLAN4.Name = "BTN_BROWSE_EPLAN4"
        BTN_BROWSE_EPLAN4.Size = New Size(170, 23)
        BTN_BROWSE_EPLAN4.TabIndex = 1131
        BTN_BROWSE_EPLAN4.Text = "Select EPLAN Folder"
        ToolTip_Main.SetToolTip(BTN_BROWSE_EPLAN4, "Browse for EPLAN 2022 installation folder")
        BTN_BROWSE_EPLAN4.UseVisualStyleBackColor = True
        ' 
        ' TXT_EPLANVERSIONNAME4
        ' 
        TXT_EPLANVERSIONNAME4.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        TXT_EPLANVERSIONNAME4.Location = New Point(989, 175)
        TXT_EPLANVERSIONNAME4.Name = "TXT_EPLANVERSIONNAME4"
        TXT_EPLANVERSIONNAME4.Size = New Size(100, 22)
        TXT_EPLANVERSIONNAME4.TabIndex = 1132
        ToolTip_Main.SetToolTip(TXT_EPLANVERSIONNAME4, "Display name for EPLAN 2022 version")
        ' 
        ' TXT_EPLANVERSION5
        ' 
        TXT_EPLANVERSION5.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        TXT_EPLANVERSION5.Location = New Point(33, 204)
        TXT_EPLANVERSION5.Name = "TXT_EPLANVERSION5"
        TXT_EPLANVERSION5.Size = New Size(754, 22)
        TXT_EPLANVERSION5.TabIndex = 1140
        ToolTip_Main.SetToolTip(TXT_EPLANVERSION5, "Path to EPLAN 2023 executable (eplan.exe)")
        ' 
        ' BTN_BROWSE_EPLAN5
        ' 
        BTN_BROWSE_EPLAN5.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        BTN_BROWSE_EPLAN5.Location = New Point(803, 204)
        BTN_BROWSE_EPLAN5.Name = "BTN_BROWSE_EPLAN5"
        BTN_BROWSE_EPLAN5.Size = New Size(170, 23)
        BTN_BROWSE_EPLAN5.TabIndex = 1141
        BTN_BROWSE_EPLAN5.Text = "Select EPLAN Folder"
        ToolTip_Main.SetToolTip(BTN_BROWSE_EPLAN5, "Browse for EPLAN 2023 installation folder")
        BTN_BROWSE_EPLAN5.UseVisualStyleBackColor = True
        ' 
        ' TXT_EPLANVERSIONNAME5
        ' 
        TXT_EPLANVERSIONNAME5.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        TXT_EPLANVERSIONNAME5.Location = New Point(989, 204)
        TXT_EPLANVERSIONNAME5.Name = "TXT_EPLANVERSIONNAME5"
        TXT_EPLANVERSIONNAME5.Size = New Size(100, 22)
        TXT_EPLANVERSIONNAME5.TabIndex = 1142
        ToolTip_Main.SetToolTip(TXT_EPLANVERSIONNAME5, "Display name for EPLAN 2023 version")
        ' 
        ' TXT_EPLANVERSION6
        ' 
        TXT_EPLANVERSION6.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        TXT_EPLANVERSION6.Location = New Point(33, 233)
        TXT_EPLANVERSION6.Name = "TXT_EPLANVERSION6"
        TXT_EPLANVERSION6.Size = New Size(754, 22)
        TXT_EPLANVERSION6.TabIndex = 1150
        ToolTip_Main.SetToolTip(TXT_EPLANVERSION6, "Path to EPLAN 2024 executable (eplan.exe)")
        ' 
        ' BTN_BROWSE_EPLAN6
        ' 
        BTN_BROWSE_EPLAN6.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        BTN_BROWSE_EPLAN6.Location = New Point(803, 233)
        BTN_BROWSE_EPLAN6.Name = "BTN_BROWSE_EPLAN6"
        BTN_BROWSE_EPLAN6.Size = New Size(170, 23)
        BTN_BROWSE_EPLAN6.TabIndex = 1151
        BTN_BROWSE_EPLAN6.Text = "Select EPLAN Folder"
        ToolTip_Main.SetToolTip(BTN_BROWSE_EPLAN6, "Browse for EPLAN 2024 installation folder")
        BTN_BROWSE_EPLAN6.UseVisualStyleBackColor = True
        ' 
        ' TXT_EPLANVERSIONNAME6
        ' 
        TXT_EPLANVERSIONNAME6.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        TXT_EPLANVERSIONNAME6.Location = New Point(989, 233)
        TXT_EPLANVERSIONNAME6.Name = "TXT_EPLANVERSIONNAME6"
        TXT_EPLANVERSIONNAME6.Size = New Size(100, 22)
        TXT_EPLANVERSIONNAME6.TabIndex = 1152
        ToolTip_Main.SetToolTip(TXT_EPLANVERSIONNAME6, "Display name for EPLAN 2024 version")
        ' 
        ' LinkLabel1
        ' 
        LinkLabel1.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        LinkLabel1.AutoSize = True
        LinkLabel1.Font = New Font("Consolas", 11.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        LinkLabel1.Location = New Point(1714, 23)
        LinkLabel1.Name = "LinkLabel1"
        LinkLabel1.Size = New Size(48, 18)
        LinkLabel1.TabIndex = 999999
        LinkLabel1.TabStop = True
        LinkLabel1.Text = "About"
        ' 
        ' ToolTip_Main
        ' 
        ToolTip_Main.AutoPopDelay = 10000
        ToolTip_Main.InitialDelay = 100
        ToolTip_Main.ReshowDelay = 200
        ' 
        ' TXT_LiveCommand
        ' 
        TXT_LiveCommand.Location = New Point(32, 993)
        TXT_LiveCommand.Multiline = True
        TXT_LiveCommand.Name = "TXT_LiveCommand"
        TXT_LiveCommand.ReadOnly = True
        TXT_LiveCommand.Size = New Size(1737, 44)
        TXT_LiveCommand.TabIndex = 22
        TXT_LiveCommand.TabStop = False
        ' 
        ' MainForm
        ' 
        AutoScaleDimensions = New SizeF(7F, 14F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(1800, 1043)
        Controls.Add(TXT_LiveCommand)
        Controls.Add(LinkLabel1)
        Controls.Add(TabControl1)
        Controls.Add(LBL_Title)
        Font = New Font("Consolas", 9F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Icon = CType(resources.GetObject("$this.Icon"), Icon)
        MaximumSize = New Size(2560, 1440)
        MinimumSize = New Size(1600, 900)
        Name = "MainForm"
        StartPosition = FormStartPosition.CenterScreen
        Text = "Startup Suite"
        TabControl1.ResumeLayout(False)
        TabPage1.ResumeLayout(False)
        GBX_UseLastOpenedProjects.ResumeLayout(False)
        GBX_UseLastOpenedProjects.PerformLayout()
        GBX_StartupOptions.ResumeLayout(False)
        GBX_StartupOptions.PerformLayout()
        Panel1.ResumeLayout(False)
        Panel1.PerformLayout()
        Panel2.ResumeLayout(False)
        Panel2.PerformLayout()
        GBX_Configuration.ResumeLayout(False)
        GBX_Configuration.PerformLayout()
        GBX_EplanVersion.ResumeLayout(False)
        GBX_EplanVersion.PerformLayout()
        GBX_Projects.ResumeLayout(False)
        GBX_Projects.PerformLayout()
        TabPage2.ResumeLayout(False)
        TabPage2.PerformLayout()
        ResumeLayout(False)
        PerformLayout()
    End Sub

End Class
