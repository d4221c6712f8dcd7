' Wires up the project area of the main form: a toolbar whose buttons search one folder or every
' local fixed drive for projects, or edit Wi-Fi-to-workspace mappings, plus the rows that hold the
' chosen projects. Search results pass from ProjectSearchDialog through AddDiscoveredProjects into
' free rows via AssignProject, ConfigureProject edits or empties a row, and LayoutProjectRows
' positions each row's controls when the panel resizes. ProjectRows, WifiWorkspaces and the
' license limit are shared state, and most changes end with UpdateLiveCommand and a status
' message. RefreshPlatformVariants and AddProDInstallations probe Program Files and the registry,
' logging read errors to a diagnostics buffer instead of stopping.
Imports WeldeRo.Services
Imports System.IO
Imports System.Text
Imports Microsoft.Win32

Partial Public Class MainForm
    Inherits Form

    Private Sub InitializeProjectFeatures()
        ' The DropDown style lets the user type a variant name that is not in the list, and the
        ' list is rebuilt every time it opens, so it reflects the installations present at that
        ' moment.
        CBB_Variant.DropDownStyle = ComboBoxStyle.DropDown
        AddHandler CBB_Variant.DropDown, Sub() RefreshPlatformVariants()

        _projectToolbar = New FlowLayoutPanel With {
            .Dock = DockStyle.Top,
            .Height = 42,
            .WrapContents = False,
            .Padding = New Padding(8, 4, 0, 0)
        }
        Dim btnFolder = ZenvinorUiTheme.CreateButton("Add from folder...", False)
        Dim btnComputer = ZenvinorUiTheme.CreateButton("Search computer...", False)
        Dim btnWifi = ZenvinorUiTheme.CreateButton("Wi-Fi workspaces...", False)
        For Each b In {btnFolder, btnComputer, btnWifi}
            b.AutoSize = True
            _projectToolbar.Controls.Add(b)
        Next
        _themeToolTip.SetToolTip(btnFolder, "Search a chosen folder and its subfolders; select projects to add (Ctrl+O)")
        _themeToolTip.SetToolTip(btnComputer, "Search all ready local fixed drives; no network drives. Search is cancellable.")
        _themeToolTip.SetToolTip(btnWifi, "Save case-sensitive Wi-Fi SSID to named EPLAN workspace mappings; applied when EPLAN starts")

        AddHandler btnFolder.Click,
            Sub()
                Using dialog As New FolderBrowserDialog With {
                    .Description = "Select a folder to search for EPLAN projects"
                }
                    If dialog.ShowDialog(Me) = DialogResult.OK Then
                        FindProjects(New List(Of String) From {dialog.SelectedPath})
                    End If
                End Using
            End Sub
        AddHandler btnComputer.Click,
            Sub()
                Try
                    FindProjects(ProjectService.GetFixedDriveRoots())
                Catch ex As Exception
                    MessageBox.Show(Me, "Cannot enumerate local fixed drives: " & ex.ToString(), "Project search", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
            End Sub
        AddHandler btnWifi.Click,
            Sub()
                Using dialog As New WifiWorkspaceDialog(WifiWorkspaces)
                    If dialog.ShowDialog(Me) <> DialogResult.OK Then Return
                    ' Keeps a case-sensitive copy of the current mappings so they can be put back
                    ' if saving fails, leaving memory consistent with what is persisted.
                    Dim old As New Dictionary(Of String, String)(WifiWorkspaces, StringComparer.Ordinal)
                    WifiWorkspaces.Clear()
                    For Each item In dialog.Mappings
                        WifiWorkspaces.Add(item.Key, item.Value)
                    Next
                    ' The new mappings must already be in WifiWorkspaces here because the save
                    ' reads them from the form; on failure the snapshot is restored and the live
                    ' command is not refreshed.
                    If Not ConfigurationService.SaveAllSettingsToXml(Me) Then
                        WifiWorkspaces.Clear()
                        For Each item In old
                            WifiWorkspaces.Add(item.Key, item.Value)
                        Next
                        SetStatus("Wi-Fi mappings were not saved; previous mappings retained.")
                        Return
                    End If
                    UpdateLiveCommand()
                    SetStatus(String.Format("{0} Wi-Fi workspace mapping(s) configured.", WifiWorkspaces.Count))
                End Using
            End Sub
        GBX_Projects.Controls.Add(_projectToolbar)
        ' Docking is resolved from the back of the z-order, so sending the toolbar to the back
        ' lets it claim its top strip before ProjectPanel takes the remaining space.
        ProjectPanel.BringToFront()
        _projectToolbar.SendToBack()
        AddHandler ProjectPanel.Resize, Sub() LayoutProjectRows()
        ' Ctrl+O on the form reuses the folder button's click path, so the shortcut and the button
        ' behave identically.
        AddHandler MyBase.KeyDown,
            Sub(sender As Object, e As KeyEventArgs)
                If e.Control AndAlso e.KeyCode = Keys.O Then
                    btnFolder.PerformClick()
                    e.Handled = True
                End If
            End Sub
        LayoutProjectRows()
    End Sub
    Private Sub FindProjects(ByVal roots As List(Of String))
        ' Only the drive search can produce an empty list, since the folder button always passes
        ' exactly one path, which is why the message mentions drives.
        If roots.Count = 0 Then
            SetStatus("No ready local fixed drives found.")
            Return
        End If
        Using dialog As New ProjectSearchDialog(roots)
            If dialog.ShowDialog(Me) = DialogResult.OK Then
                AddDiscoveredProjects(dialog.SelectedProjects, True)
            End If
        End Using
    End Sub
    Friend Sub ReportProjectStatus(ByVal message As String)
        SetStatus(message)
    End Sub
    Friend Sub AddDiscoveredProjects(ByVal paths As IEnumerable(Of String), ByVal selectAdded As Boolean)
        ' Seeds a case-insensitive set with every path already shown in a row (kept in the text
        ' box Tag), so incoming paths that match an existing row, or repeat within the same batch,
        ' count as duplicates.
        Dim normalized As New HashSet(Of String)(
            ProjectRows.Select(Function(row) CStr(row.Text.Tag)).Where(Function(projectPath) Not String.IsNullOrWhiteSpace(projectPath)),
            StringComparer.OrdinalIgnoreCase)
        Dim added As Integer
        Dim duplicate As Integer
        Dim notAdded As Integer
        For Each projectPath In paths
            ' The path stays in the set even when no row is free later, so a repeated path in the
            ' same batch counts as a duplicate rather than as not added.
            If Not normalized.Add(projectPath) Then
                duplicate += 1
                Continue For
            End If

            ' A row is free only when its browse button is enabled and its path box is empty; the
            ' number of such rows is what bounds how many projects fit. Example: three paths, one
            ' already listed and one free row give added 1, already listed 1, not added 1.
            Dim row = ProjectRows.FirstOrDefault(Function(item) item.Browse.Enabled AndAlso String.IsNullOrWhiteSpace(item.Text.Text))
            If row Is Nothing Then
                notAdded += 1
                Continue For
            End If

            AssignProject(row, projectPath)
            row.Check.Checked = selectAdded
            added += 1
        Next
        ' Selecting added projects also switches the run mode to the selected-projects option, so
        ' they are used straight away.
        If selectAdded AndAlso added > 0 Then RDB_UseLastOpenedProjects_Selected.Checked = True
        UpdateLiveCommand()
        SetStatus(String.Format("Added {0}; already listed {1}; not added {2} (license allows {3} projects).", added, duplicate, notAdded, _license.MaxProjects))
        ' The warning appears only for interactive adds (selectAdded True); other callers get just
        ' the status line.
        If notAdded > 0 AndAlso selectAdded Then
            MessageBox.Show(Me, String.Format("{0} project(s) could not be added: all {1} licensed project slots are occupied. No existing projects were replaced. Remove a listed project using Options... or activate a license with a higher project limit.", notAdded, _license.MaxProjects), "Project limit", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
    End Sub
    Private Sub AssignProject(ByVal row As ProjectRow, ByVal projectPath As String)
        ' A directory scheme belongs to the project it was set for, so it is cleared when the row
        ' receives a different path; re-assigning the same path, ignoring case, keeps it.
        If Not String.Equals(CStr(row.Text.Tag), projectPath, StringComparison.OrdinalIgnoreCase) Then row.PathsScheme = String.Empty
        row.Text.Text = projectPath
        row.Text.Tag = projectPath
        row.Check.Text = Path.GetFileName(projectPath)
        ToolTip_Main.SetToolTip(row.Text, projectPath)
        ToolTip_Main.SetToolTip(row.Check, projectPath)
        ' The version label is read on the next line after PopulateProjectVersion has run for this
        ' row; proD projects skip the automatic version choice.
        PopulateProjectVersion(row)
        If Not ProjectService.IsProDProject(projectPath) Then AutoSelectEplanVersionForProject(row.VersionLabel.Text)
    End Sub
    Private Sub ConfigureProject(ByVal row As ProjectRow)
        If String.IsNullOrWhiteSpace(row.Text.Text) Then
            SetStatus("Browse for a project before setting its directory scheme.")
            Return
        End If
        Using dialog As New ProjectOptionsDialog(row.Text.Text, row.PathsScheme)
            If dialog.ShowDialog(Me) <> DialogResult.OK Then Return
            ' Removing clears the Tag as well as the text, so the row counts as free in
            ' AddDiscoveredProjects and its old path no longer counts as a duplicate.
            If dialog.RemoveProject Then
                row.Text.Tag = Nothing
                row.Text.Clear()
                row.Check.Checked = False
                row.Check.Text = String.Empty
                row.PathsScheme = String.Empty
            Else
                row.PathsScheme = dialog.PathsScheme
            End If
            ' The tooltip shows either that the row inherits the global scheme (empty string) or
            ' the row's own scheme.
            _themeToolTip.SetToolTip(row.Options, If(row.PathsScheme.Length = 0, "Project options: inherits the global directory scheme", "Directory scheme: " & row.PathsScheme))
            UpdateLiveCommand()
            SetStatus("Project options updated; no project files changed.")
        End Using
    End Sub
    Private Sub LayoutProjectRows()
        ' Resize can fire before the panel exists, so layout is skipped until it does.
        If ProjectPanel Is Nothing Then Return
        ' The path box gets whatever width is left after about 760 pixels for the other columns,
        ' but never under 240: a 1200-pixel panel gives 440, a 900-pixel panel gives 240.
        Dim pathWidth = Math.Max(240, ProjectPanel.ClientSize.Width - 760)
        For Each row In ProjectRows
            _themeToolTip.SetToolTip(row.Options, If(row.PathsScheme.Length = 0, "Project options: inherits the global directory scheme", "Directory scheme: " & row.PathsScheme))
            row.Text.Width = pathWidth
            ' Controls are placed left to right, each offset from the right edge of the previous
            ' one, so changing the path width shifts every later column.
            row.VersionLabel.Left = row.Text.Right + 8
            row.VersionLabel.AutoSize = False
            row.VersionLabel.Width = 130
            row.VersionLabel.AutoEllipsis = True
            row.Options.Left = row.VersionLabel.Right + 4
            row.Info.Left = row.Options.Right + 4
            row.Check.Left = row.Info.Right + 8
            ' The checkbox fills what remains up to 24 pixels from the panel edge, with a floor of
            ' 120, so on narrow panels it can extend past the visible area.
            row.Check.Width = Math.Max(120, ProjectPanel.ClientSize.Width - row.Check.Left - 24)
        Next
    End Sub
    ''' <summary>
    ''' Builds a map from a version description to a proD executable path, filling the caller's
    ''' dictionary and writing each find or error to diagnostics.
    ''' </summary>
    Private Shared Sub AddProDInstallations(ByVal versions As Dictionary(Of String, String), ByVal diagnostics As StringBuilder)
        ' Case-insensitive set so the same install folder found via Program Files and via the
        ' registry is only probed once.
        Dim installations As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        Dim programRoots = {
            Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles),
            Environment.GetFolderPath(Environment.SpecialFolder.ProgramFilesX86)
        }
        For Each root In programRoots
            Dim proDFolder = Path.Combine(root, "EPLAN", "proD")
            Try
                ' Every subfolder of Program Files\EPLAN\proD in both program roots is treated as
                ' a candidate install folder.
                If Directory.Exists(proDFolder) Then installations.UnionWith(Directory.GetDirectories(proDFolder))
            Catch ex As Exception When TypeOf ex Is IO.IOException OrElse TypeOf ex Is UnauthorizedAccessException
                diagnostics.AppendLine("proD folder scan: " & ex.ToString())
            End Try
        Next

        ' Both registry views are read because 32-bit and 64-bit installers register under
        ' different uninstall branches; an error in one view is logged and the other is still
        ' read.
        For Each view In {RegistryView.Registry64, RegistryView.Registry32}
            Try
                Using localMachine = RegistryKey.OpenBaseKey(RegistryHive.LocalMachine, view),
                      uninstall = localMachine.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall")
                    If uninstall Is Nothing Then Continue For
                    For Each child As String In uninstall.GetSubKeyNames()
                        Using program = uninstall.OpenSubKey(child)
                            If program Is Nothing Then Continue For
                            Dim displayName = Convert.ToString(program.GetValue("DisplayName", String.Empty))
                            Dim installLocation = Convert.ToString(program.GetValue("InstallLocation", String.Empty))
                            ' An uninstall entry counts only if its display name contains both
                            ' "EPLAN" and "proD", ignoring case, and its install location exists
                            ' on disk.
                            If displayName.IndexOf("EPLAN", StringComparison.OrdinalIgnoreCase) >= 0 _
                                AndAlso displayName.IndexOf("proD", StringComparison.OrdinalIgnoreCase) >= 0 _
                                AndAlso Directory.Exists(installLocation) Then installations.Add(installLocation)
                        End Using
                    Next
                End Using
            Catch ex As Exception When TypeOf ex Is IO.IOException OrElse TypeOf ex Is UnauthorizedAccessException OrElse TypeOf ex Is Security.SecurityException
                diagnostics.AppendLine("proD registry scan: " & ex.ToString())
            End Try
        Next

        For Each installation In installations
            For Each executableName In {"HStudio.exe", "CStudio.exe"}
                Dim executable = Path.Combine(installation, executableName)
                If Not File.Exists(executable) Then Continue For
                Dim version = FileVersionInfo.GetVersionInfo(executable).FileVersion & If(executableName.Equals("CStudio.exe", StringComparison.OrdinalIgnoreCase), " Cable proD", " Harness proD")
                ' Assignment rather than Add, so two installs with the same version text keep the
                ' last one found instead of throwing.
                versions(version) = executable
                diagnostics.AppendLine(version & " -> " & executable)
            Next
        Next
    End Sub


    Private Sub RefreshPlatformVariants()
        ' Strips surrounding double quotes from the typed text and maps "ProPanel" to the spaced
        ' form used in the default list, so both spellings end up as one entry.
        Dim installed = CBB_Variant.Text.Trim(""""c)
        If installed = "ProPanel" Then
            installed = "Pro Panel"
        End If
        ' The list starts from fixed variant names and grows with whatever the registry and disk
        ' scans find; case-insensitive, so differently cased finds merge.
        Dim variants As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
            "Electric P8", "Pro Panel", "Fluid", "CPM", "Preplanning"
        }
        Dim discovery As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        Dim diagnostics As New StringBuilder()
        Dim programRoots = {
            Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles),
            Environment.GetFolderPath(Environment.SpecialFolder.ProgramFilesX86)
        }
        For Each root In programRoots
            discovery.Add(Path.Combine(root, "EPLAN"))
        Next
        For Each row In EplanRows
            Dim executable = row.VersionText.Text.Trim()
            ' For each configured EPLAN.exe, the folder three levels above its directory is added
            ' as a search root, e.g. X\A\B\C\EPLAN.exe adds X; shallower paths are skipped.
            If File.Exists(executable) AndAlso Path.GetFileName(executable).Equals("EPLAN.exe", StringComparison.OrdinalIgnoreCase) Then
                Dim installFolder = New DirectoryInfo(Path.GetDirectoryName(executable))
                If installFolder.Parent IsNot Nothing AndAlso installFolder.Parent.Parent IsNot Nothing AndAlso installFolder.Parent.Parent.Parent IsNot Nothing Then
                    discovery.Add(installFolder.Parent.Parent.Parent.FullName)
                End If
            End If
        Next
        For Each view In {RegistryView.Registry64, RegistryView.Registry32}
            Try
                Using localMachine = RegistryKey.OpenBaseKey(RegistryHive.LocalMachine, view),
                      eplanKey = localMachine.OpenSubKey("SOFTWARE\EPLAN\EPLAN W3")
                    If eplanKey Is Nothing Then Continue For
                    For Each versionKeyName As String In eplanKey.GetSubKeyNames()
                        Using versionKey = eplanKey.OpenSubKey(versionKeyName)
                            If versionKey Is Nothing Then Continue For
                            For Each instanceKeyName As String In versionKey.GetSubKeyNames()
                                Using properties = versionKey.OpenSubKey(instanceKeyName & "\InstallInfo\Properties")
                                    ' Only instance keys whose ApplicationType value is the string
                                    ' "10" contribute their ApplicationName; all others are
                                    ' ignored.
                                    If properties Is Nothing OrElse Convert.ToString(properties.GetValue("ApplicationType", String.Empty)) <> "10" Then Continue For
                                    Dim applicationName = Convert.ToString(properties.GetValue("ApplicationName", String.Empty))
                                    If Not String.IsNullOrWhiteSpace(applicationName) Then variants.Add(applicationName)
                                End Using
                            Next
                        End Using
                    Next
                End Using
            Catch ex As Exception When TypeOf ex Is IO.IOException OrElse TypeOf ex Is UnauthorizedAccessException OrElse TypeOf ex Is Security.SecurityException
                diagnostics.AppendLine(ex.ToString())
            End Try
        Next
        For Each root In discovery.ToArray()
            If Not Directory.Exists(root) Then Continue For
            Try
                Dim folders As New List(Of String) From {root}
                ' Scans the root itself plus any direct subfolder that contains a Platform folder.
                folders.AddRange(Directory.GetDirectories(root).Where(Function(folder) Directory.Exists(Path.Combine(folder, "Platform"))))
                For Each folder In folders
                    For Each runtimeFolder In Directory.GetDirectories(folder)
                        For Each configurationFolder In Directory.GetDirectories(runtimeFolder)
                            Dim cfgFolder = Path.Combine(configurationFolder, "Cfg")
                            ' A child folder counts as a variant when one of its own subfolders
                            ' has a Cfg folder with an EPLSET*.XML file; the child's name is used,
                            ' e.g. root\Fluid\X\Cfg\EPLSET1.XML adds "Fluid".
                            If Directory.Exists(cfgFolder) AndAlso Directory.EnumerateFiles(cfgFolder, "EPLSET*.XML").Any() Then variants.Add(Path.GetFileName(runtimeFolder))
                        Next
                    Next
                Next
            Catch ex As Exception When TypeOf ex Is IO.IOException OrElse TypeOf ex Is UnauthorizedAccessException
                diagnostics.AppendLine(ex.ToString())
            End Try
        Next
        ' Re-adding the user's current text keeps a typed or previously chosen variant selectable
        ' even when no scan found it.
        If installed.Length > 0 Then variants.Add(installed)
        CBB_Variant.Items.Clear()
        CBB_Variant.Items.AddRange(variants.OrderBy(Function(name) name, StringComparer.OrdinalIgnoreCase).Cast(Of Object)().ToArray())
        ' The typed value survives the list rebuild; with no text, Electric P8 becomes the default
        ' selection.
        CBB_Variant.Text = If(installed.Length > 0, installed, "Electric P8")
        If diagnostics.Length > 0 Then SetStatus("Some EPLAN variants could not be read; type the installed variant name manually. Details in the debugger output.")
    End Sub
End Class
