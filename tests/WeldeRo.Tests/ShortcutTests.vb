''' <summary>
''' Checks the shortcut menu behind BTN_DesktopShortcut: saving to the desktop, to a chosen file and
''' to a dashboard group, and refusing when no usable version or folder exists. Choose opens the
''' menu and clicks one entry by its text, reaching the private _shortcutMenu through reflection.
''' Fields reads a written shortcut back as key=value lines, and AssertStartsEplan checks that
''' target, icon and working directory point at the chosen executable with the expected arguments.
''' Each test answers dialogs in a DialogWatcher callback, supplies names or folders there, then
''' inspects the files written under AppData.
''' </summary>
Public Class ShortcutTests

    Private Shared Sub Choose(form As MainForm, item As String)
        Dim menu = DirectCast(GetType(MainForm).GetField("_shortcutMenu", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(form), ContextMenuStrip)
        form.BTN_DesktopShortcut.PerformClick()
        ' Single throws unless exactly one entry has this text.
        menu.Items.Cast(Of ToolStripItem)().Single(Function(entry) entry.Text = item).PerformClick()
        ' Closing the menu means the next Choose does not start with it still open.
        menu.Close()
    End Sub

    ''' <summary>The shortcut's fields as the WScript.Shell stand-in wrote them.</summary>
    Private Shared Function Fields(shortcut As String) As Dictionary(Of String, String)
        ' Each line is split at its first "=", so values containing "=" keep them; a repeated key
        ' would make ToDictionary throw.
        Return File.ReadAllLines(shortcut).ToDictionary(Function(line) line.Split("="c)(0), Function(line) line.Substring(line.IndexOf("="c) + 1))
    End Function

    Private Shared Sub AssertStartsEplan(shortcut As String, exe As String, arguments As String)
        Dim saved = Fields(shortcut)
        Assert.Equal(exe, saved("TargetPath"))
        Assert.Equal(exe, saved("IconLocation"))
        Assert.Equal(Path.GetDirectoryName(exe), saved("WorkingDirectory"))
        Assert.Equal(arguments, saved("Arguments"))
    End Sub

    <Fact>
    Public Sub SaveToDesktopAsksForTheNameAndConfirmsOverwriting()
        RunSta(Sub()
                   Using form = OpenMainForm()
                       Dim exe = Install("EPLAN.exe")
                       SelectVersion(form, exe)
                       form.RDB_UseLastOpenedProjects_MostRecent.Checked = True
                       Dim name = "Plant: A/1"
                       Using watcher As New DialogWatcher(Function(dialog)
                                                              ' Confirm Overwrite gets Yes, other messages get OK;
                                                              ' only the name prompt is filled in.
                                                              If dialog.Text <> "Shortcut name" Then Return If(dialog.Text = "Confirm Overwrite", DialogResult.Yes, DialogResult.OK)
                                                              All(Of TextBox)(dialog).Single().Text = name
                                                              Return DialogResult.OK
                                                          End Function)
                           Choose(form, "Save to desktop")
                           ' The colon and slash in "Plant: A/1" are replaced by underscores,
                           ' giving "Plant_ A_1".
                           Dim shortcut = Path.Combine(AppData, "Desktop", "Plant_ A_1.lnk")
                           ' The MostRecent mode is written as UseLastOpenedProjects:1.
                           AssertStartsEplan(shortcut, exe, "/Variant:""Electric P8"" /UseLastOpenedProjects:1")
                           Assert.Contains("Shortcut created on desktop: " & shortcut, watcher.AllText)

                           ' A blank name takes the suggested one; an existing file is overwritten after confirmation.
                           name = " "
                           Choose(form, "Save to desktop")
                           ' The first save creates EPLAN.lnk; the second finds it and asks before
                           ' overwriting.
                           Choose(form, "Save to desktop")
                           Assert.True(File.Exists(Path.Combine(AppData, "Desktop", "EPLAN.lnk")))
                           Assert.Contains("Confirm Overwrite", watcher.AllText)
                       End Using
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub SaveAsWritesTheChosenFileWithTheDefaultStartArguments()
        RunSta(Sub()
                   Using form = OpenMainForm()
                       Dim exe = Install("EPLAN.exe")
                       SelectVersion(form, exe)
                       ' With a ticked project, the default arguments use mode 0 and run a script
                       ' file.
                       form.AddDiscoveredProjects({CreateProject("Plant.elk")}, True)
                       Dim shortcut = Path.Combine(AppData, "Chosen.lnk")
                       Using watcher As New DialogWatcher(Function(dialog) If(dialog.Text = "Save EPLAN shortcut as", ChooseFile(dialog, shortcut), DialogResult.OK))
                           Choose(form, "Save shortcut as...")
                       End Using
                       Dim arguments = Fields(shortcut)("Arguments")
                       Assert.StartsWith("/Variant:""Electric P8"" /UseLastOpenedProjects:0 ExecuteScript /ScriptFile:""", arguments)
                       ' Split at quotes, element 1 is the variant and element 3 is the script
                       ' path, which must exist.
                       Assert.True(File.Exists(arguments.Split(""""c)(3)))
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub SaveToDashboardPutsTheShortcutIntoTheChosenGroup()
        RunSta(Sub()
                   Dim shortcuts = Path.Combine(AppData, "Dashboard shortcuts")
                   ' The ini refers to this variable, so the shortcuts folder is found through it.
                   Environment.SetEnvironmentVariable("WELDERO_TEST_SHORTCUTS", shortcuts)
                   Directory.CreateDirectory(Path.Combine(AppData, "ZenviNor", "Dashboard"))
                   ' The two keys differ only in case; the later one, padded with spaces and
                   ' holding a %variable%, must win, so keys match without case, values are
                   ' trimmed and the variable is expanded.
                   File.WriteAllLines(Path.Combine(AppData, "ZenviNor", "Dashboard", "Dashboard.ini"), {"[Settings]", "ShortcutsFolder=/nowhere", "shortcutsfolder= %WELDERO_TEST_SHORTCUTS% "})
                   Using form = OpenMainForm()
                       Dim exe = Install("EPLAN.exe")
                       SelectVersion(form, exe)
                       form.TXT_EPLANVERSIONNAME1.Text = "EPLAN 2025"
                       Dim groups As String() = Nothing
                       Using watcher As New DialogWatcher(Function(dialog)
                                                              If dialog.Text <> "Save to Dashboard" Then Return DialogResult.Yes
                                                              Dim group = All(Of ComboBox)(dialog).Single()
                                                              ' The group list is captured to show the new
                                                              ' shortcuts folder offers only its main folder.
                                                              groups = group.Items.Cast(Of String)().ToArray()
                                                              ' The slash and trailing dot are not kept in the
                                                              ' folder name: "Plants/new." becomes Plants_new.
                                                              group.Text = "Plants/new."
                                                              FindByText(Of Button)(dialog, "Save").PerformClick()
                                                              ' Save is clicked from inside the callback, so None
                                                              ' leaves the dialog's result to that button.
                                                              Return DialogResult.None
                                                          End Function)
                           Choose(form, "Save to ZenviNor Dashboard...")
                           ' The group folder does not exist yet; the Yes answer to the question
                           ' lets it be created.
                           Assert.Contains("does not exist", watcher.AllText)
                       End Using
                       Assert.Equal({"My shortcuts (main folder)"}, groups)
                       ' The shortcut file is named after the version name typed into
                       ' TXT_EPLANVERSIONNAME1.
                       AssertStartsEplan(Path.Combine(shortcuts, "Plants_new", "EPLAN 2025.lnk"), exe, "/Variant:""Electric P8"" /UseLastOpenedProjects:1")
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub ShortcutsAreRefusedWithoutAUsableVersionOrDashboardFolder()
        RunSta(Sub()
                   Using form = OpenMainForm()
                       Assert.True(form.BTN_DesktopShortcut.Visible)
                       Using watcher As New DialogWatcher(Function(dialog) DialogResult.No)
                           Choose(form, "Save to desktop")
                           Assert.Contains("No EPLAN Version Selected", watcher.AllText)
                           ' A ticked version whose executable is absent moves the refusal on to
                           ' the missing-executable message.
                           Find(Of TextBox)(form, "TXT_EPLANVERSION1").Text = Path.Combine(AppData, "missing", "EPLAN.exe")
                           form.CBX_VERSION1.Checked = True
                           Choose(form, "Save to desktop")
                           Assert.Contains("Missing EPLAN Executable", watcher.AllText)

                           SelectVersion(form, Install("EPLAN.exe"))
                           Choose(form, "Save to ZenviNor Dashboard...")
                           ' Without Dashboard.ini there is no shortcuts folder to use.
                           Assert.Contains("has no shortcuts folder yet", watcher.AllText)
                           Directory.CreateDirectory(Path.Combine(AppData, "ZenviNor", "Dashboard"))
                           File.WriteAllText(Path.Combine(AppData, "ZenviNor", "Dashboard", "Dashboard.ini"), "ShortcutsFolder=" & Path.Combine(AppData, "absent"))
                           Choose(form, "Save to ZenviNor Dashboard...")
                           Assert.Contains("Create it now?", watcher.AllText)
                           ' Answering No to "Create it now?" leaves the folder uncreated.
                           Assert.False(Directory.Exists(Path.Combine(AppData, "absent")))
                       End Using
                       ' None of the refused attempts wrote a shortcut anywhere under AppData.
                       Assert.Empty(Directory.GetFiles(AppData, "*.lnk", SearchOption.AllDirectories))
                   End Using
                   ' Free mode (licence removed): no shortcut button.
                   Directory.CreateDirectory(LicenseService.GetLicenseFolder())
                   ' The flag puts the program in Free mode, which hides the shortcut button.
                   File.WriteAllText(Path.Combine(LicenseService.GetLicenseFolder(), "license_unregistered.flag"), String.Empty)
                   Using watcher As New DialogWatcher(Function(dialog) DialogResult.No), form = OpenMainForm()
                       Assert.False(form.BTN_DesktopShortcut.Visible)
                   End Using
               End Sub)
    End Sub

End Class
