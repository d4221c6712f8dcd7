' Event handlers and helpers for the main window. The browse buttons fill path text boxes from
' file dialogs, and groups of checkboxes are kept mutually exclusive. The three start buttons
' refresh the license first and launch only when it is not blocked. Company, station and user
' dropdowns are filled by scanning a fixed settings folder, and the project-history radio choice
' is kept in My.Settings. Closing writes the XML settings, the company text and the radio choice,
' and Shown restores the saved company before the startup license check.
Imports System.ComponentModel
Imports System.Configuration
Imports System.IO
Imports Microsoft.Win32
Imports WeldeRo.Services

Partial Public Class MainForm
    Inherits Form

    ''' <summary>
    ''' This handler and the three below it build the same single-file dialog and differ only in
    ''' which text box gets the path. CheckFileExists and CheckPathExists mean the dialog only
    ''' returns a path that existed when it was picked.
    ''' </summary>
    Private Sub BTN_BROWSE_LICENCE_Click(sender As Object, e As EventArgs) Handles BTN_BROWSE_LICENCE.Click
        Dim openFileDialog As New OpenFileDialog With {
            .Filter = "Eplan Licence Files (*.lis)|*.lis|All Files (*.*)|*.*",
            .Title = "Select LIS File",
            .CheckFileExists = True,
            .CheckPathExists = True,
            .Multiselect = False
        }

        ' Any result other than OK, such as Cancel, leaves the text box as it was.
        If openFileDialog.ShowDialog() = DialogResult.OK Then
            TXT_LicencePath.Text = openFileDialog.FileName
        End If
    End Sub

    Private Sub BTN_BrowseReturnLicense_Click(sender As Object, e As EventArgs) Handles BTN_Browse_ReturnLicense.Click
        Dim openFileDialog As New OpenFileDialog With {
            .Filter = "Eplan Licence Files (*.lis)|*.lis|All Files (*.*)|*.*",
            .Title = "Select LIS File",
            .CheckFileExists = True,
            .CheckPathExists = True,
            .Multiselect = False
        }

        If openFileDialog.ShowDialog() = DialogResult.OK Then
            TXT_ReturnLicensePath.Text = openFileDialog.FileName
        End If
    End Sub

    Private Sub BTN_Browse_OfflineLicense_click(sender As Object, e As EventArgs) Handles BTN_Browse_OfflineLicense.Click
        Dim openFileDialog As New OpenFileDialog With {
            .Filter = "Eplan Licence Files (*.lis)|*.lis|All Files (*.*)|*.*",
            .Title = "Select LIS File",
            .CheckFileExists = True,
            .CheckPathExists = True,
            .Multiselect = False
        }

        If openFileDialog.ShowDialog() = DialogResult.OK Then
            TXT_OfflineLicense_Path.Text = openFileDialog.FileName
        End If
    End Sub

    Private Sub BTN_Browse_RequestOfflineLicense_Click(sender As Object, e As EventArgs) Handles BTN_Browse_RequestOfflineLicense.Click
        Dim openFileDialog As New OpenFileDialog With {
            .Filter = "Eplan Licence Files (*.lis)|*.lis|All Files (*.*)|*.*",
            .Title = "Select LIS File",
            .CheckFileExists = True,
            .CheckPathExists = True,
            .Multiselect = False
        }

        If openFileDialog.ShowDialog() = DialogResult.OK Then
            TXT_RequestOfflineLicense_Path.Text = openFileDialog.FileName
        End If
    End Sub

    ''' <summary>
    ''' Any exception from building or showing the shortcut menu is shown in an error box, so it
    ''' never reaches the caller.
    ''' </summary>
    Private Sub BTN_DesktopShortcut_Click(sender As Object, e As EventArgs)
        Try
            ShowShortcutMenu()
        Catch ex As Exception
            MessageBox.Show($"Error creating shortcut: {ex.Message}", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub ApplyProjectLicenseLimit()
        Dim allowedProjects As Integer = 0
        Dim maxProjects As Integer = _license.MaxProjects

        For i As Integer = 1 To InitialProjectRowCount
            ' Controls.Find with True searches nested containers too. A control whose name is not
            ' found comes back as Nothing, and the null checks below skip it.
            Dim chk = CType(Me.Controls.Find("CBX_Project" & i, True).FirstOrDefault(), CheckBox)
            Dim txt = CType(Me.Controls.Find("TXT_Project" & i, True).FirstOrDefault(), TextBox)
            Dim btn = CType(Me.Controls.Find("BTN_BROWSEPROJECT" & i, True).FirstOrDefault(), Button)
            Dim infoBtn = CType(Me.Controls.Find("BTN_Project" & i & "_Info", True).FirstOrDefault(), Button)
            Dim versionLbl = CType(Me.Controls.Find("LBL_Project" & i & "_Version", True).FirstOrDefault(), Label)

            Dim enabled = (i <= allowedProjects)

            If chk IsNot Nothing Then chk.Visible = enabled
            If txt IsNot Nothing Then txt.Visible = enabled
            If btn IsNot Nothing Then btn.Visible = enabled
            If infoBtn IsNot Nothing Then infoBtn.Visible = enabled
            If versionLbl IsNot Nothing Then versionLbl.Visible = enabled
        Next

    End Sub

    ''' <summary>
    ''' Runs on every close. The XML settings are written first, then the chosen company and the
    ''' project preference go to My.Settings.
    ''' </summary>
    Private Sub MainForm_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        ConfigurationService.SaveAllSettingsToXml(Me)
        My.Settings.SelectedCompany = CBB_Company.Text
        ' This call catches its own errors, so a failed settings save does not stop the form from
        ' closing.
        SaveUseLastOpenedProjectsPreference()
    End Sub

    Private Sub MainForm_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' With an empty dropdown there is nothing to select, so the saved company is ignored. The
        ' license check still runs.
        If CBB_Company.Items.Count > 0 Then
            Dim lastCompany As String = My.Settings.SelectedCompany
            ' FindString is a case-insensitive prefix match that returns the first item beginning
            ' with the text. A saved "Shop" would select "ShopFloor" if that item came first and
            ' no exact "Shop" came before it.
            Dim companyIndex As Integer = CBB_Company.FindString(lastCompany)
            If companyIndex >= 0 Then
                CBB_Company.SelectedIndex = companyIndex
            Else
                ' If the saved company is no longer in the list, the first item is used, so some
                ' company is always selected whenever the list has items.
                CBB_Company.SelectedIndex = 0
            End If
        End If

        CheckLicenseAtStart()
    End Sub

    ''' <summary>
    ''' Version boxes 1, 7, 8, 9 and 10 share this handler, and 2 to 6 have their own handlers.
    ''' Every one of them calls EPLANVERSIONSCHECK, which relabels all ten checkboxes, not only the
    ''' one whose text changed.
    ''' </summary>
    Private Sub TXT_EPLANVERSIONNAME1_TextChanged(sender As Object, e As EventArgs) Handles TXT_EPLANVERSIONNAME1.TextChanged, TXT_EPLANVERSIONNAME10.TextChanged,
        TXT_EPLANVERSIONNAME9.TextChanged, TXT_EPLANVERSIONNAME8.TextChanged, TXT_EPLANVERSIONNAME7.TextChanged
        EPLANVERSIONSCHECK()
    End Sub

    Private Sub TXT_EPLANVERSIONNAME2_TextChanged(sender As Object, e As EventArgs) Handles TXT_EPLANVERSIONNAME2.TextChanged
        EPLANVERSIONSCHECK()
    End Sub

    Private Sub TXT_EPLANVERSIONNAME3_TextChanged(sender As Object, e As EventArgs) Handles TXT_EPLANVERSIONNAME3.TextChanged
        EPLANVERSIONSCHECK()
    End Sub

    Private Sub TXT_EPLANVERSIONNAME4_TextChanged(sender As Object, e As EventArgs) Handles TXT_EPLANVERSIONNAME4.TextChanged
        EPLANVERSIONSCHECK()
    End Sub

    Private Sub TXT_EPLANVERSIONNAME5_TextChanged(sender As Object, e As EventArgs) Handles TXT_EPLANVERSIONNAME5.TextChanged

        EPLANVERSIONSCHECK()
    End Sub

    Private Sub TXT_EPLANVERSIONNAME6_TextChanged(sender As Object, e As EventArgs) Handles TXT_EPLANVERSIONNAME6.TextChanged
        EPLANVERSIONSCHECK()
    End Sub

    ''' <summary>
    ''' Each version checkbox takes its caption from the matching name text box. A blank or
    ''' whitespace-only name falls back to "Version n", so clearing box 3 shows "Version 3" again.
    ''' </summary>
    Private Sub EPLANVERSIONSCHECK()
        If String.IsNullOrWhiteSpace(TXT_EPLANVERSIONNAME1.Text) Then
            CBX_VERSION1.Text = "Version 1"
        Else
            CBX_VERSION1.Text = TXT_EPLANVERSIONNAME1.Text
        End If

        If String.IsNullOrWhiteSpace(TXT_EPLANVERSIONNAME2.Text) Then
            CBX_VERSION2.Text = "Version 2"
        Else
            CBX_VERSION2.Text = TXT_EPLANVERSIONNAME2.Text
        End If

        If String.IsNullOrWhiteSpace(TXT_EPLANVERSIONNAME3.Text) Then
            CBX_VERSION3.Text = "Version 3"
        Else
            CBX_VERSION3.Text = TXT_EPLANVERSIONNAME3.Text
        End If

        If String.IsNullOrWhiteSpace(TXT_EPLANVERSIONNAME4.Text) Then
            CBX_VERSION4.Text = "Version 4"
        Else
            CBX_VERSION4.Text = TXT_EPLANVERSIONNAME4.Text
        End If

        If String.IsNullOrWhiteSpace(TXT_EPLANVERSIONNAME5.Text) Then
            CBX_VERSION5.Text = "Version 5"
        Else
            CBX_VERSION5.Text = TXT_EPLANVERSIONNAME5.Text
        End If

        If String.IsNullOrWhiteSpace(TXT_EPLANVERSIONNAME6.Text) Then
            CBX_VERSION6.Text = "Version 6"
        Else
            CBX_VERSION6.Text = TXT_EPLANVERSIONNAME6.Text
        End If

        ' Slots 7 to 10 are found by name at run time. If either the text box or the checkbox of a
        ' slot is missing, that slot is skipped.
        For i As Integer = 7 To 10
            Dim versionTextBox = TryCast(Me.Controls.Find("TXT_EPLANVERSIONNAME" & i.ToString(), True).FirstOrDefault(), TextBox)
            Dim versionCheckBox = TryCast(Me.Controls.Find("CBX_VERSION" & i.ToString(), True).FirstOrDefault(), CheckBox)

            If versionTextBox IsNot Nothing AndAlso versionCheckBox IsNot Nothing Then
                If String.IsNullOrWhiteSpace(versionTextBox.Text) Then
                    versionCheckBox.Text = "Version " & i.ToString()
                Else
                    versionCheckBox.Text = versionTextBox.Text
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' These three window-state checkboxes act like radio buttons. Checking one unchecks the other
    ''' two. That raises their CheckedChanged events, but those handlers do nothing when unchecked,
    ''' so there is no loop. All three may still be unchecked at once.
    ''' </summary>
    Private Sub CBX_Maximized_CheckedChanged(sender As Object, e As EventArgs) Handles CBX_Maximized.CheckedChanged
        If CBX_Maximized.Checked Then
            CBX_Minimized.Checked = False
            CBX_Frame.Checked = False
        End If
    End Sub

    Private Sub CBX_Minimized_CheckedChanged(sender As Object, e As EventArgs) Handles CBX_Minimized.CheckedChanged
        If CBX_Minimized.Checked Then
            CBX_Maximized.Checked = False
            CBX_Frame.Checked = False
        End If
    End Sub

    Private Sub CBX_Frame_CheckedChanged(sender As Object, e As EventArgs) Handles CBX_Frame.CheckedChanged
        If CBX_Frame.Checked Then
            CBX_Maximized.Checked = False
            CBX_Minimized.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Parts management and project management exclude each other the same way, and both may be
    ''' unchecked.
    ''' </summary>
    Private Sub CBX_PartsManagement_CheckedChanged(sender As Object, e As EventArgs) Handles CBX_PartsManagement.CheckedChanged
        If CBX_PartsManagement.Checked Then
            CBX_ProjectManagement.Checked = False
        End If
    End Sub

    Private Sub CBX_ProjectManagement_CheckedChanged(sender As Object, e As EventArgs) Handles CBX_ProjectManagement.CheckedChanged
        If CBX_ProjectManagement.Checked Then
            CBX_PartsManagement.Checked = False
        End If
    End Sub

    Private Sub VersionCheckbox_CheckedChanged(sender As Object, e As EventArgs) Handles _
    CBX_VERSION1.CheckedChanged, CBX_VERSION2.CheckedChanged, CBX_VERSION3.CheckedChanged, CBX_VERSION4.CheckedChanged,
    CBX_VERSION5.CheckedChanged, CBX_VERSION6.CheckedChanged, CBX_VERSION10.CheckedChanged, CBX_VERSION8.CheckedChanged,
    CBX_VERSION7.CheckedChanged, CBX_VERSION9.CheckedChanged
        ' DirectCast assumes the sender is a CheckBox, which holds for every event in the Handles
        ' list above.
        Dim changedCheckbox = DirectCast(sender, CheckBox)
        ' Only a box turning on forces the others off. Each box that gets unchecked fires this
        ' handler again with Checked False and stops here, so at most one version stays checked.
        If changedCheckbox.Checked Then
            UncheckOtherVersionCheckboxes(changedCheckbox)
        End If
    End Sub

    Private Sub UncheckOtherVersionCheckboxes(exceptCheckbox As CheckBox)
        Dim versionCheckboxes() As CheckBox = {
        CBX_VERSION1, CBX_VERSION2, CBX_VERSION3, CBX_VERSION4, CBX_VERSION5,
        CBX_VERSION6, CBX_VERSION7, CBX_VERSION8, CBX_VERSION9, CBX_VERSION10
    }

        For Each checkbox In versionCheckboxes
            ' Reference comparison keeps the box that was just checked. Setting Checked to False
            ' on a box that is already clear raises no event.
            If checkbox IsNot exceptCheckbox Then
                checkbox.Checked = False
            End If
        Next
    End Sub

    ''' <summary>
    ''' Unchecking disables the dropdown and blanks its text. Closing then saves that empty text as
    ''' the selected company.
    ''' </summary>
    Private Sub CBX_Company_CheckedChanged(sender As Object, e As EventArgs) Handles CBX_Company.CheckedChanged
        CBB_Company.Enabled = CBX_Company.Checked
        If Not CBX_Company.Checked Then
            CBB_Company.Text = String.Empty
        End If
    End Sub

    ''' <summary>
    ''' Same enable-and-clear pattern as the company checkbox, for the station dropdown.
    ''' </summary>
    Private Sub CBX_Station_CheckedChanged(sender As Object, e As EventArgs) Handles CBX_Station.CheckedChanged
        CBB_Station.Enabled = CBX_Station.Checked
        If Not CBX_Station.Checked Then
            CBB_Station.Text = String.Empty
        End If
    End Sub

    ''' <summary>
    ''' Same enable-and-clear pattern as the company checkbox, for the user dropdown.
    ''' </summary>
    Private Sub CBX_User_CheckedChanged(sender As Object, e As EventArgs) Handles CBX_User.CheckedChanged
        CBB_User.Enabled = CBX_User.Checked
        If Not CBX_User.Checked Then
            CBB_User.Text = String.Empty
        End If
    End Sub

    Private Sub BTN_START_Click(sender As Object, e As EventArgs) Handles BTN_Start.Click
        ' The license is fetched again on every launch, so a license that expired or was blocked
        ' since startup stops the launch here.
        If Not RefreshLicenseBeforeLaunch() Then
            Return
        End If

        ' A new service object is made on each click and given the whole form, so it can read the
        ' current selections.
        Dim eplanService As New EplanService()
        eplanService.LaunchEplan(Me)
    End Sub

    Private Sub BTN_StartSelection_Click(sender As Object, e As EventArgs) Handles BTN_StartSelection.Click
        If Not RefreshLicenseBeforeLaunch() Then
            Return
        End If

        Dim eplanService As New EplanService()
        eplanService.LaunchEplanSelection(Me)
    End Sub

    Private Sub BTN_STARTRecent_Click(sender As Object, e As EventArgs) Handles BTN_StartRecent.Click
        If Not RefreshLicenseBeforeLaunch() Then
            Return
        End If

        Dim eplanService As New EplanService()
        eplanService.LaunchEplanRecent(Me)
    End Sub

    ''' <summary>
    ''' Returns False, after showing a warning, when the refreshed license is blocked. Otherwise it
    ''' returns True. Either way _license ends up holding the newest state.
    ''' </summary>
    Private Function RefreshLicenseBeforeLaunch() As Boolean
        Try
            _license = LicenseService.GetLicense(True)
        Catch ex As Exception
            ' Any failure while reading the license becomes a blocked license with zero project
            ' and version limits. An error therefore blocks the launch, and its message ends up in
            ' the dialog through Describe.
            _license = New LicenseInfo With {
                .State = LicenseState.Blocked,
                .MaxProjects = 0,
                .MaxEplanVersions = 0,
                .Problem = "license validation failed: " & ex.Message
            }
        End Try

        ' The limits and the license line are refreshed before the blocked check, so the form
        ' shows the new state even when the launch is refused.
        ApplyLicenseLimits()
        RefreshLicenseLine()

        If _license.State = LicenseState.Blocked Then
            MessageBox.Show(
            Me,
            "EPLAN was not started because the current license state blocks this operation." &
            Environment.NewLine & Environment.NewLine &
            _license.Describe() &
            Environment.NewLine & Environment.NewLine &
            "Use License... to import an updated signed document or resolve the license state.",
            "License",
            MessageBoxButtons.OK,
            MessageBoxIcon.Warning)
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' The dropdown is rebuilt from files named COMPANY.BASIC*.XLK in the settings folder. A
    ''' missing folder gives an empty list.
    ''' </summary>
    Private Sub ScanAndPopulateCompanyDropdown()
        Dim cfgPath As String = "C:\Users\Public\EPLAN\Settings\2026\Electric P8\2026.0.3\x64\Cfg\"
        Try
            If Not Directory.Exists(cfgPath) Then
                CBB_Company.Items.Clear()
                Return
            End If

            ' Only the top folder is searched. On Windows the *.XLK pattern matches the extension
            ' regardless of case.
            Dim allFiles As String() = Directory.GetFiles(cfgPath, "*.XLK", SearchOption.TopDirectoryOnly)
            Dim companyFiles As New List(Of String)
            For Each filePath As String In allFiles
                Dim fileName As String = Path.GetFileName(filePath)
                If fileName.ToUpperInvariant().StartsWith("COMPANY.BASIC", StringComparison.OrdinalIgnoreCase) Then
                    companyFiles.Add(filePath)
                End If
            Next

            CBB_Company.Items.Clear()
            ' The set ignores case, so "Shop" and "SHOP" become a single entry, spelled as it was
            ' first found.
            Dim companyNames As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)

            For Each filePath As String In companyFiles
                Dim fileName As String = Path.GetFileNameWithoutExtension(filePath)
                ' The name without its extension is split on dots, and empty pieces are dropped.
                ' "COMPANY.BASIC.Shop.XLK" gives three parts and the name "Shop".
                ' "COMPANY.BASIC.XLK" gives two parts and "(Default)". Because the prefix holds a
                ' dot, there are always at least two parts.
                Dim parts As String() = fileName.Split(New Char() {"."c}, StringSplitOptions.RemoveEmptyEntries)

                Dim companyName As String = String.Empty
                If parts.Length = 2 Then
                    companyName = "(Default)"
                ElseIf parts.Length >= 3 Then
                    ' With more than three parts only the last is used: "COMPANY.BASIC.A.B" yields
                    ' "B".
                    companyName = parts(parts.Length - 1)
                End If

                If Not String.IsNullOrWhiteSpace(companyName) Then
                    companyNames.Add(companyName)
                End If
            Next

            ' Names are sorted before adding, so the list order does not depend on the order the
            ' files were listed in.
            For Each companyName As String In companyNames.OrderBy(Function(x) x)
                CBB_Company.Items.Add(companyName)
            Next

            ' The first sorted name is preselected. MainForm_Shown later replaces it with the
            ' saved company when that company matches.
            If CBB_Company.Items.Count > 0 Then
                CBB_Company.SelectedIndex = 0
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Builds the station dropdown from STATION.BASIC*.XLK files, using the same naming rules as
    ''' the company scan. An I/O error is swallowed and can leave the list cleared or partly filled.
    ''' </summary>
    Private Sub ScanAndPopulateStationDropdown()
        Dim cfgPath As String = "C:\Users\Public\EPLAN\Settings\2026\Electric P8\2026.0.3\x64\Cfg\"

        Try
            If Not Directory.Exists(cfgPath) Then
                CBB_Station.Items.Clear()
                Return
            End If

            Dim allFiles As String() = Directory.GetFiles(cfgPath, "*.XLK", SearchOption.TopDirectoryOnly)
            Dim stationFiles As New List(Of String)

            For Each filePath As String In allFiles
                Dim fileName As String = Path.GetFileName(filePath)
                If fileName.ToUpperInvariant().StartsWith("STATION.BASIC", StringComparison.OrdinalIgnoreCase) Then
                    stationFiles.Add(filePath)
                End If
            Next

            CBB_Station.Items.Clear()

            Dim stationNames As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)

            For Each filePath As String In stationFiles
                Dim fileName As String = Path.GetFileNameWithoutExtension(filePath)
                Dim parts As String() = fileName.Split(New Char() {"."c}, StringSplitOptions.RemoveEmptyEntries)

                Dim stationName As String = String.Empty

                If parts.Length = 2 Then
                    stationName = "(Default)"
                ElseIf parts.Length >= 3 Then
                    stationName = parts(parts.Length - 1)
                End If

                If Not String.IsNullOrWhiteSpace(stationName) Then
                    stationNames.Add(stationName)
                End If
            Next

            For Each stationName As String In stationNames.OrderBy(Function(x) x)
                CBB_Station.Items.Add(stationName)
            Next

            If CBB_Station.Items.Count > 0 Then
                CBB_Station.SelectedIndex = 0
            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Builds the user dropdown from USER.BASIC*.XLK files, using the same naming rules as the
    ''' company scan. An I/O error is swallowed and can leave the list cleared or partly filled.
    ''' </summary>
    Private Sub ScanAndPopulateUserDropdown()
        Dim cfgPath As String = "C:\Users\Public\EPLAN\Settings\2026\Electric P8\2026.0.3\x64\Cfg\"

        Try
            If Not Directory.Exists(cfgPath) Then
                CBB_User.Items.Clear()
                Return
            End If

            Dim allFiles As String() = Directory.GetFiles(cfgPath, "*.XLK", SearchOption.TopDirectoryOnly)
            Dim userFiles As New List(Of String)

            For Each filePath As String In allFiles
                Dim fileName As String = Path.GetFileName(filePath)
                If fileName.ToUpperInvariant().StartsWith("USER.BASIC", StringComparison.OrdinalIgnoreCase) Then
                    userFiles.Add(filePath)
                End If
            Next

            CBB_User.Items.Clear()

            Dim userNames As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)

            For Each filePath As String In userFiles
                Dim fileName As String = Path.GetFileNameWithoutExtension(filePath)
                Dim parts As String() = fileName.Split(New Char() {"."c}, StringSplitOptions.RemoveEmptyEntries)

                Dim userName As String = String.Empty

                If parts.Length = 2 Then
                    userName = "(Default)"
                ElseIf parts.Length >= 3 Then
                    userName = parts(parts.Length - 1)
                End If

                If Not String.IsNullOrWhiteSpace(userName) Then
                    userNames.Add(userName)
                End If
            Next

            For Each userName As String In userNames.OrderBy(Function(x) x)
                CBB_User.Items.Add(userName)
            Next

            If CBB_User.Items.Count > 0 Then
                CBB_User.SelectedIndex = 0
            End If

        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Setting a radio button here raises its CheckedChanged event. The handler below does not save
    ''' while _initializingSettings is set, so it relies on that flag being set during loading.
    ''' </summary>
    Private Sub LoadUseLastOpenedProjectsPreference()
        Try
            ' Load saved setting and set corresponding radio button
            ' Default to MostRecent (1) if setting is invalid

            Select Case CInt(My.Settings.UseLastOpenedProjects)
                Case 0  ' None
                    RDB_UseLastOpenedProjects_None.Checked = True
                Case 1  ' MostRecent
                    RDB_UseLastOpenedProjects_MostRecent.Checked = True
                Case 2  ' Selected
                    RDB_UseLastOpenedProjects_Selected.Checked = True
                ' An out-of-range stored value is written back as 1 and saved right away, so the
                ' next start reads a valid value.
                Case Else
                    ' Default to MostRecent if setting is invalid
                    RDB_UseLastOpenedProjects_MostRecent.Checked = True
                    My.Settings.UseLastOpenedProjects = 1
                    My.Settings.Save()
            End Select

        Catch ex As Exception
            ' Default to MostRecent on error
            RDB_UseLastOpenedProjects_MostRecent.Checked = True
        End Try
    End Sub

    ''' <summary>
    ''' The value saved comes from the checked radio's Tag, not from a fixed number. The Tags must
    ''' therefore hold 0, 1 and 2 to match the cases that Load reads back.
    ''' </summary>
    Private Sub SaveUseLastOpenedProjectsPreference()
        Try
            ' Determine which radio button is selected and save corresponding value
            ' Tag property contains the integer value

            Dim settingValue As Integer = 1

            ' If no radio is checked, the starting value of 1 is saved. A Tag that cannot be
            ' converted throws, and nothing is saved.
            If RDB_UseLastOpenedProjects_None.Checked Then
                settingValue = Convert.ToInt32(RDB_UseLastOpenedProjects_None.Tag)
            ElseIf RDB_UseLastOpenedProjects_MostRecent.Checked Then
                settingValue = Convert.ToInt32(RDB_UseLastOpenedProjects_MostRecent.Tag)
            ElseIf RDB_UseLastOpenedProjects_Selected.Checked Then
                settingValue = Convert.ToInt32(RDB_UseLastOpenedProjects_Selected.Tag)
            End If

            My.Settings.UseLastOpenedProjects = settingValue
            My.Settings.Save()
        Catch ex As Exception
            ' Silent fail - don't interrupt user workflow
        End Try
    End Sub

    ''' <summary>
    ''' All three radios share this handler. Changing the choice raises the event twice, once for
    ''' the radio turning off and once for the one turning on.
    ''' </summary>
    Private Sub RDB_UseLastOpenedProjects_CheckedChanged(sender As Object, e As EventArgs) Handles _
        RDB_UseLastOpenedProjects_None.CheckedChanged,
        RDB_UseLastOpenedProjects_MostRecent.CheckedChanged,
        RDB_UseLastOpenedProjects_Selected.CheckedChanged

        ' Save preference immediately when user changes selection
        ' Only save if this radio button is checked (to avoid double-save)
        If DirectCast(sender, RadioButton).Checked AndAlso Not _initializingSettings Then
            SaveUseLastOpenedProjectsPreference()
        End If
    End Sub

    Private Sub SetFormConstraints()
        ' The form can be resized only between 1600 by 900 and 2560 by 1440 pixels.
        MinimumSize = New Size(1600, 900)
        MaximumSize = New Size(2560, 1440)
    End Sub

    ''' <summary>
    ''' For each project row, the text box tooltip shows the full text kept in its Tag, and the
    ''' checkbox tooltip repeats the checkbox caption. Rows without a Tag have both tooltips cleared
    ''' with an empty string.
    ''' </summary>
    Private Sub InitializeProjectTooltips()
        For Each project In ProjectRows
            If project.Text IsNot Nothing AndAlso project.Text.Tag IsNot Nothing Then
                Dim fullText = project.Text.Tag.ToString()
                ToolTip_Main.SetToolTip(project.Text, fullText)
                ToolTip_Main.SetToolTip(project.Check, project.Check.Text)
            Else
                ToolTip_Main.SetToolTip(project.Text, "")
                ToolTip_Main.SetToolTip(project.Check, "")
            End If
        Next
    End Sub

    ''' <summary>
    ''' Does nothing if any version checkbox is already checked, so a version the user chose is
    ''' never overridden.
    ''' </summary>
    Private Sub AutoSelectEplanVersionsForAllProjects()
        Dim hasCheckedVersion As Boolean = False

        For i As Integer = 1 To 10
            ' Version checkboxes are looked up by name, and missing ones are skipped, so only
            ' existing boxes count as checked.
            Dim versionCheckbox = TryCast(Me.Controls.Find($"CBX_VERSION{i}", True).FirstOrDefault(), CheckBox)
            If versionCheckbox IsNot Nothing AndAlso versionCheckbox.Checked Then
                hasCheckedVersion = True
                Exit For
            End If
        Next

        If hasCheckedVersion Then
            Return
        End If

        For i As Integer = 1 To InitialProjectRowCount
            Dim projectLabel = TryCast(Me.Controls.Find($"LBL_Project{i}_Version", True).FirstOrDefault(), Label)

            ' Only project rows whose version label has non-blank text are passed to
            ' AutoSelectEplanVersionForProject, one call per row in row order.
            If projectLabel IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(projectLabel.Text) Then
                AutoSelectEplanVersionForProject(projectLabel.Text)
            End If
        Next
    End Sub

End Class
