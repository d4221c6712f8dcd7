' Turns the settings on the main form into a command line and either starts the chosen executable
' with it or saves it in a .lnk shortcut. A launch or shortcut request finds the version index
' from the first enabled, checked CBX_VERSIONn box, reads the executable path from
' TXT_EPLANVERSIONn, and then calls BuildCommandArgumentsInternal. That method checks the selected
' project rows, reads each option control by name and, for selected projects, writes a generated
' script file that the command runs through ExecuteScript. Building the arguments also sets
' licenseMgrEnabled, which LaunchEplanMode reads afterwards to decide whether to hold Shift, so
' the arguments must be built before that decision. Most options are skipped without error when
' their control is not on the form.
Imports System.Diagnostics
Imports System.IO
Imports System.Text
Imports System.Windows.Forms
Imports System.Threading
Imports WeldeRo.Forms

Namespace Services
''' <summary>
''' Service class for launching and managing EPLAN application
''' </summary>
Public Class EplanService

    ' Startup: P/Invoke for Shift as a global shortcut-consumption guard.
    Private Const VK_SHIFT As Byte = &HA0 ' 160
    ''' <summary>
    ''' The down and up flags are always used as a pair around one launch, and the release sits in a
    ''' Finally block so the key cannot stay pressed.
    ''' </summary>
    Private Const KEYEVENTF_KEYDOWN As UInt32 = &H0
    Private Const KEYEVENTF_KEYUP As UInt32 = &H2
    ''' <summary>
    ''' Declared with Sub, so keybd_event's result is ignored. The call injects a synthetic key
    ''' event into the system input stream, so it reaches whichever window has focus at that moment.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("user32.dll", EntryPoint:="keybd_event", SetLastError:=True)>
    Private Shared Sub keybd_event(bVk As Byte, bScan As Byte, dwFlags As UInt32, dwExtraInfo As IntPtr)
    End Sub

    ' License Manager state; holds Shift down while EPLAN Platform starts.
    Private licenseMgrEnabled As Boolean = False

    ' Stores the auto-registration addon state
    Private autoRegAddonEnabled As String = "False"

    ''' <summary>
    ''' Default follows the "last opened projects" radio buttons. Selection always uses the checked
    ''' project rows, whatever radio is set. Recent always adds /UseLastOpenedProjects:1 for
    ''' EPLAN.exe and is rejected for the Studio executables.
    ''' </summary>
    Private Enum ProjectsModeType
        [Default]
        Selection
        Recent
    End Enum

    ''' <summary>
    ''' Every failure, from a missing version to a failed Process.Start, is caught once at the
    ''' bottom and shown in a single error box that names the log file. Success only queues an
    ''' auto-closing message on another thread, so the caller does not wait for EPLAN.
    ''' </summary>
    Private Sub LaunchEplanMode(form As Form, mode As ProjectsModeType)

        ' The GUID in "N" form (32 hex digits, no hyphens) gives each launch its own log file. The
        ' file is created only at the first write below or by the append in the Catch.
        Dim errorLog = Path.Combine(Path.GetTempPath(), "ZenviNor_StartupLaunch_" & Guid.NewGuid().ToString("N") & ".log")
        Try
            Dim selectedEplanPath As String
            Dim selectedVersion = GetSelectedEplanVersion(form)

            ' With no version ticked, the version may be inferred from the selected projects. As a
            ' side effect that can tick a version checkbox on the form.
            If selectedVersion = 0 Then
                selectedVersion = TryAutoSelectVersionFromSelectedProjects(form)
            End If

            ' Still 0 means neither the user nor the auto-selection found a version. Throwing
            ' sends this to the shared Catch and its error box.
            If selectedVersion = 0 Then
                Throw New InvalidOperationException("Select a licensed EPLAN version in the EPLAN Version section.")
            End If

            ' The path is trimmed text from a textbox. An empty box gives "", for which
            ' File.Exists is False, so it ends in FileNotFoundException.
            selectedEplanPath = GetEplanExePathFromSettings(form, selectedVersion)
            If Not File.Exists(selectedEplanPath) Then
                Throw New FileNotFoundException("The selected EPLAN executable does not exist.", selectedEplanPath)
            End If

            Dim executableName = Path.GetFileName(selectedEplanPath)
            ' The comparison ignores case, so "eplan.EXE" is accepted.
            ' BuildCommandArgumentsInternal checks the same set again for its own callers.
            Dim launchableExecutables = New String() {"EPLAN.exe", "HStudio.exe", "CStudio.exe"}
            If Not launchableExecutables.Contains(executableName, StringComparer.OrdinalIgnoreCase) Then
                Throw New InvalidOperationException("Select EPLAN.exe, HStudio.exe or CStudio.exe, not " & executableName)
            End If

            ' Building the arguments can throw on bad project selections and can write a script
            ' file. It must also run before holdShift, because it is what sets licenseMgrEnabled
            ' from the checkbox.
            Dim cmdArguments = BuildCommandArgumentsInternal(form, mode)
            ' Masks the password before anything reaches the temp log. For example,
            ' /Password:"a\"bc" is logged as /Password:"***". The pattern only matches the exact
            ' /Password:"..." form built further down, skipping its backslash-escaped quotes.
            Dim loggedArguments = Text.RegularExpressions.Regex.Replace(cmdArguments, "/Password:""(?:\\.|[^""\\])*""", "/Password:""***""")
            ' The log holds a round-trip ("o") timestamp, the executable and the masked arguments.
            ' WriteAllText creates the file or overwrites it.
            File.WriteAllText(errorLog, $"{Date.Now:o}{Environment.NewLine}{selectedEplanPath}{Environment.NewLine}{loggedArguments}")

            ' Shift is held during launch only for EPLAN Platform with License Manager enabled.
            Dim holdShift = licenseMgrEnabled AndAlso executableName.Equals("EPLAN.exe", StringComparison.OrdinalIgnoreCase)
            ' The key goes down before Process.Start, so it is already held while the new process
            ' starts up.
            If holdShift Then keybd_event(VK_SHIFT, 0, KEYEVENTF_KEYDOWN, IntPtr.Zero)
            ' The Try/Finally covers only the launch, so the Shift release runs even when
            ' Process.Start throws.
            Try
                ' UseShellExecute False starts the file directly rather than through the shell.
                ' The working directory is the executable's own folder, the same as for shortcuts
                ' made by CreateShortcut.
                Dim startInfo = New ProcessStartInfo With {
                    .FileName = selectedEplanPath,
                    .Arguments = cmdArguments,
                    .WorkingDirectory = Path.GetDirectoryName(selectedEplanPath),
                    .UseShellExecute = False
                }
                ' Process.Start can return Nothing rather than throw, and that case is turned into
                ' an error here. The Using block only releases this Process object; the started
                ' program keeps running.
                Using launchedProcess = Process.Start(startInfo)
                    If launchedProcess Is Nothing Then
                        Throw New InvalidOperationException("Windows did not return a process for " & selectedEplanPath)
                    End If
                End Using
                ' This blocks the calling thread for 3000 ms while Shift stays down, and only when
                ' holdShift is set.
                If holdShift Then Thread.Sleep(3000)
            Finally
                ' The key-up matches the key-down above. Because it runs in Finally, it still
                ' happens when the start throws.
                If holdShift Then keybd_event(VK_SHIFT, 0, KEYEVENTF_KEYUP, IntPtr.Zero)
            End Try

            ' The summary of options is shown only for EPLAN.exe. The two Studio executables get a
            ' short text that includes the raw arguments.
            Dim startupMessage = If(executableName.Equals("EPLAN.exe", StringComparison.OrdinalIgnoreCase),
                BuildSuccessMessage(form),
                $"Harness / Cable proD Studio started.{Environment.NewLine}{cmdArguments}")

            ' The message box runs on its own thread so the caller returns at once. The 30 and the
            ' detail text are passed straight to AutoClosingMessageBox.
            Dim messageThread = New Thread(Sub() AutoClosingMessageBox.ShowAutoClosingMessageBox(startupMessage, 30, selectedEplanPath & Environment.NewLine & cmdArguments))
            ' As a background thread it does not keep the application alive if the main form
            ' closes while the box is open.
            messageThread.IsBackground = True
            ' Windows Forms dialogs need a single-threaded apartment, which must be set before
            ' Start.
            messageThread.SetApartmentState(ApartmentState.STA)
            messageThread.Start()
        Catch ex As Exception
            ' ToString includes the exception type, the message and the stack trace, not just the
            ' message.
            Dim details = ex.ToString()
            Try
                ' AppendAllText creates the log if the failure happened before the first write,
                ' for example when no version was selected.
                File.AppendAllText(errorLog, Environment.NewLine & details)
            Catch logEx As Exception
                ' If even the log cannot be written, that second error is added to the text shown
                ' to the user, so neither error is lost.
                details &= Environment.NewLine & "Could not write diagnostic log: " & logEx.ToString()
            End Try
            ' The box is owned by the form, so it stays in front of it. It also shows the log
            ' path, so the user can find the masked arguments.
            MessageBox.Show(form, details & Environment.NewLine & "Log: " & errorLog, "EPLAN not started", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Embedded resources are looked up under the "StartupSuite." prefix, for example
    ''' "StartupSuite.StartupScript.vb.txt". A missing resource throws instead of returning Nothing,
    ''' and the text is decoded as UTF-8.
    ''' </summary>
    Private Shared Function ReadStartupResource(name As String) As String

        Using stream = GetType(EplanService).Assembly.GetManifestResourceStream("StartupSuite." & name)
            If stream Is Nothing Then Throw New InvalidOperationException("Missing embedded startup resource: " & name)
            Using reader = New StreamReader(stream, Encoding.UTF8)
                Return reader.ReadToEnd()
            End Using
        End Using

    End Function

    ''' <summary>
    ''' Fills the script template: __CONFIG_FILE__ becomes the config file path and
    ''' __PROJECT_FILES__ becomes a comma-separated list of VB literals. The WiFi reader source is
    ''' then appended after a newline. Example: C:\P\A.elk and C:\P\B.elk become "C:\P\A.elk",
    ''' "C:\P\B.elk".
    ''' </summary>
    Private Shared Function BuildProjectOpeningSource(projectPaths As List(Of String)) As String

        ' Project paths are written into the script as VB string literals, so commas and quotes
        ' in project names stay intact.
        Dim script = ReadStartupResource("StartupScript.vb.txt").Replace("__CONFIG_FILE__", VbString(ConfigurationService.GetConfigFilePath()))
        ' An empty list replaces the placeholder with nothing, which is how the WiFi-only script
        ' is produced.
        Return script.Replace("__PROJECT_FILES__", String.Join(", ", projectPaths.Select(Function(project) VbString(project)))) & Environment.NewLine & ReadStartupResource("WifiSsidReader.vb")

    End Function

    ''' <summary>
    ''' Builds a VB string literal by doubling each quote, so ab"c becomes "ab""c". Control
    ''' characters such as a line break are refused, because a VB literal cannot span lines.
    ''' </summary>
    Private Shared Function VbString(value As String) As String

        If value.Any(AddressOf Char.IsControl) Then Throw New ArgumentException("A project path or setting contains control characters.")
        Return """" & value.Replace("""", """""") & """"

    End Function

    ''' <summary>
    ''' Quotes the value without escaping anything, so C:\My Projects becomes "C:\My Projects".
    ''' Values containing a quote or a control character throw rather than split the command line.
    ''' </summary>
    Private Shared Function QuoteArgument(value As String) As String

        If value.IndexOf(""""c) >= 0 OrElse value.Any(AddressOf Char.IsControl) Then
            Throw New ArgumentException("A startup argument contains quotes or control characters: " & value)
        End If
        Return """" & value & """"

    End Function

    ''' <summary>
    ''' Preview returns a fixed "[Preview]" placeholder, so no script file is written just to show
    ''' the command. Otherwise a new script file is written on every call.
    ''' </summary>
    Private Function StartupScriptArgument(projects As List(Of String), preview As Boolean) As String

        If preview Then Return " ExecuteScript /ScriptFile:[Preview]"
        Return " ExecuteScript /ScriptFile:" & QuoteArgument(CreateProjectOpeningScript(projects))

    End Function

    ''' <summary>
    ''' Returns the rows to check before launching. In Selection mode, or in Default mode with the
    ''' "Selected" radio on, these are the checked rows and at least one is required. In every other
    ''' case the list is empty, so Recent and the None/MostRecent radios skip project checks.
    ''' </summary>
    Private Shared Function ProjectsForMode(form As Form, mode As ProjectsModeType) As List(Of MainForm.ProjectRow)

        Dim mainWindow = TryCast(form, MainForm)
        If mainWindow Is Nothing Then Throw New InvalidOperationException("The Startup Suite main form is required.")
        ' Example: Default mode with "Most recent" ticked returns an empty list. Default mode with
        ' "Selected" ticked falls through to the checked-rows rule.
        If mode <> ProjectsModeType.Selection AndAlso Not (mode = ProjectsModeType.Default AndAlso mainWindow.RDB_UseLastOpenedProjects_Selected.Checked) Then Return New List(Of MainForm.ProjectRow)()

        Dim selected = mainWindow.ProjectRows.Where(Function(row) row.Check.Checked).ToList()
        If selected.Count = 0 Then Throw New InvalidOperationException("Select at least one project before launching the selection.")
        Return selected

    End Function

    ''' <summary>
    ''' Each row's Tag holds its path. Rows are checked in order, and each row fails on the first
    ''' rule it breaks: over the license limit (a disabled checkbox or text), unsupported extension,
    ''' mixed product type, then a missing file. An empty list passes.
    ''' </summary>
    Private Shared Sub ValidateProjects(projects As List(Of MainForm.ProjectRow), proD As Boolean)

        For Each row In projects
            ' CStr of a missing Tag gives Nothing, which IsNullOrWhiteSpace rejects below.
            Dim projectPath = CStr(row.Text.Tag)
            If Not row.Check.Enabled OrElse Not row.Text.Enabled Then Throw New InvalidOperationException("A selected project exceeds the license limit.")
            If String.IsNullOrWhiteSpace(projectPath) OrElse Not ProjectService.IsSupportedProject(projectPath) Then Throw New InvalidOperationException("Select a supported live project (.elk, .ell or .hxproj): " & projectPath)
            ' proD is True for the Studio executables. Every row must match it, so one launch
            ' never mixes .elk/.ell files with .hxproj files.
            If ProjectService.IsProDProject(projectPath) <> proD Then Throw New InvalidOperationException("EPLAN Platform and Harness / Cable proD projects must be launched separately. Select EPLAN.exe for .elk/.ell, HStudio.exe for Harness .hxproj or CStudio.exe for Cable .hxproj.")
            If Not File.Exists(projectPath) Then Throw New FileNotFoundException("Selected project does not exist.", projectPath)
        Next

    End Sub

    ''' <summary>
    ''' Picks the single directory scheme for the launch. A row's own PathsScheme wins; otherwise
    ''' the shared textbox applies, but only while its checkbox is ticked. Conflicting schemes
    ''' abort, because one process can take only one /PathsScheme.
    ''' </summary>
    Private Shared Function ResolvePathsScheme(form As Form, projects As List(Of MainForm.ProjectRow)) As String

        Dim schemeCheckbox = TryCast(form.Controls.Find("CBX_PathsScheme", True).FirstOrDefault(), CheckBox)
        Dim schemeTextBox = TryCast(form.Controls.Find("TXT_PathsScheme", True).FirstOrDefault(), TextBox)
        Dim sharedScheme = If(schemeCheckbox IsNot Nothing AndAlso schemeCheckbox.Checked AndAlso schemeTextBox IsNot Nothing, schemeTextBox.Text.Trim(), String.Empty)
        ' Example: row schemes "A" and "" with shared "B" give the distinct set {"A","B"}, so the
        ' launch throws. Two empty rows with an empty shared scheme give {""}, which means no
        ' scheme.
        Dim schemes = projects.Select(Function(row) If(row.PathsScheme.Length > 0, row.PathsScheme, sharedScheme)).Distinct(StringComparer.Ordinal).ToList()
        If schemes.Count > 1 Then
            ' The error lists each project's file name with its effective scheme. "(EPLAN
            ' default)" marks rows that would use no scheme at all.
            Throw New InvalidOperationException("Selected projects require different directory schemes. Launch them separately." & Environment.NewLine & String.Join(Environment.NewLine, projects.Select(Function(row) Path.GetFileName(CStr(row.Text.Tag)) & ": " & If(row.PathsScheme.Length > 0, row.PathsScheme, If(sharedScheme.Length > 0, sharedScheme, "(EPLAN default)")))))
        End If
        ' With no projects the list is empty, so the shared scheme is used on its own.
        Dim pathsScheme = If(schemes.Count = 1, schemes(0), sharedScheme)
        ' The result is not kept. The call only makes a scheme containing quotes or control
        ' characters fail here, before any other arguments are built.
        If pathsScheme.Length > 0 Then QuoteArgument(pathsScheme)

        ' A per-project scheme must not also be passed through Custom Arguments, which would duplicate it.
        Dim customArgumentsTextBox = TryCast(form.Controls.Find("TXT_CustomArgument", True).FirstOrDefault(), TextBox)
        ' This applies only when some row has its own scheme. A shared scheme together with a
        ' PathsScheme custom argument is not checked here.
        If projects.Any(Function(row) row.PathsScheme.Length > 0) AndAlso customArgumentsTextBox IsNot Nothing AndAlso customArgumentsTextBox.Text.IndexOf("PathsScheme", StringComparison.OrdinalIgnoreCase) >= 0 Then Throw New InvalidOperationException("Remove PathsScheme from Custom Arguments when using a per-project directory scheme.")
        Return pathsScheme

    End Function

    ''' <summary>
    ''' Studio executables take a module switch and at most one quoted project path. Checks run in
    ''' order: project validity, no recent-project mode, at most one project, no directory scheme.
    ''' Example: CStudio.exe with C:\P\X.hxproj gives /Cable "C:\P\X.hxproj".
    ''' </summary>
    Private Shared Function BuildProDArguments(form As Form, projects As List(Of MainForm.ProjectRow), mode As ProjectsModeType, executableName As String) As String

        ValidateProjects(projects, True)
        ' "Recent" relies on EPLAN.exe's own project history. Default mode with the "Most recent"
        ' radio means the same thing, so both are refused.
        If mode = ProjectsModeType.Recent OrElse (mode = ProjectsModeType.Default AndAlso CType(form, MainForm).RDB_UseLastOpenedProjects_MostRecent.Checked) Then
            Throw New InvalidOperationException("Start recent uses EPLAN Platform's project history. For Harness / Cable proD, use Start selection with one .hxproj, or select 'No projects' to start the Studio.")
        End If
        If projects.Count > 1 Then Throw New InvalidOperationException("Harness / Cable proD opens one project at a time. Select one .hxproj and launch other projects separately.")
        If projects.Any(Function(row) row.PathsScheme.Length > 0) Then Throw New InvalidOperationException("Platform directory schemes cannot be used for a Harness / Cable proD project.")

        ' proD takes the module switch and at most one quoted project path.
        Dim arguments = If(executableName.Equals("CStudio.exe", StringComparison.OrdinalIgnoreCase), "/Cable", "/Harness")
        ' With no project, for example with the "No projects" radio, the Studio starts with only
        ' /Harness or /Cable.
        If projects.Count = 1 Then arguments &= " " & QuoteArgument(CStr(projects(0).Text.Tag))
        Return arguments

    End Function

    ''' <summary>
    ''' Collects every descendant control depth-first, each parent before its children, by recursing
    ''' into each child's Controls collection.
    ''' </summary>
    Private Function GetAllControls(container As Control) As List(Of Control)

        Dim controls = New List(Of Control)()
        For Each ctrl As Control In container.Controls
            controls.Add(ctrl)
            controls.AddRange(GetAllControls(ctrl))
        Next
        Return controls

    End Function

    ''' <summary>
    ''' Looks at fixed slots 1 to 10 by control name and takes the visible textbox text, not a Tag.
    ''' A slot whose checkbox or textbox is missing is skipped.
    ''' </summary>
    Private Function CollectSelectedProjects(form As Form) As List(Of String)

        Dim projects As New List(Of String)()
        For i = 1 To 10
            Dim projectCheckBox = TryCast(form.Controls.Find($"CBX_Project{i}", True).FirstOrDefault(), CheckBox)
            Dim projectTextBox = TryCast(form.Controls.Find($"TXT_Project{i}", True).FirstOrDefault(), TextBox)
            If projectCheckBox IsNot Nothing AndAlso projectCheckBox.Checked AndAlso projectTextBox IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(projectTextBox.Text) Then
                projects.Add(projectTextBox.Text)
            End If
        Next
        Return projects

    End Function

    ''' <summary>
    ''' Writes the generated script under the user's roaming AppData. The folder is created when
    ''' needed (CreateDirectory does nothing if it exists). A new GUID in every file name means
    ''' earlier scripts are never overwritten, and the full path is returned for /ScriptFile.
    ''' </summary>
    Private Function CreateProjectOpeningScript(projectPaths As List(Of String)) As String

        Dim scriptDirectory = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "ZenviNor", "StartupSuite", "Scripts")
        Directory.CreateDirectory(scriptDirectory)
        Dim scriptPath = Path.Combine(scriptDirectory, $"ZenviNor_OpenProjects_{Guid.NewGuid()}.vb")
        File.WriteAllText(scriptPath, BuildProjectOpeningSource(projectPaths), Encoding.UTF8)
        Return scriptPath

    End Function

    ''' <summary>
    ''' Default mode without preview. CreateShortcut uses it, so shortcuts get a real script path
    ''' instead of the preview placeholder.
    ''' </summary>
    Private Function BuildCommandArguments(form As Form) As String

        Return BuildCommandArgumentsInternal(form, ProjectsModeType.Default)

    End Function

    ''' <summary>
    ''' Public wrappers for the form, one per mode. They return the argument string without starting
    ''' anything.
    ''' </summary>
    Public Function BuildCommandArgumentsSelection(form As Form) As String

        Return BuildCommandArgumentsInternal(form, ProjectsModeType.Selection)

    End Function

    Public Function BuildCommandArgumentsRecent(form As Form) As String

        Return BuildCommandArgumentsInternal(form, ProjectsModeType.Recent)

    End Function

    Public Function BuildCommandArgumentsDefault(form As Form) As String

        Return BuildCommandArgumentsInternal(form, ProjectsModeType.Default)

    End Function

    ''' <summary>
    ''' Default mode in preview. Selected projects still get full validation, but no script file is
    ''' written; "[Preview]" stands in for its path.
    ''' </summary>
    Public Function BuildCommandArgumentsPreview(form As Form) As String

        Return BuildCommandArgumentsInternal(form, ProjectsModeType.Default, True)

    End Function

    ''' <summary>
    ''' Order matters. Projects and executable are resolved first, and the Studio executables return
    ''' early, so for them no other option, licenseMgrEnabled or TXT_LiveCommand is touched. For
    ''' EPLAN.exe the switches are appended in a fixed sequence, then the project-mode arguments,
    ''' the forced /NoRemoting and the user configuration. The result is also shown in
    ''' TXT_LiveCommand.
    ''' </summary>
    Private Function BuildCommandArgumentsInternal(form As Form, mode As ProjectsModeType, Optional previewMode As Boolean = False) As String

        Dim commandArgs As String = ""
        Dim projects = ProjectsForMode(form, mode)
        ' With no version ticked the index is 0, and the TXT_EPLANVERSION0 lookup normally gives
        ' "". The empty name then passes the check below and is built as an EPLAN.exe command.
        Dim selectedEplanPath = GetEplanExePathFromSettings(form, GetSelectedEplanVersion(form))
        Dim executableName = Path.GetFileName(selectedEplanPath)
        If executableName.Equals("HStudio.exe", StringComparison.OrdinalIgnoreCase) OrElse executableName.Equals("CStudio.exe", StringComparison.OrdinalIgnoreCase) Then
            Return BuildProDArguments(form, projects, mode, executableName)
        End If
        ' An empty name is allowed so that previews work before a version is chosen. Any other
        ' unknown executable is refused.
        If executableName.Length > 0 AndAlso Not executableName.Equals("EPLAN.exe", StringComparison.OrdinalIgnoreCase) Then
            Throw New InvalidOperationException("Select EPLAN.exe, HStudio.exe or CStudio.exe, not " & executableName)
        End If
        ValidateProjects(projects, False)
        ' Validation comes before the scheme, so a scheme conflict is reported only for projects
        ' that are otherwise valid.
        Dim pathsScheme = ResolvePathsScheme(form, projects)

        ' Handle variant selection
        Dim variantCombobox = TryCast(form.Controls.Find("CBB_Variant", True).FirstOrDefault(), ComboBox)
        If variantCombobox IsNot Nothing Then
            ' Trims spaces and then surrounding quotes, so  "Var A"  becomes Var A and is added as
            ' /Variant:"Var A". "(Default)" is matched case-sensitively and adds nothing.
            Dim selectedVariant As String = variantCombobox.Text.Trim().Trim(""""c)
            If Not String.IsNullOrEmpty(selectedVariant) AndAlso Not selectedVariant.Equals("(Default)") Then
                commandArgs &= $" /Variant:{QuoteArgument(selectedVariant)}"
            End If
        End If

        ' Handle language selection
        Dim checkBoxLanguage = TryCast(form.Controls.Find("CBX_Language", True).FirstOrDefault(), CheckBox)
        Dim comboboxLanguage = TryCast(form.Controls.Find("CBB_Language", True).FirstOrDefault(), ComboBox)
        If checkBoxLanguage IsNot Nothing AndAlso checkBoxLanguage.Checked AndAlso comboboxLanguage IsNot Nothing AndAlso
           comboboxLanguage.SelectedItem IsNot Nothing AndAlso Not comboboxLanguage.SelectedItem.ToString().Equals("(Default)") Then
            ' The code is the last space-separated word of the item. The Frame block below uses
            ' the text before ": " instead.
            Dim languageCode = ExtractLanguageCode(comboboxLanguage.SelectedItem.ToString())
            If Not String.IsNullOrEmpty(languageCode) Then
                commandArgs &= $" /Language:{languageCode}"
            End If
        End If

        ' Handle frame selection
        Dim checkBoxFrame = TryCast(form.Controls.Find("CBX_Frame", True).FirstOrDefault(), CheckBox)
        Dim comboboxFrame = TryCast(form.Controls.Find("CBB_Frame", True).FirstOrDefault(), ComboBox)
        If checkBoxFrame IsNot Nothing AndAlso checkBoxFrame.Checked AndAlso comboboxFrame IsNot Nothing AndAlso
           comboboxFrame.SelectedItem IsNot Nothing AndAlso Not comboboxFrame.SelectedItem.ToString().Equals("(Default)") Then
            Dim frameCode = ExtractFrameCode(comboboxFrame.SelectedItem.ToString())
            If Not String.IsNullOrEmpty(frameCode) Then
                commandArgs &= $" /Frame:{frameCode}"
            End If
        End If

        ' Each switch is added only when its named checkbox exists and is checked, and the order
        ' of these lines is the order on the command line. If both the maximized and minimized
        ' boxes are ticked, both /Frame values are added, after any /Frame from the combobox.
        commandArgs &= AppendCheckboxArgument(form, "CBX_NoSplash", " /NoSplash")
        commandArgs &= AppendCheckboxArgument(form, "CBX_Quiet", " /Quiet")
        commandArgs &= AppendCheckboxArgument(form, "CBX_Maximized", " /Frame:3")
        commandArgs &= AppendCheckboxArgument(form, "CBX_Minimized", " /Frame:2")
        commandArgs &= AppendCheckboxArgument(form, "CBX_Auto", " /Auto")
        commandArgs &= AppendCheckboxArgument(form, "CBX_NoRemoting", " /NoRemoting")
        commandArgs &= AppendCheckboxArgument(form, "CBX_NoLicenseDialog", " /NoLicenseDialog")
        commandArgs &= AppendCheckboxArgument(form, "CBX_NoUserRightsDialog", " /NoUserRightsDialog")
        commandArgs &= AppendCheckboxArgument(form, "CBX_AttachDebugger", " /AttachDebugger")
        commandArgs &= AppendCheckboxArgument(form, "CBX_RestartOnCrash", " /RestartOnCrash")
        commandArgs &= AppendCheckboxArgument(form, "CBX_PartsManagement", " XPartsManagementStart")
        commandArgs &= AppendCheckboxArgument(form, "CBX_ProjectManagement", " XPrjManagementMainDialogShowModal")

        ' QuoteArgument already accepted this scheme in ResolvePathsScheme, so this call does not
        ' throw here.
        If pathsScheme.Length > 0 Then commandArgs &= $" /PathsScheme:{QuoteArgument(pathsScheme)}"

        ' Handle password dialog / auto with password
        Dim checkBoxPassword = TryCast(form.Controls.Find("CBX_Password", True).FirstOrDefault(), CheckBox)
        Dim textBoxPassword = TryCast(form.Controls.Find("TXT_Password", True).FirstOrDefault(), TextBox)
        ' The null-conditional gives Nothing when the checkbox is not on the form.
        Dim cbxPwChecked As Boolean? = checkBoxPassword?.Checked
        If Not cbxPwChecked.HasValue OrElse cbxPwChecked.Value Then
            ' The HasValue test means a missing checkbox adds nothing, even though the outer test
            ' lets that case through. The net rule is: the checkbox exists, is ticked, and the
            ' text is not empty.
            If Not String.IsNullOrEmpty(textBoxPassword?.Text) AndAlso cbxPwChecked.HasValue Then
                ' Keep this exact /Password:"..." shape, since the log mask in LaunchEplanMode
                ' matches only this form. Quotes inside are escaped as \" and the backslashes
                ' before them (or before the closing quote) doubled, so the argument stays whole.
                Dim escapedPassword = Text.RegularExpressions.Regex.Replace(Text.RegularExpressions.Regex.Replace(textBoxPassword.Text, "(\\*)""", "$1$1\"""), "(\\+)$", "$1$1")
                ' Example: the text a"b\ becomes /Password:"a\"b\\". The quote gets a backslash
                ' and the trailing backslash is doubled.
                commandArgs &= $" /Password:""{escapedPassword}"""
            End If
        End If

        ' Handle specific license selection
        Dim checkboxSpecificLicence = TryCast(form.Controls.Find("CBX_UseSpecificLicence", True).FirstOrDefault(), CheckBox)
        Dim textboxLicencePath = TryCast(form.Controls.Find("TXT_LicencePath", True).FirstOrDefault(), TextBox)
        Dim cbxSlChecked As Boolean? = checkboxSpecificLicence?.Checked
        If Not cbxSlChecked.HasValue OrElse cbxSlChecked.Value Then
            If Not String.IsNullOrEmpty(textboxLicencePath?.Text) AndAlso cbxSlChecked.HasValue Then
                ' The same presence rule as the password. The path text goes between the quotes as
                ' typed, without the quote check used for the other arguments.
                commandArgs &= $" /License:""{textboxLicencePath.Text}"""
            End If
        End If

        ' Handle return license file path
        Dim checkboxReturnLicense = TryCast(form.Controls.Find("CBX_ReturnLicense", True).FirstOrDefault(), CheckBox)
        Dim textboxReturnLicensePath = TryCast(form.Controls.Find("TXT_ReturnLicensePath", True).FirstOrDefault(), TextBox)
        Dim cbxRlChecked As Boolean? = checkboxReturnLicense?.Checked
        If Not cbxRlChecked.HasValue OrElse cbxRlChecked.Value Then
            If Not String.IsNullOrEmpty(textboxReturnLicensePath?.Text) AndAlso cbxRlChecked.HasValue Then
                commandArgs &= $" /ReturnLicense:""{textboxReturnLicensePath.Text}"""
            End If
        End If

        ' Handle request offline license file path
        Dim checkboxRequestOfflineLicense = TryCast(form.Controls.Find("CBX_RequestOfflineLicense", True).FirstOrDefault(), CheckBox)
        Dim textboxRequestOfflineLicensePath = TryCast(form.Controls.Find("TXT_RequestOfflineLicensePath", True).FirstOrDefault(), TextBox)
        Dim cbxRolChecked As Boolean? = checkboxRequestOfflineLicense?.Checked
        If Not cbxRolChecked.HasValue OrElse cbxRolChecked.Value Then
            If Not String.IsNullOrEmpty(textboxRequestOfflineLicensePath?.Text) AndAlso cbxRolChecked.HasValue Then
                commandArgs &= $" /RequestOfflineLicense:""{textboxRequestOfflineLicensePath.Text}"""
            End If
        End If

        ' Handle offline license file path
        Dim checkboxOfflineLicense = TryCast(form.Controls.Find("CBX_OfflineLicense", True).FirstOrDefault(), CheckBox)
        Dim textboxOfflineLicensePath = TryCast(form.Controls.Find("TXT_OfflineLicensePath", True).FirstOrDefault(), TextBox)
        Dim cbxOllChecked As Boolean? = checkboxOfflineLicense?.Checked
        If Not cbxOllChecked.HasValue OrElse cbxOllChecked.Value Then
            If Not String.IsNullOrEmpty(textboxOfflineLicensePath?.Text) AndAlso cbxOllChecked.HasValue Then
                commandArgs &= $" /OfflineLicense:""{textboxOfflineLicensePath.Text}"""
            End If
        End If

        ' License Manager checkbox: no direct argument, store state for keyboard shortcut simulation
        Dim checkboxLicenceMGR = TryCast(form.Controls.Find("CBX_LicenceMGR", True).FirstOrDefault(), CheckBox)
        ' No switch is added. LaunchEplanMode reads this field after the build to decide whether
        ' Shift is held. Previews and shortcut builds update it as well.
        licenseMgrEnabled = checkboxLicenceMGR?.Checked

        ' Handle custom arguments text box
        Dim customArgsControl = TryCast(form.Controls.Find("TXT_CustomArgument", True).FirstOrDefault(), TextBox)
        If Not String.IsNullOrEmpty(customArgsControl?.Text) Then
            ' The text is added after a slash, so Foo:1 becomes " /Foo:1".
            commandArgs &= $" /{customArgsControl.Text}"
        End If

        ' Auto-registration addon: store the checkbox state
        Dim cbxRegAddon = TryCast(form.Controls.Find("CBX_autoRegAddon", True).FirstOrDefault(), CheckBox)
        ' A missing checkbox makes the null-conditional Nothing, which If treats as False. The
        ' state is stored as lowercase "true" or "false" text.
        If cbxRegAddon?.Checked Then
            autoRegAddonEnabled = "true"
        Else
            autoRegAddonEnabled = "false"
        End If

        ' Handle BatchServer checkbox and textbox
        Dim checkboxBatchServer = TryCast(form.Controls.Find("CBX_BatchServer", True).FirstOrDefault(), CheckBox)
        Dim textboxBatchServer = TryCast(form.Controls.Find("TXT_BatchServer", True).FirstOrDefault(), TextBox)
        Dim cbxBsChecked As Boolean? = checkboxBatchServer?.Checked
        If Not cbxBsChecked.HasValue OrElse cbxBsChecked.Value Then
            If Not String.IsNullOrEmpty(textboxBatchServer?.Text) AndAlso cbxBsChecked.HasValue Then
                commandArgs &= $" /BatchServer:""{textboxBatchServer.Text}"""
            End If
        End If

        ' Handle Web Service checkbox and textbox
        Dim checkboxWebService = TryCast(form.Controls.Find("CBX_webService", True).FirstOrDefault(), CheckBox)
        Dim textboxWebService = TryCast(form.Controls.Find("TXT_webService", True).FirstOrDefault(), TextBox)
        Dim cbxWsChecked As Boolean? = checkboxWebService?.Checked
        If Not cbxWsChecked.HasValue OrElse cbxWsChecked.Value Then
            If Not String.IsNullOrEmpty(textboxWebService?.Text) AndAlso cbxWsChecked.HasValue Then
                commandArgs &= $" /webService:""{textboxWebService.Text}"""
            End If
        End If

        ' Handle projects mode
        Select Case mode
            ' Selection uses the checked rows whatever radio is set.
            Case ProjectsModeType.Selection
                commandArgs &= AppendProjectsModeArgumentsSelection(form, previewMode)
            Case ProjectsModeType.Recent
                ' Recent adds EPLAN's own recent-projects switch without looking at the radio
                ' buttons.
                commandArgs &= " /UseLastOpenedProjects:1"
            Case Else
                ' Default, and any other value, follows the radio buttons.
                commandArgs &= AppendProjectsModeArguments(form, previewMode)
        End Select

        ' Without projects, WiFi workspaces still need the startup script.
        Dim mainWindow = TryCast(form, MainForm)
        ' When projects were chosen, their script also carries the WiFi reader. Only a launch with
        ' no projects needs this separate, empty-list script so the workspaces are still handled.
        If projects.Count = 0 AndAlso mainWindow IsNot Nothing AndAlso mainWindow.WifiWorkspaces.Count > 0 Then commandArgs &= StartupScriptArgument(New List(Of String)(), previewMode)

        ' A directory scheme or WiFi workspaces require /NoRemoting.
        If (pathsScheme.Length > 0 OrElse (mainWindow IsNot Nothing AndAlso mainWindow.WifiWorkspaces.Count > 0)) AndAlso commandArgs.IndexOf("/NoRemoting", StringComparison.OrdinalIgnoreCase) < 0 Then commandArgs &= " /NoRemoting"

        ' Handle user configuration
        commandArgs &= AppendUserConfigurationArguments(form)

        ' Update TXT_LiveCommand before returning
        Dim liveCommandBox = TryCast(form.Controls.Find("TXT_LiveCommand", True).FirstOrDefault(), TextBox)
        ' The box shows only the arguments, not the executable path. In preview it shows
        ' "[Preview]" where the script path would be.
        If liveCommandBox IsNot Nothing Then
            liveCommandBox.Text = commandArgs
        End If

        ' A Selected-mode result ends like ' /UseLastOpenedProjects:0 ExecuteScript
        ' /ScriptFile:"<path>"', followed by any forced /NoRemoting and the user-configuration
        ' switches.
        Return commandArgs

    End Function

    ''' <summary>
    ''' Returns "" for a missing or unticked checkbox. Otherwise it returns the argument with one
    ''' more leading space, so callers can concatenate results directly.
    ''' </summary>
    Private Function AppendCheckboxArgument(form As Form, controlName As String, argument As String) As String

        Dim argumentCheckBox = TryCast(form.Controls.Find(controlName, True).FirstOrDefault(), CheckBox)
        If argumentCheckBox Is Nothing OrElse Not argumentCheckBox.Checked Then Return ""

        Return $" {argument}"

    End Function

    ''' <summary>
    ''' Radios are checked in priority order None, MostRecent, Selected; when none is checked
    ''' nothing is added. A non-MainForm form also yields "" because the project rows come from
    ''' MainForm.
    ''' </summary>
    Private Function AppendProjectsModeArguments(form As Form, Optional previewMode As Boolean = False) As String

        Dim mainWindow = TryCast(form, MainForm)
        If mainWindow Is Nothing Then Return ""

        Dim noProjects = TryCast(form.Controls.Find("RDB_UseLastOpenedProjects_None", True).FirstOrDefault(), RadioButton)
        Dim mostRecent = TryCast(form.Controls.Find("RDB_UseLastOpenedProjects_MostRecent", True).FirstOrDefault(), RadioButton)
        Dim selected = TryCast(form.Controls.Find("RDB_UseLastOpenedProjects_Selected", True).FirstOrDefault(), RadioButton)

        ' "0" makes EPLAN start without its recent projects. The generated script then opens the
        ' chosen ones, which is why Selected uses "0" as well.
        If noProjects IsNot Nothing AndAlso noProjects.Checked Then
            Return " /UseLastOpenedProjects:0"
        ElseIf mostRecent IsNot Nothing AndAlso mostRecent.Checked Then
            Return " /UseLastOpenedProjects:1"
        ElseIf selected IsNot Nothing AndAlso selected.Checked Then
            Dim projectPaths As New List(Of String)()
            For Each row In mainWindow.ProjectRows
                ' Rows without a Tag are skipped, but ValidateProjects has already rejected such
                ' rows for the launch paths above.
                If row.Check.Checked AndAlso row.Text.Tag IsNot Nothing Then
                    projectPaths.Add(row.Text.Tag.ToString())
                End If
            Next
            If projectPaths.Count = 0 Then Throw New InvalidOperationException("Please select at least one project.")
            ' Preview returns before CreateProjectOpeningScript, so no file is written.
            If previewMode Then Return " /UseLastOpenedProjects:0 ExecuteScript /ScriptFile:[Preview]"
            Dim scriptPath = CreateProjectOpeningScript(projectPaths)
            ' The script path is wrapped in plain quotes here rather than by QuoteArgument. The
            ' file name is built from a GUID inside AppData.
            Return $" /UseLastOpenedProjects:0 ExecuteScript /ScriptFile:""{scriptPath}"""
        End If

        Return ""

    End Function

    ''' <summary>
    ''' Same output as the Selected branch above, but it ignores the radio buttons.
    ''' </summary>
    Private Function AppendProjectsModeArgumentsSelection(form As Form, previewMode As Boolean) As String

        Dim mainWindow = TryCast(form, MainForm)
        If mainWindow Is Nothing Then Return ""

        Dim projectPaths As New List(Of String)()
        For Each row In mainWindow.ProjectRows
            If row.Check.Checked AndAlso row.Text.Tag IsNot Nothing Then
                projectPaths.Add(row.Text.Tag.ToString())
            End If
        Next
        If projectPaths.Count = 0 Then Throw New InvalidOperationException("Please select at least one project.")
        If previewMode Then Return " /UseLastOpenedProjects:0 ExecuteScript /ScriptFile:[Preview]"
        Dim scriptPath = CreateProjectOpeningScript(projectPaths)
        Return $" /UseLastOpenedProjects:0 ExecuteScript /ScriptFile:""{scriptPath}"""

    End Function

    ''' <summary>
    ''' These switches use "=" rather than ":". Each needs its checkbox ticked and a selected item
    ''' other than "(Default)". Example: Station "S1" adds " /Station=S1".
    ''' </summary>
    Private Function AppendUserConfigurationArguments(form As Form) As String

        Dim arguments As String = ""
        Dim checkBoxCompany = TryCast(form.Controls.Find("CBX_Company", True).FirstOrDefault(), CheckBox)
        Dim comboboxCompany = TryCast(form.Controls.Find("CBB_Company", True).FirstOrDefault(), ComboBox)
        If checkBoxCompany IsNot Nothing AndAlso checkBoxCompany.Checked AndAlso comboboxCompany IsNot Nothing AndAlso
           comboboxCompany.SelectedItem IsNot Nothing AndAlso Not comboboxCompany.SelectedItem.ToString().Equals("(Default)") Then
            ' The interpolation calls ToString on SelectedItem, which gives the displayed text for
            ' string items.
            arguments &= $" /Company={comboboxCompany.SelectedItem}"
        End If

        Dim checkBoxStation = TryCast(form.Controls.Find("CBX_Station", True).FirstOrDefault(), CheckBox)
        Dim comboboxStation = TryCast(form.Controls.Find("CBB_Station", True).FirstOrDefault(), ComboBox)
        If checkBoxStation IsNot Nothing AndAlso checkBoxStation.Checked AndAlso comboboxStation IsNot Nothing AndAlso
           comboboxStation.SelectedItem IsNot Nothing AndAlso Not comboboxStation.SelectedItem.ToString().Equals("(Default)") Then
            arguments &= $" /Station={comboboxStation.SelectedItem}"
        End If

        Dim checkBoxUser = TryCast(form.Controls.Find("CBX_User", True).FirstOrDefault(), CheckBox)
        Dim comboboxUser = TryCast(form.Controls.Find("CBB_User", True).FirstOrDefault(), ComboBox)
        If checkBoxUser IsNot Nothing AndAlso checkBoxUser.Checked AndAlso comboboxUser IsNot Nothing AndAlso
           comboboxUser.SelectedItem IsNot Nothing AndAlso Not comboboxUser.SelectedItem.ToString().Equals("(Default)") Then
            arguments &= $" /User={comboboxUser.SelectedItem}"
        End If

        Return arguments

    End Function

    Public Sub LaunchEplan(form As Form)

        ' Public entry points. Each passes its mode into the shared launch routine.
        LaunchEplanMode(form, ProjectsModeType.Default)

    End Sub

    Public Sub LaunchEplanSelection(form As Form)

        LaunchEplanMode(form, ProjectsModeType.Selection)

    End Sub

    Public Sub LaunchEplanRecent(form As Form)

        LaunchEplanMode(form, ProjectsModeType.Recent)

    End Sub

    ''' <summary>
    ''' Builds the summary shown after an EPLAN.exe launch, in fixed sections. Each helper returns
    ''' "" when its control is missing or not applicable, so missing options leave no line.
    ''' </summary>
    Private Function BuildSuccessMessage(form As Form) As String

        Return $"EPLAN launched successfully!{Environment.NewLine}{Environment.NewLine}Selected Options:" &
               $"{Environment.NewLine}━━━ Window Display ━━━" &
               AppendCheckboxStatus(form, "CBX_NoSplash", "NoSplash") &
               AppendCheckboxStatus(form, "CBX_Quiet", "Quiet Mode") &
               AppendCheckboxStatus(form, "CBX_Maximized", "Maximized Mode") &
               AppendCheckboxStatus(form, "CBX_Minimized", "Minimized Mode") &
               $"{Environment.NewLine}{Environment.NewLine}━━━ Project Management ━━━" &
               AppendCheckboxStatus(form, "CBX_PartsManagement", "Parts Management") &
               AppendCheckboxStatus(form, "CBX_ProjectManagement", "Project Management") &
               $"{Environment.NewLine}{Environment.NewLine}━━━ Configuration ━━━" &
               AppendCheckboxWithTextboxStatus(form, "CBX_UseSpecificLicence", "TXT_LicencePath", "Specific Licence") &
               AppendCheckboxStatus(form, "CBX_LicenceMGR", "License Manager") &
               AppendComboboxStatus(form, "CBB_Language", "Language") &
               AppendTextboxStatus(form, "TXT_PathsScheme", "PathsScheme") &
               AppendTextboxStatus(form, "TXT_CustomArgument", "Custom Argument") &
               $"{Environment.NewLine}{Environment.NewLine}━━━ User Configuration ━━━" &
               AppendConditionalComboboxStatus(form, "CBX_Company", "CBB_Company", "Company") &
               AppendConditionalComboboxStatus(form, "CBX_Station", "CBB_Station", "Station") &
               AppendConditionalComboboxStatus(form, "CBX_User", "CBB_User", "User") &
               $"{Environment.NewLine}{Environment.NewLine}━━━ Projects Mode ━━━" &
               $"{Environment.NewLine}• {GetProjectsMode(form)}"

    End Function

    ''' <summary>
    ''' Shows ticked or unticked, unlike the argument builder, which only looks at ticked boxes.
    ''' </summary>
    Private Function AppendCheckboxStatus(form As Form, controlName As String, displayName As String) As String

        Dim statusCheckBox = TryCast(form.Controls.Find(controlName, True).FirstOrDefault(), CheckBox)
        If statusCheckBox IsNot Nothing Then
            Dim status = If(statusCheckBox.Checked, "✓ Enabled", "✗ Disabled")
            Return $"{Environment.NewLine}• {displayName}: {status}"
        End If
        Return ""

    End Function

    ''' <summary>
    ''' Shows the textbox value only while its checkbox is ticked and the text is not blank.
    ''' </summary>
    Private Function AppendCheckboxWithTextboxStatus(form As Form, checkboxName As String, textboxName As String, displayName As String) As String

        Dim statusCheckBox = TryCast(form.Controls.Find(checkboxName, True).FirstOrDefault(), CheckBox)
        If statusCheckBox IsNot Nothing AndAlso statusCheckBox.Checked Then
            Dim statusTextBox = TryCast(form.Controls.Find(textboxName, True).FirstOrDefault(), TextBox)
            If statusTextBox IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(statusTextBox.Text) Then
                Return $"{Environment.NewLine}• {displayName}: {statusTextBox.Text}"
            End If
        End If
        Return ""

    End Function

    Private Function AppendConditionalComboboxStatus(form As Form, checkboxName As String, comboboxName As String, displayName As String) As String

        Dim statusCheckBox = TryCast(form.Controls.Find(checkboxName, True).FirstOrDefault(), CheckBox)
        If statusCheckBox IsNot Nothing AndAlso statusCheckBox.Checked Then
            Dim statusComboBox = TryCast(form.Controls.Find(comboboxName, True).FirstOrDefault(), ComboBox)
            If statusComboBox IsNot Nothing AndAlso statusComboBox.SelectedItem IsNot Nothing Then
                Return $"{Environment.NewLine}• {displayName}: {statusComboBox.SelectedItem}"
            End If
        End If
        Return ""

    End Function

    ''' <summary>
    ''' Shows the selected item even when the companion checkbox is off or the item is "(Default)",
    ''' so it can list a language that was not passed.
    ''' </summary>
    Private Function AppendComboboxStatus(form As Form, controlName As String, displayName As String) As String

        Dim statusComboBox = TryCast(form.Controls.Find(controlName, True).FirstOrDefault(), ComboBox)
        If statusComboBox IsNot Nothing AndAlso statusComboBox.SelectedItem IsNot Nothing Then
            Return $"{Environment.NewLine}• {displayName}: {statusComboBox.SelectedItem}"
        End If
        Return ""

    End Function

    Private Function AppendTextboxStatus(form As Form, controlName As String, displayName As String) As String

        Dim statusTextBox = TryCast(form.Controls.Find(controlName, True).FirstOrDefault(), TextBox)
        If statusTextBox IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(statusTextBox.Text) Then
            Return $"{Environment.NewLine}• {displayName}: {statusTextBox.Text}"
        End If
        Return ""

    End Function

    ''' <summary>
    ''' Uses the same radio priority as AppendProjectsModeArguments. A missing radio gives Nothing,
    ''' which If treats as False.
    ''' </summary>
    Private Function GetProjectsMode(form As Form) As String

        Dim noProjects = TryCast(form.Controls.Find("RDB_UseLastOpenedProjects_None", True).FirstOrDefault(), RadioButton)
        Dim mostRecent = TryCast(form.Controls.Find("RDB_UseLastOpenedProjects_MostRecent", True).FirstOrDefault(), RadioButton)
        Dim selected = TryCast(form.Controls.Find("RDB_UseLastOpenedProjects_Selected", True).FirstOrDefault(), RadioButton)

        If noProjects?.Checked Then
            Return "No projects are opened"
        ElseIf mostRecent?.Checked Then
            Return "Most recently used projects are opened"
        ElseIf selected?.Checked Then
            Return "Selected projects: start EPLAN clean, then run VB script"
        Else
            Return "Unknown"
        End If

    End Function

    ''' <summary>
    ''' Takes the last space-separated word when there are several. Example: "English en_US" gives
    ''' en_US, and a single word is returned as it is.
    ''' </summary>
    Private Function ExtractLanguageCode(fullLanguageString As String) As String

        If String.IsNullOrEmpty(fullLanguageString) Then Return ""
        Dim parts As String() = fullLanguageString.Trim().Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
        Return If(parts.Length > 1, parts(parts.Length - 1), parts(0))

    End Function

    ''' <summary>
    ''' Takes the text before the first ": ". Example: "1: First" gives "1". Without that separator
    ''' the whole trimmed string is returned.
    ''' </summary>
    Private Function ExtractFrameCode(fullFrameString As String) As String

        If String.IsNullOrEmpty(fullFrameString) Then Return ""
        Dim parts As String() = fullFrameString.Trim().Split(New String() {": "}, StringSplitOptions.RemoveEmptyEntries)
        Return parts(0).Trim()

    End Function

#Region "Helper Functions"

    ''' <summary>
    ''' Only in "Selected" mode: all checked slots 1 to 10 must carry a version label with the same
    ''' text before the first dot. The first CBX_VERSIONn whose text starts with that part is then
    ''' ticked and its index returned. Example: labels 2024.0.3 and 2024.1, with CBX_VERSION3
    ''' reading 2024.2, returns 3. Any problem shows a warning and returns 0.
    ''' </summary>
    Private Function TryAutoSelectVersionFromSelectedProjects(form As Form) As Integer

        Dim selectedSelectionRadioButton = TryCast(form.Controls.Find("RDB_UseLastOpenedProjects_Selected", True).FirstOrDefault(), RadioButton)
        If selectedSelectionRadioButton Is Nothing OrElse Not selectedSelectionRadioButton.Checked Then Return 0

        Dim projectVersions As New Dictionary(Of Integer, String)

        ' Collect all selected projects and their versions
        Dim majorVersions As New List(Of String)
        For i = 1 To 10
            Dim projectCheckBox = TryCast(form.Controls.Find($"CBX_Project{i}", True).FirstOrDefault(), CheckBox)
            If projectCheckBox IsNot Nothing AndAlso projectCheckBox.Checked Then
                Dim versionLabel = TryCast(form.Controls.Find($"LBL_Project{i}_Version", True).FirstOrDefault(), Label)
                If versionLabel Is Nothing OrElse String.IsNullOrWhiteSpace(versionLabel.Text) Then
                    MessageBox.Show($"Project {i} is selected but has no version information.{Environment.NewLine}Please ensure the project path is valid.", "Missing Project Version", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return 0
                End If
                Dim version = versionLabel.Text
                ' The key is the loop index, so Add never sees a duplicate key.
                projectVersions.Add(i, version)

                ' Extract major version (first number before the dot)
                Dim versionParts = version.Split("."c)
                If versionParts.Length > 0 Then
                    majorVersions.Add(versionParts(0))
                End If
            End If
        Next

        ' No checked slots means there is nothing to infer.
        If projectVersions.Count = 0 Then Return 0
        If majorVersions.Count = 0 Then Return 0

        ' Check if all major versions match
        Dim firstMajorVersion As String = majorVersions(0)
        ' Only the part before the first dot is compared, so 2024.0 and 2024.9 count as the same
        ' version.
        If majorVersions.Any(Function(v) v <> firstMajorVersion) Then
            ' Versions are different - show details of each project
            Dim message As New System.Text.StringBuilder()
            message.AppendLine("Selected projects have different EPLAN versions:")
            message.AppendLine()
            For Each kvp In projectVersions
                message.AppendLine($"  Project {kvp.Key}: {kvp.Value}")
            Next
            message.AppendLine()
            message.AppendLine("Please select projects with the same EPLAN version, or manually select an EPLAN version.")
            MessageBox.Show(message.ToString(), "Incompatible Project Versions", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return 0
        End If

        ' Find and check matching version checkbox
        For versionCheck = 1 To 10
            ' Find is not cast here, so any control with that name has its text read. Only a
            ' CheckBox can be ticked and returned.
            Dim versionCheckbox = form.Controls.Find($"CBX_VERSION{versionCheck}", True).FirstOrDefault()

            If versionCheckbox IsNot Nothing _
                AndAlso Not String.IsNullOrWhiteSpace(versionCheckbox.Text) Then

                ' Parse version text - version checkbox contains full version like "2025.3"
                Dim versionParts = versionCheckbox.Text.Split("."c)

                If versionParts.Length > 0 AndAlso versionParts(0) = firstMajorVersion Then
                    Dim matchingCheckBox = TryCast(versionCheckbox, CheckBox)
                    If matchingCheckBox IsNot Nothing Then
                        matchingCheckBox.Checked = True
                        Return versionCheck
                    End If
                End If
            End If

        Next

        Return 0

    End Function

    ''' <summary>
    ''' Scans slots 1 to 10 in order, so the lowest enabled and checked slot wins. Disabled boxes
    ''' are skipped even when checked, and 0 means none.
    ''' </summary>
    Private Function GetSelectedEplanVersion(form As Form) As Integer

        For i = 1 To 10
            Dim versionCheckbox = TryCast(form.Controls.Find($"CBX_VERSION{i}", True).FirstOrDefault(), CheckBox)
            If versionCheckbox IsNot Nothing AndAlso versionCheckbox.Enabled AndAlso versionCheckbox.Checked Then
                Return i
            End If
        Next
        Return 0

    End Function

    ''' <summary>
    ''' Index 0 looks up TXT_EPLANVERSION0. When no such control exists the result is "", which
    ''' every caller treats as "no executable".
    ''' </summary>
    Private Function GetEplanExePathFromSettings(form As Form, versionNumber As Integer) As String

        Dim pathTextBox = TryCast(form.Controls.Find($"TXT_EPLANVERSION{versionNumber}", True).FirstOrDefault(), TextBox)
        Return If(pathTextBox IsNot Nothing, pathTextBox.Text.Trim(), "")

    End Function

#End Region

#Region "Shortcut Creation"


    Public Enum ShortcutDestination
        Desktop
        SaveAs
        ZenvinorDashboard
    End Enum

    ''' <summary>
    ''' Creates a desktop shortcut for the currently configured EPLAN startup settings
    ''' </summary>
    Public Sub CreateDesktopShortcut(form As Form)

        ' The returned path is not used here; the messages inside CreateShortcut report the
        ' outcome.
        CreateShortcut(form, ShortcutDestination.Desktop)

    End Sub

    ''' <summary>
    ''' Creates a shortcut for the currently configured EPLAN startup settings.
    ''' Returns the full path of the created shortcut, or an empty string if it was cancelled/failed.
    ''' </summary>
    Public Function CreateShortcut(form As Form, destination As ShortcutDestination) As String

        ' Every failure returns an empty string, including argument validation and the COM
        ' shortcut calls; the Catch shows the message. Cancelled dialogs also return empty without
        ' an error.
        Try
            Dim selectedVersion = GetSelectedEplanVersion(form)

            If selectedVersion = 0 Then
                MessageBox.Show("Please select an EPLAN version checkbox to use for the shortcut target and icon.",
                                "No EPLAN Version Selected",
                                MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return String.Empty
            End If

            Dim selectedEplanPath As String = GetEplanExePathFromSettings(form, selectedVersion)

            If String.IsNullOrEmpty(selectedEplanPath) OrElse Not File.Exists(selectedEplanPath) Then
                MessageBox.Show("EPLAN executable path for the selected version is not configured or does not exist.",
                                "Missing EPLAN Executable",
                                MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return String.Empty
            End If

            ' The arguments are built before the destination dialogs. In "Selected" mode that
            ' writes the script file whose path the shortcut will carry.
            Dim arguments As String = BuildCommandArguments(form).Trim()

            ' Use the version name from the selected checkbox if available, otherwise derive it from the executable file
            Dim versionNameTextBox = TryCast(form.Controls.Find("TXT_EPLANVERSIONNAME" & selectedVersion, True).FirstOrDefault(), TextBox)
            ' Characters other than letters, digits, underscore, hyphen, dot and space become "_",
            ' so "Ver 1/2" becomes "Ver 1_2".
            Dim suggestedName As String = Text.RegularExpressions.Regex.Replace(If(versionNameTextBox IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(versionNameTextBox.Text),
                versionNameTextBox.Text, Path.GetFileNameWithoutExtension(selectedEplanPath)), "[^\w\-. ]", "_")

            Dim defaultDirectory As String = Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory)

            ' Resolve the destination of the shortcut; "Save As..." goes through a Save File dialog
            Dim shortcutPath As String
            Dim successMessage As String

            Select Case destination

                Case ShortcutDestination.SaveAs
                    Using saveDialog As New SaveFileDialog()
                        saveDialog.Title = "Save EPLAN shortcut as"
                        saveDialog.Filter = "Shortcut (*.lnk)|*.lnk"
                        saveDialog.DefaultExt = "lnk"
                        saveDialog.AddExtension = True
                        saveDialog.OverwritePrompt = True
                        saveDialog.InitialDirectory = defaultDirectory
                        saveDialog.FileName = suggestedName & ".lnk"

                        ' Cancelling returns before anything is written. OverwritePrompt means
                        ' this dialog itself asked about replacing a file.
                        If saveDialog.ShowDialog(form) <> DialogResult.OK Then Return String.Empty

                        shortcutPath = saveDialog.FileName
                    End Using

                    successMessage = "Shortcut saved: " & shortcutPath

                Case ShortcutDestination.ZenvinorDashboard

                    ' Create a shortcut directly in the shortcuts folder of the ZenviNor Dashboard instead
                    ' of dropping loose .lnk files on the desktop. The Dashboard watches that folder and
                    ' shows new shortcuts by itself.
                    Dim dashboardShortcutsFolder As String = GetDashboardShortcutsFolder(form)
                    ' An empty folder means the ini has no entry or the user declined to create
                    ' the folder; GetDashboardShortcutsFolder has already told the user.
                    If dashboardShortcutsFolder.Length = 0 Then Return String.Empty

                    ' An empty result from the dialog is treated as a cancel.
                    shortcutPath = DashboardShortcutDialog.Open(form, dashboardShortcutsFolder, suggestedName)
                    If shortcutPath.Length = 0 Then Return String.Empty

                    If Not ConfirmOverwrite(form, shortcutPath, "in this ZenviNor Dashboard group") Then Return String.Empty

                    successMessage = "Shortcut added to the ZenviNor Dashboard: " & shortcutPath & Environment.NewLine & Environment.NewLine &
                                     "An open ZenviNor Dashboard shows it by itself."

                Case Else
                    ' A blank or cancelled prompt falls back to the suggested name rather than
                    ' aborting.
                    Dim shortcutName As String = ZenvinorUiTheme.ShowTextPrompt(form, "Shortcut name", "Enter shortcut name (without extension):", suggestedName)
                    If String.IsNullOrWhiteSpace(shortcutName) Then shortcutName = suggestedName

                    ' The typed name gets the same sanitizing as the suggested name, so it cannot
                    ' add folder separators.
                    shortcutName = Text.RegularExpressions.Regex.Replace(shortcutName, "[^\w\-. ]", "_")
                    shortcutPath = Path.Combine(defaultDirectory, shortcutName & ".lnk")

                    If Not ConfirmOverwrite(form, shortcutPath, "on the desktop") Then Return String.Empty

                    successMessage = "Shortcut created on desktop: " & shortcutPath
            End Select

            ' Create WScript shell object for shortcut creation
            Dim shell As Object = CreateObject("WScript.Shell")
            ' CreateShortcut on the shell only prepares the object; nothing is written to disk
            ' until Save.
            Dim shortcut = shell.CreateShortcut(shortcutPath)

            ' Set target executable path of the selected EPLAN version
            shortcut.TargetPath = selectedEplanPath

            ' Set command line arguments
            If Not String.IsNullOrEmpty(arguments) Then
                ' An empty argument string leaves the shortcut's Arguments unset.
                shortcut.Arguments = arguments
            End If

            ' Set icon from the selected EPLAN version
            shortcut.IconLocation = selectedEplanPath

            ' Set working directory
            shortcut.WorkingDirectory = Path.GetDirectoryName(selectedEplanPath)

            ' Save the shortcut
            shortcut.Save()

            ' Show success message
            MessageBox.Show(successMessage,
                            "Shortcut Created",
                            MessageBoxButtons.OK, MessageBoxIcon.Information)

            Return shortcutPath

        Catch ex As Exception

            ' Only the exception message is shown here, unlike the full ToString used by
            ' LaunchEplanMode.
            MessageBox.Show("Failed to create shortcut: " & ex.Message,
                            "Error",
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return String.Empty

        End Try

    End Function

    ''' <summary>
    ''' Returns True if it is OK to (over)write the shortcut at the given path - either the file doesn't
    ''' exist yet or the user explicitly confirms the overwrite.
    ''' </summary>
    Private Shared Function ConfirmOverwrite(form As Form, shortcutPath As String, where As String) As Boolean

        ' A file that does not exist needs no question.
        If Not File.Exists(shortcutPath) Then Return True

        If MessageBox.Show(form, "A shortcut with that name already exists " & where & ". Overwrite?" & Environment.NewLine & shortcutPath,
                           "Confirm Overwrite", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then Return True

        ' Declining shows a cancel notice, so callers just return empty without another message.
        MessageBox.Show(form, "Shortcut creation cancelled.", "Cancelled", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Return False

    End Function

    ''' <summary>
    ''' Resolves the shortcuts folder of the ZenviNor Dashboard from its Dashboard.ini
    ''' (set in the Dashboard via "Settings..." -> "Shortcuts folder ...").
    ''' Returns an empty string if the Dashboard is not configured or the user cancels.
    ''' </summary>
    Public Shared Function GetDashboardShortcutsFolder(form As Form) As String

        ' Reads Dashboard.ini from roaming AppData. Each line starting with ShortcutsFolder= (any
        ' case) is read, and the last one wins. Environment variables such as %USERPROFILE% are
        ' expanded.
        Dim configFile As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "ZenviNor", "Dashboard", "Dashboard.ini")
        Dim shortcutsFolder As String = String.Empty
        If File.Exists(configFile) Then
            For Each line As String In File.ReadAllLines(configFile)
                If line.StartsWith("ShortcutsFolder=", StringComparison.OrdinalIgnoreCase) Then shortcutsFolder = Environment.ExpandEnvironmentVariables(line.Substring("ShortcutsFolder=".Length).Trim())
            Next
        End If

        ' A missing ini and an empty value both end here with instructions, and the caller then
        ' stops.
        If shortcutsFolder.Length = 0 Then
            MessageBox.Show(form, "The ZenviNor Dashboard has no shortcuts folder yet." & Environment.NewLine & Environment.NewLine &
                            "Start the ZenviNor Dashboard and choose the folder in Settings... (Shortcuts folder); then save the shortcut again." & Environment.NewLine &
                            "Settings file: " & configFile, "Dashboard", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return String.Empty
        End If

        If Not Directory.Exists(shortcutsFolder) Then
            If MessageBox.Show(form, "The shortcuts folder of the ZenviNor Dashboard does not exist:" & Environment.NewLine & shortcutsFolder & Environment.NewLine &
                               Environment.NewLine & "Create it now?", "Dashboard", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then
                Return String.Empty
            End If
            ' The folder is created only after the user agrees. A failure here throws to
            ' CreateShortcut's Catch.
            Directory.CreateDirectory(shortcutsFolder)
        End If

        Return shortcutsFolder

    End Function

#End Region

End Class
End Namespace
