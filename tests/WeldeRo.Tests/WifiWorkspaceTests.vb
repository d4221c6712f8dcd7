''' <summary>
''' Exercises the Wi-Fi workspace feature and the licence-manager start option through the real
''' forms. Each test runs its UI inside RunSta. A DialogWatcher callback drives or answers each
''' dialog that opens while its Using block is active, and assertions then read the form, the
''' configuration file or a log. Environment variables feed in the connected SSID and the key-event
''' log path, and each test clears its variable in a Finally block so later tests start clean.
''' </summary>
Public Class WifiWorkspaceTests

    ''' <summary>
    ''' Relies on control order: the first TextBox is taken as the SSID field and the second as the
    ''' workspace field. The named button is clicked only after both values are set.
    ''' </summary>
    Private Shared Sub Edit(dialog As Form, ssid As String, workspace As String, button As String)
        Dim boxes = All(Of TextBox)(dialog)
        boxes(0).Text = ssid
        boxes(1).Text = workspace
        FindByText(Of Button)(dialog, button).PerformClick()
    End Sub

    <Fact>
    Public Sub SavedMappingsLandInTheConfigurationAndLoadAtTheNextStart()
        RunSta(Sub()
                   Using form = OpenMainForm()
                       Using watcher As New DialogWatcher(Function(dialog)
                                                              Edit(dialog, "Lab", "Lab workspace", "Add / update")
                                                              ' "lab" differs from "Lab" only by case. The later
                                                              ' assertions expect two separate entries, so SSID
                                                              ' keys are compared case-sensitively and this second
                                                              ' edit adds an entry rather than updating "Lab".
                                                              Edit(dialog, "lab", "Other", "Save mappings")
                                                              Return DialogResult.None
                                                          End Function)
                           FindByText(Of Button)(form, "Wi-Fi workspaces...").PerformClick()
                       End Using
                       Assert.Equal("Lab workspace", form.WifiWorkspaces("Lab"))
                       Assert.Equal("Other", form.WifiWorkspaces("lab"))
                       Assert.Contains("<Mapping ssid=""Lab"" workspace=""Lab workspace"" />", File.ReadAllText(ConfigurationService.GetConfigFilePath()))
                       Assert.EndsWith("ExecuteScript /ScriptFile:[Preview] /NoRemoting", form.TXT_LiveCommand.Text)
                       form.Close()
                   End Using
                   ' A fresh form must read both mappings back from the saved configuration. This
                   ' proves the save survives a restart and is not just kept in memory.
                   Using reopened = OpenMainForm()
                       Assert.Equal(2, reopened.WifiWorkspaces.Count)
                       Assert.Equal("Other", reopened.WifiWorkspaces("lab"))
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub UseConnectedSsidFillsTheSsidReadFromTheAdapter()
        RunSta(Sub()
                   ' Supplies the SSID the adapter reports. The non-ASCII value checks that it is
                   ' copied into the SSID box unchanged.
                   Environment.SetEnvironmentVariable("WLAN_CONNECTED_SSIDS", "Büro 5G")
                   Try
                       Using form = OpenMainForm()
                           Dim filled As String = Nothing
                           Using watcher As New DialogWatcher(Function(dialog)
                                                                  FindByText(Of Button)(dialog, "Use connected SSID").PerformClick()
                                                                  filled = All(Of TextBox)(dialog)(0).Text
                                                                  ' Cancelling after the fill must not save anything,
                                                                  ' which the empty WifiWorkspaces assertion confirms.
                                                                  Return DialogResult.Cancel
                                                              End Function)
                               FindByText(Of Button)(form, "Wi-Fi workspaces...").PerformClick()
                           End Using
                           Assert.Equal("Büro 5G", filled)
                           Assert.Empty(form.WifiWorkspaces)
                       End Using
                   Finally
                       Environment.SetEnvironmentVariable("WLAN_CONNECTED_SSIDS", Nothing)
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub TheEditorRefusesInvalidEntriesAndRemovesOnlyAfterConfirmation()
        RunSta(Sub()
                   Dim initial As New Dictionary(Of String, String) From {{"Keep", "A"}}
                   Using dialog As New WifiWorkspaceDialog(initial)
                       dialog.Show()
                       Dim confirm = DialogResult.No
                       ' Message boxes titled "Remove mapping" get the current value of confirm.
                       ' Every other box, such as a validation error, is answered with OK and
                       ' recorded in Seen.
                       Using watcher As New DialogWatcher(Function(box) If(box.Text = "Remove mapping", confirm, DialogResult.OK))
                           ' "é" takes 2 UTF-8 bytes, so 17 of them are 34 bytes, over the 32-byte
                           ' limit. The next two edits fail on a control character in the SSID and
                           ' on a workspace that is only spaces.
                           Edit(dialog, New String("é"c, 17), "W", "Add / update")
                           Edit(dialog, "Tab" & vbTab, "W", "Add / update")
                           Edit(dialog, "NoWorkspace", "   ", "Add / update")
                           Pump()
                           Assert.Equal(3, watcher.Seen.Count)
                           Assert.All(watcher.Seen, Sub(seen) Assert.Contains("maximum 32 UTF-8 bytes", seen))
                           ' 16 × 2 = 32 bytes sits exactly on the limit and is accepted. The
                           ' padded workspace is stored trimmed.
                           Edit(dialog, New String("é"c, 16), " Trimmed ", "Add / update")
                           Assert.Equal("Trimmed", dialog.Mappings(New String("é"c, 16)))

                           Dim list = All(Of ListView)(dialog).Single()
                           list.Items.Cast(Of ListViewItem)().First(Function(item) item.Text = "Keep").Selected = True
                           ' Confirm is still No here, so the mapping must survive the click.
                           FindByText(Of Button)(dialog, "Remove selected").PerformClick()
                           Assert.True(dialog.Mappings.ContainsKey("Keep"))
                           confirm = DialogResult.Yes
                           list.Items.Cast(Of ListViewItem)().First(Function(item) item.Text = "Keep").Selected = True
                           FindByText(Of Button)(dialog, "Remove selected").PerformClick()
                           Assert.False(dialog.Mappings.ContainsKey("Keep"))
                       End Using
                   End Using
                   ' Removing "Keep" inside the dialog must leave the caller's dictionary
                   ' untouched.
                   Assert.Equal("A", initial("Keep"))
               End Sub)
    End Sub

    <Fact>
    Public Sub LicenseManagerHoldsShiftWhileEplanStarts()
        RunSta(Sub()
                   Dim keyLog = Path.Combine(AppData, "keys.log")
                   Environment.SetEnvironmentVariable("USER32_KEY_LOG", keyLog)
                   Try
                       Using form = OpenMainForm()
                           Dim exe = Install("EPLAN.exe")
                           SelectVersion(form, exe)
                           form.CBX_LicenceMGR.Checked = True
                           form.BTN_Start.PerformClick()
                           Assert.NotEmpty(WaitForStarts(exe))
                           ' 0xA0 is the Windows virtual-key code for left Shift, and flag 0x2
                           ' marks key-up. Shift is pressed before the start and released after
                           ' it.
                           Assert.Equal({"key=0xA0 flags=0x0", "key=0xA0 flags=0x2"}, File.ReadAllLines(keyLog))

                           ' A start that fails still releases Shift.
                           Dim broken = Path.Combine(AppData, "Broken", "EPLAN.exe")
                           Directory.CreateDirectory(Path.GetDirectoryName(broken))
                           ' An empty file named EPLAN.exe cannot be launched, so this start
                           ' fails.
                           File.WriteAllText(broken, String.Empty)
                           SelectVersion(form, broken)
                           Using watcher As New DialogWatcher(Function(dialog) DialogResult.OK)
                               form.BTN_Start.PerformClick()
                               Pump()
                               Assert.Contains("EPLAN not started", watcher.AllText)
                           End Using
                           ' The failed start still adds its own press and release, bringing the
                           ' log from 2 to 4 lines, with the release last.
                           Assert.Equal(4, File.ReadAllLines(keyLog).Length)
                           Assert.Equal("key=0xA0 flags=0x2", File.ReadAllLines(keyLog).Last())

                           ' Other executables get no Shift.
                           Dim studio = Install("HStudio.exe")
                           SelectVersion(form, studio)
                           form.RDB_UseLastOpenedProjects_None.Checked = True
                           form.BTN_Start.PerformClick()
                           Assert.NotEmpty(WaitForStarts(studio))
                           ' The count stays at 4, so only EPLAN.exe starts send Shift events.
                           Assert.Equal(4, File.ReadAllLines(keyLog).Length)
                       End Using
                   Finally
                       Environment.SetEnvironmentVariable("USER32_KEY_LOG", Nothing)
                   End Try
               End Sub)
    End Sub

End Class
