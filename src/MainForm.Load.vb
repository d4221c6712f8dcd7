Imports System.IO
Imports System.Xml
Imports WeldeRo.Services

Partial Public Class MainForm
    Inherits Form

    ''' <summary>
    ''' True when the expiry notice for the current expiry date was already shown;
    ''' otherwise records it as shown and returns False.
    ''' </summary>
    Private Function WasExpiryNoticeShown() As Boolean
        Dim markerPath As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData),
                                                "ZenviNor", "StartupSuite", "license_expired_notice.dat")
        ' Requires _license.ExpiresAt to have a value. The round-trip ("o") text is the marker, so
        ' a new expiry date gives a new marker and the notice shows once more.
        Dim expectedMarker As String = _license.ExpiresAt.Value.ToString("o")
        Try
            ' Trim lets a marker with a trailing newline or space still match.
            If File.Exists(markerPath) AndAlso File.ReadAllText(markerPath).Trim = expectedMarker Then
                Return True
            End If
            Directory.CreateDirectory(Path.GetDirectoryName(markerPath))
            File.WriteAllText(markerPath, expectedMarker)
        Catch ex As Exception
            ' Cosmetic UX only - never let the notice cadence break startup.
        End Try
        ' Also reached when the marker cannot be written, so in that case the notice shows on
        ' every start.
        Return False
    End Function

    Private Sub InitializeProjectPanel()
        ' Create the scrollable panel
        ProjectPanel = New Panel()
        ProjectPanel.Dock = DockStyle.Fill
        ProjectPanel.AutoScroll = True

        ' Add the panel to GBX_Projects
        GBX_Projects.Controls.Clear()
        ' The group box was just emptied, so this panel is its only child and owns all project row
        ' controls.
        GBX_Projects.Controls.Add(ProjectPanel)
        ProjectPanel.BringToFront()
    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Resolve the license first: the following init steps read _license.
        Try
            ' Every later init step reads _license, so it must be set before anything else, even
            ' when this call fails.
            _license = LicenseService.GetLicense(startTrial:=True)
        Catch ex As Exception
            ' A failure here must not kill startup. Fail closed (Blocked).
            _license = New LicenseInfo() With {
                .State = LicenseState.Blocked,
                .MaxProjects = 0,
                .MaxEplanVersions = 0,
                .Problem = "license validation failed: " & ex.Message}
        End Try

        ' Set up the scrollable panel for projects
        InitializeProjectPanel()

        ' Initialize project rows
        CreateProjectRows() ' Create initial project rows
        InitializeProjectFeatures() ' Initialize project-specific features

        ' Add all EplanRow instances
        Dim i As Integer = 1
        ' Do...Loop While runs the body at least once. Slots without a version text box are
        ' skipped rather than ending the loop.
        Do
            Dim eplanRow As New EplanRow()

            ' Add support for additional EPLANs dynamically
            eplanRow.VersionText = CType(Controls.Find($"TXT_EPLANVERSION{i}", True).FirstOrDefault(), TextBox)
            eplanRow.VersionNameText = CType(Controls.Find($"TXT_EPLANVERSIONNAME{i}", True).FirstOrDefault(), TextBox)
            eplanRow.BrowseButton = CType(Controls.Find($"BTN_BROWSE_EPLAN{i}", True).FirstOrDefault(), Button)

            ' Only the version box is checked, but EnforceEplanLimit also uses VersionNameText and
            ' BrowseButton. Each slot added here must have all three controls.
            If eplanRow.VersionText IsNot Nothing Then
                EplanRows.Add(eplanRow)
            End If
            i += 1
        Loop While i <= 10 ' Adjust the upper bound based on how many rows exist in the UI

        ' Load settings after controls are created
        ConfigurationService.LoadAllSettingsFromXml(Me)

        ' Apply the licensing tier limits
        ApplyLicenseLimits()

        ' Initialize project tooltips
        InitializeProjectTooltips()

        ' Adjust Form constraints
        SetFormConstraints()

        ' Perform other initialization tasks
        EPLANVERSIONSCHECK()
        RefreshPlatformVariants() ' Populates the Electric variant dropdown
        ScanAndPopulateCompanyDropdown() ' Populates the company dropdown
        ScanAndPopulateStationDropdown() ' Populates the station dropdown
        ScanAndPopulateUserDropdown() ' Populates the user dropdown
        LoadUseLastOpenedProjectsPreference() ' Loads the preference for using last opened projects
        ' Projects must be scanned before their labels are refreshed and EPLAN versions are
        ' auto-selected for them.
        ProjectService.ScanAndPopulateProjectsList(Me)
        ProjectService.RefreshProjectLabels(Me)
        AutoSelectEplanVersionsForAllProjects()

        LinkLabel1.Text = "About"
        ' The link covers characters 0 to 4, which is all five letters of "About".
        Me.LinkLabel1.Links.Add(0, 5, "https://www.zenvinor.example")

        ' Initialize BTN_SearchEplanVersions click event
        Try
            Dim searchEplanVersionsButton = Me.Controls.Find("BTN_SearchEplanVersions", True).FirstOrDefault()
            If searchEplanVersionsButton IsNot Nothing AndAlso TypeOf searchEplanVersionsButton Is Button Then
                AddHandler DirectCast(searchEplanVersionsButton, Button).Click, AddressOf BTN_SearchEplanVersions_Click
            End If
        Catch ex As Exception
            MessageBox.Show($"Error during form load: {ex.Message}", "Load Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Try
            ' Optional Desktop Shortcut button: wire its click event.
            Dim shortcutButton = Me.Controls.Find("BTN_DesktopShortcut", True).FirstOrDefault()
            If shortcutButton IsNot Nothing AndAlso TypeOf shortcutButton Is Button Then
                AddHandler DirectCast(shortcutButton, Button).Click, AddressOf BTN_DesktopShortcut_Click
            End If
        Catch shortcutEx As Exception
            ' Optional control - skip if anything goes wrong.
        End Try

        Try
            ' Set Electric P8 as default when selecting variant
            Dim electricVariantDropdown As ComboBox = CType(Me.Controls.Find("CBB_Variant", True).FirstOrDefault(), ComboBox)
            If electricVariantDropdown IsNot Nothing Then
                ' The value is added first so that setting SelectedItem has a matching entry in
                ' Items.
                If Not electricVariantDropdown.Items.Contains("Electric P8") Then
                    electricVariantDropdown.Items.Add("Electric P8")
                End If
                electricVariantDropdown.SelectedItem = "Electric P8" ' Set default value
            End If
        Catch ex As Exception
            ' Error suppressed
        End Try

        Dim toolTip As New ToolTip()
        toolTip.IsBalloon = True
        toolTip.ToolTipTitle = "Help"
        toolTip.ToolTipIcon = ToolTipIcon.Info
        toolTip.AutoPopDelay = 5000
        toolTip.InitialDelay = 500
        toolTip.ReshowDelay = 200

        toolTip.SetToolTip(BTN_Start, "Click to start the process and execute the selected projects.")
        toolTip.SetToolTip(CBX_Quiet, "No dialogs are displayed while a command is being executed.")
        toolTip.SetToolTip(CBX_Maximized, "The EPLAN main window will be maximized.")
        toolTip.SetToolTip(CBX_Minimized, "The EPLAN main window will be minimized.")

        Try
            InitializeLivePreview() ' Initialize the live preview feature
        Catch ex As Exception
            ' Error suppressed
        End Try

        Try
            ApplyZenvinorLayout()
        Catch layoutEx As Exception
            ' purely cosmetic - never let it kill startup
        End Try

        ' First run is over - settings edits from here on may persist again
        _initializingSettings = False
    End Sub

    ''' <summary>
    ''' Reflect trial/licensed state in the caption bar.
    ''' </summary>
    Private Sub UpdateLicenseCaption(state As LicenseState)
        Dim baseTitle As String = "Startup Suite"
        Select Case state
            Case LicenseState.Trial
                Dim daysLeft As Integer = _license.TrialDaysLeft
                ' A count of exactly 1 reads "1 day". Any other count, including 0, reads "days".
                Me.Text = $"{baseTitle} - Trial ({daysLeft.ToString()} {If(daysLeft = 1, "day", "days")} remaining)"
            Case LicenseState.Licensed
                Me.Text = baseTitle & " - Licensed"
            Case Else
                Me.Text = baseTitle & " - Free Version"
        End Select
    End Sub

    ''' <summary>
    ''' Field limits of the current license.
    ''' </summary>
    Private Sub ApplyLicenseLimits()
        EnforceProjectLimit(_license.MaxProjects)
        EnforceEplanLimit(_license.MaxEplanVersions)
        UpdateProjectRowsFooter()
        Dim shortcutButton = Me.Controls.Find("BTN_DesktopShortcut", True).FirstOrDefault()
        ' The Desktop Shortcut button is only shown when the feature is allowed.
        If TypeOf shortcutButton Is Button Then
            ' The button also shows during trial. ApplyFeatureFlags hides it in trial, so calling
            ' that afterwards would undo this.
            shortcutButton.Visible = IsDesktopShortcutAllowed()
        End If
        UpdateLicenseCaption(_license.State)
    End Sub

    ''' <summary>
    ''' True while the Desktop Shortcut feature may run: trial evaluation or a license
    ''' carrying the "DesktopShortcut" marker.
    ''' </summary>
    Private Function IsDesktopShortcutAllowed() As Boolean
        Return _license.State = LicenseState.Trial OrElse _license.HasFeature("DesktopShortcut", True)
    End Function

    ''' <summary>
    ''' Show the Desktop Shortcut button only when the license carries its marker.
    ''' </summary>
    Private Sub ApplyFeatureFlags()
        Dim shortcutButton = Me.Controls.Find("BTN_DesktopShortcut", True).FirstOrDefault()
        If TypeOf shortcutButton Is Button Then
            ' Unlike IsDesktopShortcutAllowed, trial state alone does not make the button visible
            ' here.
            Dim hasShortcutFeature As Boolean = _license.HasFeature("DesktopShortcut", True)
            DirectCast(shortcutButton, Button).Visible = hasShortcutFeature
        End If
    End Sub

    ''' <summary>
    ''' Enable the first maxProjects project rows, gray out the rest.
    ''' </summary>
    Private Sub EnforceProjectLimit(maxProjects As Integer)
        For i As Integer = 0 To ProjectRows.Count - 1
            ' Rows past the limit stay in place but are disabled. With maxProjects = 3, rows 0-2
            ' stay usable. A Blocked license (0) disables every row.
            Dim allowed As Boolean = i < maxProjects
            ProjectRows(i).Browse.Enabled = allowed
            ProjectRows(i).Text.Enabled = allowed
            ProjectRows(i).Check.Enabled = allowed
            ProjectRows(i).Info.Enabled = allowed
            ProjectRows(i).Options.Enabled = allowed
        Next
        UpdateProjectRowsFooter()
    End Sub

    ''' <summary>
    ''' Show/enable the first maxEplanVersions EPLAN rows, hide the rest.
    ''' </summary>
    Private Sub EnforceEplanLimit(maxEplanVersions As Integer)
        For i As Integer = 0 To EplanRows.Count - 1
            Dim allowed As Boolean = i < maxEplanVersions
            Dim row = EplanRows(i)
            row.VersionText.Enabled = allowed
            row.VersionNameText.Enabled = allowed
            row.BrowseButton.Enabled = allowed
            row.VersionText.Visible = allowed
            row.VersionNameText.Visible = allowed
            row.BrowseButton.Visible = allowed
        Next

        ' Gate the version check boxes the same way
        For i As Integer = 1 To 10
            Dim box = TryCast(Me.Controls.Find($"CBX_VERSION{i}", True).FirstOrDefault(), CheckBox)
            If box IsNot Nothing Then
                ' The check boxes are numbered from 1, so i <= max here admits the same first max
                ' entries as i < max in the 0-based loop above.
                Dim allowed As Boolean = i <= maxEplanVersions
                box.Enabled = allowed
                box.Visible = allowed
                ' A hidden version must not stay selected, or it could still take part in a start.
                If Not allowed Then box.Checked = False
            End If
        Next
    End Sub

    Private Sub LinkLabel1_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Try
            Using aboutForm As New About()
                aboutForm.ShowDialog(Me)
            End Using
        Catch ex As Exception
            MessageBox.Show($"Unable to open About: {ex.Message}", "Error", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    Private Sub CreateProjectRows()
        ' Create the initial project rows inside the scrollable panel
        Dim initialRows As Integer = Math.Min(Math.Max(0, _license.MaxProjects), InitialProjectRowCount)
        EnsureProjectRowCount(initialRows)

        ' Add-more button inside the scrollable project list. Rows can only be
        ' created up to the licensed project limit.
        m_AddProjectRowsButton = ZenvinorUiTheme.CreateButton("Add project rows...", False)
        AddHandler m_AddProjectRowsButton.Click, AddressOf AddProjectRowBatch
        _themeToolTip.SetToolTip(m_AddProjectRowsButton, "Add up to " & ProjectRowBatchSize.ToString() & " more project rows; this does not change the licensed project limit")
        ProjectPanel.Controls.Add(m_AddProjectRowsButton)
        UpdateProjectRowsFooter()
    End Sub

    Public Sub EnsureProjectRowCount(requestedCount As Integer)
        Dim creationCeiling As Integer = Math.Max(0, _license.MaxProjects)
        ' Rows are only ever added up to the licensed limit, never removed. A request below the
        ' current count changes nothing.
        Dim targetCount As Integer = Math.Min(Math.Max(0, requestedCount), creationCeiling)

        While ProjectRows.Count < targetCount
            CreateProjectRow()
        End While

        LayoutProjectRows()
        UpdateProjectRowsFooter()
    End Sub

    Private Sub AddProjectRowBatch(sender As Object, e As EventArgs)
        ' Adds at most 5 rows and never passes MaxProjects. For example, MaxProjects = 12 and 10
        ' existing rows adds 2.
        EnsureProjectRowCount(ProjectRows.Count + Math.Min(ProjectRowBatchSize, Math.Max(0, _license.MaxProjects - ProjectRows.Count)))
    End Sub

    Private Sub CreateProjectRow()
        ' Create a new project row and add controls to the scrollable panel
        Dim rowIndex As Integer = ProjectRows.Count
        Dim displayIndex As Integer = rowIndex + 1
        ' Rows are 35 px apart below an offset of 10 px. The footer button and
        ' the scroll height use the same formula, so change them together.
        Dim buttonTop As Integer = 10 + rowIndex * 35

        ' Create the index label
        Dim indexLabel As New Label() With {
    .Text = displayIndex.ToString("00"),
    .Width = 30,
    .Left = 10,
    .TextAlign = ContentAlignment.MiddleRight
}

        ' Create a ProjectRow and populate it
        Dim projectRow As New ProjectRow()
        projectRow.Browse = New Button() With {.Text = "Browse", .Width = 90, .Left = 45, .Top = buttonTop}
        AddHandler projectRow.Browse.Click, AddressOf BTN_BROWSEPROJECT_Click
        projectRow.Text = New TextBox() With {
    .Name = "TXT_Project" & displayIndex.ToString,
    .Left = 145,
    .Top = buttonTop,
    .Width = 1000,
    .Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
}
        projectRow.VersionLabel = New Label() With {.Name = "LBL_Project" & displayIndex.ToString & "_Version", .Left = 1155, .Top = buttonTop + 4, .ForeColor = Color.Gray, .AutoSize = True}
        projectRow.Info = New Button() With {.Text = "?", .Width = 30, .Left = 1220, .Top = buttonTop}
        ' Check Box to select this project for start-up
        projectRow.Check = New CheckBox() With {
    .Name = "CBX_Project" & displayIndex.ToString,
    .Left = 1255,
    .Width = 400
}
        projectRow.Check.AutoEllipsis = True

        projectRow.Options = ZenvinorUiTheme.CreateButton("Options...", False)
        projectRow.Options.Width = 95
        projectRow.Options.Top = buttonTop

        AddHandler projectRow.Options.Click, Sub(s, e) ConfigureProject(projectRow)
        _themeToolTip.SetToolTip(projectRow.Options, "Set this project's directory scheme, or remove it from the list")
        ' The version is read from Text.Tag, not from the typed text. A typed path whose Tag is
        ' not set leaves the label empty.
        AddHandler projectRow.Text.TextChanged, Sub(s, e) PopulateProjectVersion(projectRow)

        ' The Info button gets a second Click handler further down. Handlers run in the order
        ' added, so the label refreshes before the info dialog opens.
        AddHandler projectRow.Info.Click, Sub(s, e) PopulateProjectVersion(projectRow)
        Dim rowHeight As Integer = projectRow.Browse.PreferredSize.Height
        projectRow.Browse.Height = rowHeight
        projectRow.Text.Height = rowHeight
        projectRow.Info.Height = rowHeight
        indexLabel.Top = buttonTop + (rowHeight - indexLabel.PreferredHeight) \ 2
        projectRow.VersionLabel.Top = buttonTop + (rowHeight - projectRow.VersionLabel.PreferredHeight) \ 2
        projectRow.Check.Top = buttonTop + (rowHeight - projectRow.Check.PreferredSize.Height) \ 2

        ' Add the controls to the ProjectPanel
        ProjectPanel.Controls.Add(indexLabel)
        ProjectPanel.Controls.Add(projectRow.Browse)
        ProjectPanel.Controls.Add(projectRow.Text)
        ProjectPanel.Controls.Add(projectRow.VersionLabel)
        ProjectPanel.Controls.Add(projectRow.Info)
        ProjectPanel.Controls.Add(projectRow.Check)
        ProjectPanel.Controls.Add(projectRow.Options)

        ' Add the ProjectRow to the ProjectRows collection
        ProjectRows.Add(projectRow)

        ' Associate the index with the Info button
        projectRow.Info.Tag = rowIndex

        ' Assign Click events
        AddHandler projectRow.Info.Click, AddressOf BTN_Project_Info_Click

        ' Associate the index with the Browse button
        projectRow.Browse.Tag = rowIndex

        ' UpdateProjectRowsFooter replaces this height once the add-rows button exists.
        ProjectPanel.AutoScrollMinSize = New Size(0,
            10 + ProjectRows.Count * 35 + 20) ' Content height
    End Sub

    Private Sub UpdateProjectRowsFooter()
        ' EnsureProjectRowCount calls this while CreateProjectRows is still running, before the
        ' button is created.
        If m_AddProjectRowsButton Is Nothing Then
            Return
        End If

        Dim projectCeiling As Integer = Math.Max(0, _license.MaxProjects)
        m_AddProjectRowsButton.Enabled = ProjectRows.Count < projectCeiling
        ' The button sits 8 px below the last row. For example, 3 rows place it at
        ' 10 + 105 + 8.
        m_AddProjectRowsButton.Top = 10 + ProjectRows.Count * 35 + 8
        m_AddProjectRowsButton.Left = 45
        ProjectPanel.AutoScrollMinSize = New Size(0, m_AddProjectRowsButton.Bottom + 20)
    End Sub

    Public Sub PopulateProjectVersion(row As ProjectRow)
        ' Tag holds the resolved project file path. The box text alone is not used here.
        If row.Text.Tag Is Nothing Then
            ' Clear the version label if the path is empty
            row.VersionLabel.Text = ""
            Return
        End If

        Dim projectFilePath As String = row.Text.Tag.ToString()

        Try
            ' Ensure the file path is valid
            If String.IsNullOrWhiteSpace(projectFilePath) Then
                row.VersionLabel.Text = String.Empty
                Return
            End If

            If ProjectService.IsProDProject(projectFilePath) Then
                row.VersionLabel.Text = "Harness / Cable proD"
                Return
            End If

            ' Path to Projectinfo.xml
            Dim projectDirectory As String = IO.Path.GetDirectoryName(projectFilePath)
            Dim fileNameWithoutExtension As String = IO.Path.GetFileNameWithoutExtension(projectFilePath)
            ' For example, C:\P\Plant.elk becomes C:\P\Plant.edb\Projectinfo.xml.
            Dim projectInfoPath As String = IO.Path.Combine(IO.Path.Combine(projectDirectory, fileNameWithoutExtension & ".edb"), "Projectinfo.xml")

            If IO.File.Exists(projectInfoPath) Then
                Dim xmlDoc As New XmlDocument()
                xmlDoc.Load(projectInfoPath)

                ' Query the <Property> tag where id="10043"
                Dim versionNode As XmlNode = xmlDoc.SelectSingleNode("//Property[@id='10043']")
                If versionNode IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(versionNode.InnerText) Then
                    row.VersionLabel.Text = versionNode.InnerText
                Else
                    row.VersionLabel.Text = "Version not found"
                End If
            Else
                row.VersionLabel.Text = "No Project info"
            End If
        Catch ex As Exception
            ' Show "Error" on failure, with the details in the tooltip
            row.VersionLabel.Text = "Error"
            ' The label stays short, and the full exception text goes to the tooltip.
            Me.ToolTip_Main.SetToolTip(row.VersionLabel, ex.ToString)
        End Try
    End Sub

    Private Sub BTN_BROWSE_EPLAN_Click(sender As Object, e As EventArgs) Handles BTN_BROWSE_EPLAN1.Click,
                                                                             BTN_BROWSE_EPLAN2.Click, BTN_BROWSE_EPLAN3.Click, BTN_BROWSE_EPLAN4.Click, BTN_BROWSE_EPLAN5.Click,
                                                                            BTN_BROWSE_EPLAN6.Click, BTN_BROWSE_EPLAN7.Click, BTN_BROWSE_EPLAN8.Click, BTN_BROWSE_EPLAN9.Click,
                                                                            BTN_BROWSE_EPLAN10.Click
        ' Handle the Browse Button Click for EPLAN Executables
        Dim browseButton = DirectCast(sender, Button)

        Dim File_BROWSER As New OpenFileDialog With {
        .Filter = "Executable Files (*.exe)|*.exe|All Files (*.*)|*.*",
        .Title = "Select EXE File"
    }

        If File_BROWSER.ShowDialog = DialogResult.OK Then
            ' Buttons are matched by name. A new browse button needs both a Case here and an entry
            ' in the Handles list.
            Select Case browseButton.Name
                Case "BTN_BROWSE_EPLAN1"
                    TXT_EPLANVERSION1.Text = File_BROWSER.FileName
                Case "BTN_BROWSE_EPLAN2"
                    TXT_EPLANVERSION2.Text = File_BROWSER.FileName
                Case "BTN_BROWSE_EPLAN3"
                    TXT_EPLANVERSION3.Text = File_BROWSER.FileName
                Case "BTN_BROWSE_EPLAN4"
                    TXT_EPLANVERSION4.Text = File_BROWSER.FileName
                Case "BTN_BROWSE_EPLAN5"
                    TXT_EPLANVERSION5.Text = File_BROWSER.FileName
                Case "BTN_BROWSE_EPLAN6"
                    TXT_EPLANVERSION6.Text = File_BROWSER.FileName
                Case "BTN_BROWSE_EPLAN7"
                    TXT_EPLANVERSION7.Text = File_BROWSER.FileName
                Case "BTN_BROWSE_EPLAN8"
                    TXT_EPLANVERSION8.Text = File_BROWSER.FileName
                Case "BTN_BROWSE_EPLAN9"
                    TXT_EPLANVERSION9.Text = File_BROWSER.FileName
                Case "BTN_BROWSE_EPLAN10"
                    TXT_EPLANVERSION10.Text = File_BROWSER.FileName
            End Select
        End If
    End Sub

    Private Sub BTN_Refresh_Click(sender As Object, e As EventArgs) Handles BTN_Refresh.Click
        ' Update the labels of selected projects
        ProjectService.RefreshProjectLabels(Me)
    End Sub


    Private Sub BTN_BROWSEPROJECT_Click(sender As Object, e As EventArgs)
        ' Handle the Browse Button Click for Projects
        Dim browseButton As Button = DirectCast(sender, Button)

        ' Get the index associated with the Browse button
        If browseButton.Tag IsNot Nothing Then
            ' The Tag is the row index set when the row was created, so it is never negative. Only
            ' the upper bound needs checking.
            Dim index As Integer = CInt(browseButton.Tag)
            If index < ProjectRows.Count Then
                Dim row = ProjectRows(index)

                Dim File_BROWSER As New OpenFileDialog With {
                    .Filter = "EPLAN projects (*.elk;*.ell;*.hxproj)|*.elk;*.ell;*.hxproj|" &
                              "EPLAN Platform (*.elk;*.ell)|*.elk;*.ell|" &
                              "Harness / Cable proD (*.hxproj)|*.hxproj",
                    .Title = $"Select an EPLAN Project File for Project {index + 1}"
                }

                If File_BROWSER.ShowDialog = DialogResult.OK Then
                    AssignProject(row, File_BROWSER.FileName)
                End If
            End If
        End If
    End Sub

    Private Sub BTN_Project_Info_Click(sender As Object, e As EventArgs)
        ' Handle the Project Info Button Click
        Dim infoButton As Button = DirectCast(sender, Button)

        ' Get the index associated with the Info button
        Dim index As Integer
        ' TryParse keeps a missing or non-numeric Tag from throwing and skips the click.
        If infoButton.Tag IsNot Nothing AndAlso Integer.TryParse(infoButton.Tag.ToString(), index) AndAlso index < ProjectRows.Count Then
            Dim row = ProjectRows(index)

            ' Validate the Text box for the project path
            If row.Text Is Nothing OrElse String.IsNullOrWhiteSpace(row.Text.Text) Then
                MessageBox.Show($"No project path specified for Project {index + 1}.", "Project Info", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
            End If

            ' The resolved path in Tag is preferred, with the typed text as a fallback.
            Dim projectPath = If(row.Text.Tag IsNot Nothing, row.Text.Tag.ToString, row.Text.Text)

            ' The Projectinfo.xml reader is EPLAN Platform-specific; cable/harness
            ' projects (.hxproj) carry no such metadata - guide to the version settings
            If ProjectService.IsProDProject(projectPath) Then
                MessageBox.Show(Me, "Harness / Cable proD project:" & Environment.NewLine & projectPath & Environment.NewLine &
                                    "Select HStudio.exe (Harness) or CStudio.exe (Cable) in the EPLAN version settings to open it. " &
                                    "Platform Projectinfo.xml metadata does not apply.", "Project info",
                                MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If

            Try
                Dim projectInfoForm As New Project_Info(projectPath)
                projectInfoForm.ShowDialog()
                projectInfoForm.Dispose()
            Catch ex As Exception
                MessageBox.Show($"Error opening project info: {ex.Message}", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
    End Sub

End Class
