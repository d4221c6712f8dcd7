' Drives the version slots and the live command preview on the main form. A search button gathers
' installed EPLAN.exe paths into a name-to-path dictionary. It reads the HKLM registry first
' (native key, then WOW6432Node), then the Program Files folders, then AddProDInstallations, and
' the first source to report a name keeps it. The results are logged, listed in a dialog and
' written into empty slots, newest name first. Slots are the controls TXT_EPLANVERSION1..10,
' TXT_EPLANVERSIONNAME1..10 and CBX_VERSION1..10, found by name through Controls.Find. The live
' preview hooks checkboxes, text boxes, combo boxes and radio buttons so each change rebuilds the
' argument text in TXT_LiveCommand.
Imports Microsoft.Win32
Imports WeldeRo.Models

Partial Public Class MainForm
    Inherits Form

#Region "Auto-Select EPLAN based on Project Version"
    ''' <summary>
    ''' Checks the first slot (1 to 10) whose checkbox text, up to its first
    ''' dot, equals the project version up to its first dot. For example, project "2024.0.1" matches
    ''' slot text "2024.0.0". Nothing changes if the project version is blank or no slot matches.
    ''' </summary>
    Private Sub AutoSelectEplanVersionForProject(projectVersion As String)
        ' Only auto-select if no EPLAN version is currently checked
        Dim anyVersionChecked As Boolean = False
        For i As Integer = 1 To 10
            ' Controls.Find with searchAll True looks through nested containers. A missing slot
            ' gives Nothing from FirstOrDefault, and DirectCast of Nothing is Nothing, so absent
            ' slots are skipped.
            Dim eplanCheck = DirectCast(Controls.Find($"CBX_VERSION{i}", True).FirstOrDefault(), CheckBox)
            If eplanCheck IsNot Nothing AndAlso eplanCheck.Checked Then
                anyVersionChecked = True
            End If
        Next

        ' Leaves an existing choice alone: if slot 3 is already ticked, nothing else is checked,
        ' even when another slot matches the project.
        If anyVersionChecked Then Return

        ' Extract main version (e.g., "2024.0.1" → "2024")
        If String.IsNullOrWhiteSpace(projectVersion) Then Return
        Dim parts = projectVersion.Split("."c)
        If parts.Length = 0 Then Return

        ' Example: "2024.0.1" gives "2024", while a version with no dot, such as "2024", is used
        ' whole.
        Dim mainVersion = parts(0)

        ' Find matching EPLAN version and check it
        Dim found As Boolean = False
        Dim foundIndex As Integer = -1

        For i As Integer = 1 To 10
            Dim eplanCheck = DirectCast(Controls.Find($"CBX_VERSION{i}", True).FirstOrDefault(), CheckBox)
            If eplanCheck IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(eplanCheck.Text) Then
                ' Extract main version from EPLAN version (e.g., "2024.0.0" → "2024")
                Dim eplanParts = eplanCheck.Text.Split("."c)
                ' The comparison is exact text. Slot text "2024.0.0" gives "2024" and matches,
                ' while "2024 SP1" has no dot, stays whole and does not match. Because of Exit
                ' For, the lowest-numbered match wins.
                If eplanParts.Length > 0 AndAlso eplanParts(0) = mainVersion Then
                    found = True
                    foundIndex = i
                    Exit For
                End If
            End If
        Next

        If found AndAlso foundIndex > 0 Then
            Dim targetCheck = DirectCast(Controls.Find($"CBX_VERSION{foundIndex}", True).FirstOrDefault(), CheckBox)
            If targetCheck IsNot Nothing Then
                ' Setting Checked raises CheckedChanged, so once the live preview is wired this
                ' also refreshes the command preview.
                targetCheck.Checked = True
            End If
        End If
    End Sub
#End Region

#Region "Project Management"

    ''' <summary>
    ''' Groups the controls of one project line so helpers such as BrowseProjectDynamic can take a
    ''' single argument. PathsScheme starts as an empty string rather than Nothing.
    ''' </summary>
    Public Class ProjectRow
        Public Check As CheckBox
        Public Text As TextBox
        Public Browse As Button
        Public Info As Button
        Public VersionLabel As Label
        Public Options As Button

        Public PathsScheme As String = ""
    End Class

#End Region

#Region "EPLAN Version Management"

    ''' <summary>
    ''' Groups the path box, name box and browse button of one version slot.
    ''' </summary>
    Public Class EplanRow
        Public VersionText As TextBox
        Public VersionNameText As TextBox
        Public BrowseButton As Button
    End Class

#End Region

#Region "Position Helpers"

    Private Sub AddProjectRow(groupBox As GroupBox, projectNumber As Integer, yPosition As Integer)
        ' Placeholder
    End Sub

#End Region

#Region "EPLAN Version Search"

    Private Sub BTN_SearchEplanVersions_Click(sender As Object, e As EventArgs)
        BTN_SearchEplanVersions.Enabled = False
        BTN_SearchEplanVersions.Text = "Searching..."
        ' DoEvents lets the disabled button and its "Searching..." caption paint before the search
        ' blocks the form, since the search runs synchronously on the UI thread.
        Application.DoEvents()

        Dim debugInfo As New System.Text.StringBuilder()

        Try
            debugInfo.AppendLine("=== EPLAN SEARCH DEBUG LOG ===")
            debugInfo.AppendLine($"Search started at: {DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss")}")
            debugInfo.AppendLine("")

            ' The search methods catch their own errors and write them to the log, so this
            ' normally returns whatever was found, possibly nothing, rather than throwing.
            Dim foundVersions = SearchForEplanVersions(debugInfo)

            debugInfo.AppendLine("")
            debugInfo.AppendLine($"Total versions found: {foundVersions.Count}")
            debugInfo.AppendLine("")

            ' Show debug info in a message box
            MessageBox.Show(debugInfo.ToString(),
                          "Search Debug Log",
                          MessageBoxButtons.OK,
                          MessageBoxIcon.Information)

            ' The user sees the debug log box first, then the results dialog, then slot filling
            ' and a summary box. An exception from the dialog or from slot filling lands in the
            ' Catch below.
            ShowSearchResultsDialog(foundVersions)
            ' The count includes names that were already in the slots, so the summary can report
            ' more versions than were newly placed.
            If foundVersions.Count > 0 Then
                PopulateEmptySlots(foundVersions)
                MessageBox.Show($"Found {foundVersions.Count} EPLAN version(s) and populated empty slots.",
                              "Search Complete",
                              MessageBoxButtons.OK,
                              MessageBoxIcon.Information)
            Else
                MessageBox.Show("No EPLAN versions found on the system.",
                              "Search Complete",
                              MessageBoxButtons.OK,
                              MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show($"Error: {ex.Message}",
                          "Search Error",
                          MessageBoxButtons.OK,
                          MessageBoxIcon.Error)
        Finally
            ' Finally restores the button even after an error, so the search can be run again.
            BTN_SearchEplanVersions.Enabled = True
            BTN_SearchEplanVersions.Text = "Search for EPLAN Versions"
        End Try
    End Sub

    Private Function SearchForEplanVersions(debugInfo As System.Text.StringBuilder) As Dictionary(Of String, String)
        ' Keys are version names (registry subkey or folder name) and values are full EPLAN.exe
        ' paths. Each merge below skips keys already present, so the earlier source wins: a name
        ' found in the registry keeps its registry path even if the folder search finds another.
        Dim foundVersions As New Dictionary(Of String, String)

        ' Method 1: Search via Windows Registry (most reliable)
        debugInfo.AppendLine("--- REGISTRY SEARCH ---")
        Dim registryVersions = SearchRegistryForEplan(debugInfo)
        debugInfo.AppendLine($"Registry search found: {registryVersions.Count} versions")

        For Each kvp In registryVersions
            If Not foundVersions.ContainsKey(kvp.Key) Then
                foundVersions.Add(kvp.Key, kvp.Value)
            End If
        Next

        ' Method 2: Search C: drive folder structure (fallback)
        debugInfo.AppendLine("")
        debugInfo.AppendLine("--- FOLDER SEARCH (C: DRIVE) ---")
        Dim folderVersions = SearchCDriveForEplan(debugInfo)
        debugInfo.AppendLine($"Folder search found: {folderVersions.Count} versions")

        For Each kvp In folderVersions
            If Not foundVersions.ContainsKey(kvp.Key) Then
                foundVersions.Add(kvp.Key, kvp.Value)
            End If
        Next

        ' Method 3: Add ProD installations
        AddProDInstallations(foundVersions, debugInfo)

        Return foundVersions
    End Function

    Private Function SearchRegistryForEplan(debugInfo As System.Text.StringBuilder) As Dictionary(Of String, String)
        Dim foundVersions As New Dictionary(Of String, String)

        Try
            ' Search for EPLAN installations in registry
            Dim baseKey As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\EPLAN")
            If baseKey IsNot Nothing Then
                debugInfo.AppendLine("Found HKLM\SOFTWARE\EPLAN")
                Dim subKeyNames As String() = baseKey.GetSubKeyNames()
                debugInfo.AppendLine($"  Subkeys found: {subKeyNames.Length}")

                For Each versionKey In subKeyNames
                    Dim versionRegKey As RegistryKey = baseKey.OpenSubKey(versionKey)
                    If versionRegKey IsNot Nothing Then
                        Dim installPath As Object = versionRegKey.GetValue("InstallPath")
                        If installPath IsNot Nothing Then
                            Dim eplanExePath = System.IO.Path.Combine(installPath.ToString(), "Bin", "EPLAN.exe")
                            debugInfo.AppendLine($"  Checking: {eplanExePath}")
                            If System.IO.File.Exists(eplanExePath) Then
                                ' Uses indexer assignment rather than Add, so writing a name that
                                ' is already present overwrites it instead of throwing.
                                foundVersions(versionKey) = eplanExePath
                                debugInfo.AppendLine($"    ✓ FOUND: {versionKey}")
                            Else
                                debugInfo.AppendLine($"    ✗ File not found")
                            End If
                        End If
                        versionRegKey.Close()
                    End If
                Next
                baseKey.Close()
            Else
                debugInfo.AppendLine("HKLM\SOFTWARE\EPLAN not found")
            End If

            ' Check the Wow6432Node registry path
            debugInfo.AppendLine("Checking WOW6432Node...")
            ' The 32-bit view is searched second and only for names the native key did not already
            ' yield, so the native path wins on a clash.
            baseKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\WOW6432Node\EPLAN")
            If baseKey IsNot Nothing Then
                debugInfo.AppendLine("Found HKLM\SOFTWARE\WOW6432Node\EPLAN")
                Dim wowSubKeyNames As String() = baseKey.GetSubKeyNames()
                debugInfo.AppendLine($"  Subkeys found: {wowSubKeyNames.Length}")

                For Each wowVersionKey In wowSubKeyNames
                    If Not foundVersions.ContainsKey(wowVersionKey) Then
                        Dim wowVersionRegKey As RegistryKey = baseKey.OpenSubKey(wowVersionKey)
                        If wowVersionRegKey IsNot Nothing Then
                            Dim wowInstallPath As Object = wowVersionRegKey.GetValue("InstallPath")
                            If wowInstallPath IsNot Nothing Then
                                Dim wowExePath = System.IO.Path.Combine(wowInstallPath.ToString(), "Bin", "EPLAN.exe")
                                debugInfo.AppendLine($"  Checking: {wowExePath}")
                                If System.IO.File.Exists(wowExePath) Then
                                    foundVersions(wowVersionKey) = wowExePath
                                    debugInfo.AppendLine($"    ✓ FOUND: {wowVersionKey}")
                                End If
                            End If
                            wowVersionRegKey.Close()
                        End If
                    End If
                Next
                baseKey.Close()
            Else
                debugInfo.AppendLine("WOW6432Node\EPLAN not found")
            End If
        Catch ex As Exception
            ' One Catch covers both keys: an exception ends the search, but the entries gathered
            ' before it are still returned.
            debugInfo.AppendLine($"Registry search error: {ex.Message}")
        End Try

        Return foundVersions
    End Function

    Private Function SearchCDriveForEplan(debugInfo As System.Text.StringBuilder) As Dictionary(Of String, String)
        Dim foundVersions As New Dictionary(Of String, String)

        Try
            ' The drive root is fixed, so no other drive is searched.
            Dim cDrivePath As String = "C:\"

            debugInfo.AppendLine($"Checking if C: drive exists: {IO.Directory.Exists(cDrivePath)}")

            If Not System.IO.Directory.Exists(cDrivePath) Then
                debugInfo.AppendLine("C: drive not found!")
                Return foundVersions
            End If

            ' Search for EPLAN installation folders
            Dim searchPath As String = System.IO.Path.Combine(cDrivePath, "Program Files", "EPLAN")
            debugInfo.AppendLine($"Checking Program Files: {searchPath}")
            debugInfo.AppendLine($"  Exists: {System.IO.Directory.Exists(searchPath)}")

            If System.IO.Directory.Exists(searchPath) Then
                Dim platformPath As String = System.IO.Path.Combine(searchPath, "Platform")
                If System.IO.Directory.Exists(platformPath) Then
                    debugInfo.AppendLine($"  Found direct Platform folder: {platformPath}")
                    ' The direct layout EPLAN\Platform\<version>\Bin is scanned before the
                    ' version-folder layout. The folder named "Platform" fails the name test in
                    ' SearchEplanFolder (eight characters, no "2-" prefix), so it is not scanned
                    ' twice.
                    foundVersions = SearchDirectPlatformFolder(platformPath, foundVersions, debugInfo)
                End If
                foundVersions = SearchEplanFolder(searchPath, foundVersions, debugInfo)
            End If

            ' Runs the same two scans on the 32-bit Program Files folder. Names already found
            ' under Program Files keep their first path.
            searchPath = System.IO.Path.Combine(cDrivePath, "Program Files (x86)", "EPLAN")
            debugInfo.AppendLine($"Checking Program Files (x86): {searchPath}")
            debugInfo.AppendLine($"  Exists: {System.IO.Directory.Exists(searchPath)}")

            If System.IO.Directory.Exists(searchPath) Then
                Dim platformPathX86 As String = System.IO.Path.Combine(searchPath, "Platform")
                If System.IO.Directory.Exists(platformPathX86) Then
                    debugInfo.AppendLine($"  Found direct Platform folder: {platformPathX86}")
                    foundVersions = SearchDirectPlatformFolder(platformPathX86, foundVersions, debugInfo)
                End If
                foundVersions = SearchEplanFolder(searchPath, foundVersions, debugInfo)
            End If
        Catch ex As Exception
            debugInfo.AppendLine($"Folder search error: {ex.Message}")
        End Try

        Return foundVersions
    End Function

    ''' <summary>
    ''' Changes the dictionary it is given and returns that same object, so the caller's assignment
    ''' keeps the same reference. Each subfolder name becomes the key, so
    ''' Platform\2024\Bin\EPLAN.exe is stored as "2024". An exception from GetDirectories stops the
    ''' loop but keeps the entries added so far.
    ''' </summary>
    Private Function SearchDirectPlatformFolder(platformFolder As String, foundVersions As Dictionary(Of String, String), debugInfo As System.Text.StringBuilder) As Dictionary(Of String, String)
        Try
            debugInfo.AppendLine($"Searching direct Platform folder: {platformFolder}")

            ' Get version-year subfolders
            Dim versionDirs As String() = System.IO.Directory.GetDirectories(platformFolder)
            debugInfo.AppendLine($"  Version folders found: {versionDirs.Length}")

            For Each versionDir As String In versionDirs
                Dim versionName As String = System.IO.Path.GetFileName(versionDir)
                debugInfo.AppendLine($"    Checking version: {versionName}")

                ' Check for EPLAN.exe in Bin subfolder
                Dim binPath As String = System.IO.Path.Combine(versionDir, "Bin")
                Dim eplanExePath As String = System.IO.Path.Combine(binPath, "EPLAN.exe")

                If System.IO.File.Exists(eplanExePath) Then
                    If Not foundVersions.ContainsKey(versionName) Then
                        foundVersions.Add(versionName, eplanExePath)
                        debugInfo.AppendLine($"      ✓ FOUND: {eplanExePath}")
                    End If
                Else
                    debugInfo.AppendLine($"      ✗ EPLAN.exe not found at: {eplanExePath}")
                End If
            Next
        Catch ex As Exception
            debugInfo.AppendLine($"Error: {ex.Message}")
        End Try

        Return foundVersions
    End Function

    ''' <summary>
    ''' Works like SearchDirectPlatformFolder one level deeper, on EPLAN\&lt;version
    ''' folder&gt;\Platform\&lt;name&gt;\Bin\EPLAN.exe. The key is &lt;name&gt;, not the outer
    ''' version folder.
    ''' </summary>
    Private Function SearchEplanFolder(folderPath As String, foundVersions As Dictionary(Of String, String), debugInfo As System.Text.StringBuilder) As Dictionary(Of String, String)
        Try
            debugInfo.AppendLine($"Searching folder: {folderPath}")

            ' Look for version-year folders (starting with folder like "2024" or "2-1000")
            Dim versionDirs As String() = System.IO.Directory.GetDirectories(folderPath)
            debugInfo.AppendLine($"  Subdirectories found: {versionDirs.Length}")

            For Each versionDir As String In versionDirs
                Dim dirName As String = System.IO.Path.GetFileName(versionDir)

                ' Check if this looks like a version folder (starts with "20" year or "2-" prefix)
                Dim isVersionFolder As Boolean = False
                Dim isSubVersionFolder As Boolean = False

                ' Standard format: "2024", "2023", etc.
                If dirName.Length = 4 Then
                    ' Accepts four-character names that begin "20" or "21": "2024" and "2100"
                    ' pass, while "1999" and "20245" do not. The name need not be numeric, so
                    ' "20ab" also passes.
                    If dirName.StartsWith("20") OrElse dirName.StartsWith("21") Then
                        isVersionFolder = True
                    End If
                End If

                ' Sub-version format: "2-1000", "2-2003", etc.
                If dirName.Contains("-") AndAlso dirName.StartsWith("2-") Then
                    ' "2-1000" passes, while a name such as "2x1000" does not.
                    isSubVersionFolder = True
                End If

                If isVersionFolder OrElse isSubVersionFolder Then
                    debugInfo.AppendLine($"    Found folder: {dirName}")
                    ' Check for Platform subfolder
                    Dim platformPath As String = System.IO.Path.Combine(versionDir, "Platform")
                    debugInfo.AppendLine($"    Checking Platform folder: {System.IO.Directory.Exists(platformPath)}")

                    If System.IO.Directory.Exists(platformPath) Then
                        ' Get version-year subfolders (e.g., "2-1000", "2-2003")
                        Dim versionYearDirs As String() = System.IO.Directory.GetDirectories(platformPath)
                        debugInfo.AppendLine($"      Version folders found: {versionYearDirs.Length}")

                        For Each versionYearDir As String In versionYearDirs
                            Dim versionName As String = System.IO.Path.GetFileName(versionYearDir)
                            debugInfo.AppendLine($"        Checking version: {versionName}")

                            ' Check for EPLAN.exe in Bin subfolder
                            Dim binPath As String = System.IO.Path.Combine(versionYearDir, "Bin")
                            Dim eplanExePath As String = System.IO.Path.Combine(binPath, "EPLAN.exe")

                            If System.IO.File.Exists(eplanExePath) Then
                                If Not foundVersions.ContainsKey(versionName) Then
                                    foundVersions.Add(versionName, eplanExePath)
                                    debugInfo.AppendLine($"          ✓ FOUND: {eplanExePath}")
                                End If
                            Else
                                debugInfo.AppendLine($"          ✗ EPLAN.exe not found at: {eplanExePath}")
                            End If
                        Next
                    End If
                End If
            Next
        Catch ex As Exception
            debugInfo.AppendLine($"Error searching folder {folderPath}: {ex.Message}")
        End Try

        Return foundVersions
    End Function

    Private Sub ShowSearchResultsDialog(foundVersions As Dictionary(Of String, String))
        ' Create a simple dialog to display results
        Dim resultsDialog = New Form()
        ' The theme helper applies the dialog's base look and its 640 by 360 size.
        ZenvinorUiTheme.ApplyDialogBase(resultsDialog, "EPLAN Versions Found", 640, 360)
        resultsDialog.Icon = Me.Icon

        Dim resultsList = New ListBox With {
            .Dock = DockStyle.Fill
        }
        ZenvinorUiTheme.StyleInput(resultsList)
        resultsList.BorderStyle = BorderStyle.None
        resultsList.Font = New System.Drawing.Font("Consolas", 9)

        resultsList.Items.Clear()
        If foundVersions.Count = 0 Then
            ' With no results, a single placeholder line is shown instead of an empty list.
            resultsList.Items.Add("No EPLAN versions found")
        Else
            For Each kvp In foundVersions
                resultsList.Items.Add($"{kvp.Key} -> {kvp.Value}")
            Next
        End If

        Dim bodyPanel = New Panel() With {
            .Dock = DockStyle.Fill,
            .Padding = New Padding(20, 16, 20, 8)
        }
        bodyPanel.Controls.Add(resultsList)
        resultsDialog.Controls.Add(bodyPanel)

        Dim closeButton = ZenvinorUiTheme.CreateButton("Close", True)
        ' Setting DialogResult on a modal form closes it. Accept and Cancel both point to this
        ' button, so Enter and Esc also close the dialog.
        AddHandler closeButton.Click, Sub() resultsDialog.DialogResult = DialogResult.OK
        resultsDialog.Controls.Add(ZenvinorUiTheme.CreateFooter(closeButton))
        resultsDialog.AcceptButton = closeButton
        resultsDialog.CancelButton = closeButton
        resultsDialog.ShowDialog(Me)
        ' A form shown with ShowDialog is hidden, not disposed, when it closes, so it is disposed
        ' here explicitly.
        resultsDialog.Dispose()
    End Sub

    Private Sub PopulateEmptySlots(foundVersions As Dictionary(Of String, String))
        ' Collect found versions into a list (sorted from newest to oldest)
        Dim versionsList As New List(Of KeyValuePair(Of String, String))

        For Each kvp In foundVersions
            versionsList.Add(kvp)
        Next

        ' Simple bubble sort
        For i As Integer = 0 To versionsList.Count - 2
            For j As Integer = 0 To versionsList.Count - 2 - i
                ' Sorts descending by String.Compare, which uses the current culture. "2024" moves
                ' ahead of "2023", so the newest name lands in the lowest empty slot.
                If String.Compare(versionsList(j).Key, versionsList(j + 1).Key) < 0 Then
                    Dim temp = versionsList(j)
                    versionsList(j) = versionsList(j + 1)
                    versionsList(j + 1) = temp
                End If
            Next
        Next

        ' Collect existing version names from all slots (TXT_EPLANVERSIONNAME)
        Dim existingVersionNames As New List(Of String)
        ' Missing controls and blank names are ignored. Names are later matched by exact text
        ' against the found keys.
        For i As Integer = 1 To 10
            Dim ctrl = Controls.Find($"TXT_EPLANVERSIONNAME{i}", True).FirstOrDefault()
            If ctrl IsNot Nothing AndAlso TypeOf ctrl Is TextBox Then
                Dim versionNameText = DirectCast(ctrl, TextBox)
                If Not String.IsNullOrWhiteSpace(versionNameText.Text) Then
                    existingVersionNames.Add(versionNameText.Text)
                End If
            End If
        Next

        ' Iterate through all sorted versions and populate empty slots
        For Each kvp In versionsList
            ' Skip if this version name already exists in the slots
            If existingVersionNames.Contains(kvp.Key) Then
                ' Dictionary keys are unique, so no name is placed twice in one run, even though
                ' this list is not updated as slots are filled.
                Continue For
            End If

            ' Fill the first empty slot among slots 1-10
            For i As Integer = 1 To 10
                Dim versionCtrl = Controls.Find($"TXT_EPLANVERSION{i}", True).FirstOrDefault()
                Dim versionNameCtrl = Controls.Find($"TXT_EPLANVERSIONNAME{i}", True).FirstOrDefault()

                If versionCtrl IsNot Nothing AndAlso TypeOf versionCtrl Is TextBox Then
                    Dim versionText = DirectCast(versionCtrl, TextBox)
                    ' A slot counts as empty only when its path box is enabled and blank, so a
                    ' name box with text next to a blank path box is overwritten. When all ten
                    ' slots are taken, the remaining versions are not placed and no message says
                    ' so.
                    If versionText.Enabled AndAlso String.IsNullOrWhiteSpace(versionText.Text) Then
                        versionText.Text = kvp.Value

                        If versionNameCtrl IsNot Nothing AndAlso TypeOf versionNameCtrl Is TextBox Then
                            Dim versionNameText = DirectCast(versionNameCtrl, TextBox)
                            versionNameText.Text = kvp.Key
                        End If
                        Exit For
                    End If
                End If
            Next
        Next
    End Sub

#End Region

#Region "Obsolete/Empty Handlers"

    ''' <summary>
    ''' "Clear all": blanks all ten path boxes and all ten name boxes, then repaints at once.
    ''' </summary>
    Private Sub Btn_Clear_Click(sender As Object, e As EventArgs) Handles Btn_Clear.Click
        ' Clear all slots and names
        TXT_EPLANVERSION1.Text = ""
        TXT_EPLANVERSION2.Text = ""
        TXT_EPLANVERSION3.Text = ""
        TXT_EPLANVERSION4.Text = ""
        TXT_EPLANVERSION5.Text = ""
        TXT_EPLANVERSION6.Text = ""
        TXT_EPLANVERSION7.Text = ""
        TXT_EPLANVERSION8.Text = ""
        TXT_EPLANVERSION9.Text = ""
        TXT_EPLANVERSION10.Text = ""

        TXT_EPLANVERSIONNAME1.Text = ""
        TXT_EPLANVERSIONNAME2.Text = ""
        TXT_EPLANVERSIONNAME3.Text = ""
        TXT_EPLANVERSIONNAME4.Text = ""
        TXT_EPLANVERSIONNAME5.Text = ""
        TXT_EPLANVERSIONNAME6.Text = ""
        TXT_EPLANVERSIONNAME7.Text = ""
        TXT_EPLANVERSIONNAME8.Text = ""
        TXT_EPLANVERSIONNAME9.Text = ""
        TXT_EPLANVERSIONNAME10.Text = ""

        ' Refresh forces an immediate repaint. Each assignment above raises TextChanged when it
        ' changes the text, so once the live preview is wired the preview is rebuilt after each
        ' cleared box.
        Me.Refresh()
    End Sub

    Private Sub GBX_StartupOptions_Enter(sender As System.Object, e As System.EventArgs) Handles GBX_StartupOptions.Enter

    End Sub

    Private Sub CBX_NoUserRightsDialog_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CBX_NoUserRightsDialog.CheckedChanged

    End Sub

    Private Sub TXT_EPLANVERSION10_TextChanged(sender As System.Object, e As System.EventArgs) Handles TXT_EPLANVERSION10.TextChanged

    End Sub

    Private Sub BrowseProjectDynamic(row As ProjectRow)
        MessageBox.Show("Browse clicked")
    End Sub

    Private Sub ShowProjectInfoDynamic(row As ProjectRow)

    End Sub

    ' Initialize live preview for LaunchOptions_tabControl
    Public Sub InitializeLivePreview()
        Try
            ' The first UpdateLiveCommand fills the box at once, and later edits reach it through
            ' the handlers wired just before. Each call adds another set of handlers, so after a
            ' second call every change would rebuild the preview twice. Any exception is swallowed
            ' and the form carries on without a preview.
            EnsureLiveCommandTextBoxExists()
            WireLivePreviewHandlers()
            UpdateLiveCommand()

            Dim tb = TryCast(Controls.Find("TXT_LiveCommand", True).FirstOrDefault(), TextBox)
            If tb IsNot Nothing Then
                ' The box is read-only and out of the tab order because the next change would
                ' overwrite anything typed into it.
                tb.ReadOnly = True
                tb.TabStop = False
            End If

        Catch ex As Exception
            ' Silent fail
        End Try
    End Sub

    Private Sub EnsureLiveCommandTextBoxExists()
    End Sub

#End Region

#Region "Live Command Preview"
    ' Update live preview of command arguments
    Private Sub UpdateLiveCommand()
        ' Guards against change events that fire while the form is being torn down.
        If Me.Disposing OrElse Me.IsDisposed Then Return
        Dim txt = TryCast(Controls.Find("TXT_LiveCommand", True).FirstOrDefault(), TextBox)
        Try
            ' eplanSvc is given the form and builds the argument text from its current controls.
            ' When TXT_LiveCommand is absent, the preview is still built but discarded.
            Dim preview = eplanSvc.BuildCommandArgumentsPreview(Me)
            ' A Nothing result becomes an empty string, and the trim means whitespace-only output
            ' is shown as "(no arguments)".
            preview = If(preview, String.Empty).Trim()
            If txt IsNot Nothing Then
                If String.IsNullOrEmpty(preview) Then
                    txt.Text = "(no arguments)"
                Else
                    txt.Text = preview
                End If
            End If
        Catch ex As Exception
            If txt IsNot Nothing Then
                ' Errors are shown in the box itself instead of a message box, because this runs
                ' on every change to a wired control.
                txt.Text = $"(preview error: {ex.Message})"
            End If
        End Try
    End Sub

    ' Handler for live preview updates
    Private Sub LiveControlChanged(sender As Object, e As EventArgs)
        UpdateLiveCommand()
    End Sub

    ' Wire up event handlers for live preview
    Private Sub WireLivePreviewHandlers()
        ' Only controls present at this moment are wired, so controls added later do not update
        ' the preview.
        For Each ctrl In GetAllChildControls(Me)
            If TypeOf ctrl Is CheckBox Then
                AddHandler DirectCast(ctrl, CheckBox).CheckedChanged, AddressOf LiveControlChanged
            ElseIf TypeOf ctrl Is TextBox Then
                If ctrl.Name = "TXT_LiveCommand" Then
                    ' The preview box is skipped because writing the preview would otherwise raise
                    ' TextChanged and call UpdateLiveCommand again.
                    Continue For
                End If
                AddHandler DirectCast(ctrl, TextBox).TextChanged, AddressOf LiveControlChanged
            ElseIf TypeOf ctrl Is ComboBox Then
                ' Combo boxes get two handlers, so a selection that also changes the text can
                ' rebuild the preview twice.
                AddHandler DirectCast(ctrl, ComboBox).SelectedIndexChanged, AddressOf LiveControlChanged
                AddHandler DirectCast(ctrl, ComboBox).TextChanged, AddressOf LiveControlChanged
            ElseIf TypeOf ctrl Is RadioButton Then
                AddHandler DirectCast(ctrl, RadioButton).CheckedChanged, AddressOf LiveControlChanged
            End If
        Next
    End Sub

    ''' <summary>
    ''' Walks depth-first and yields a parent before its children: for Form &gt; GroupBox &gt;
    ''' CheckBox it yields the GroupBox, then the CheckBox. Recursion depth equals the nesting depth
    ''' of the control tree.
    ''' </summary>
    Private Iterator Function GetAllChildControls(parent As Control) As IEnumerable(Of Control)
        For Each item As Control In parent.Controls
            Yield item

            For Each child As Control In GetAllChildControls(item)
                Yield child
            Next
        Next
    End Function

#End Region

End Class
