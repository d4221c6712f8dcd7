Imports Microsoft.Win32

Public Class VersionsTests

    ''' <summary>The slot's path and name boxes, 1-based.</summary>
    Private Shared Function Slot(form As MainForm, index As Integer) As String()
        ' The slot number is appended to the control names, so 3 reads "TXT_EPLANVERSION3" and
        ' "TXT_EPLANVERSIONNAME3"; Single throws if such a box is missing.
        Return {Find(Of TextBox)(form, "TXT_EPLANVERSION" & index).Text, Find(Of TextBox)(form, "TXT_EPLANVERSIONNAME" & index).Text}
    End Function

    Private Shared Function NewExe(relativeFolder As String, Optional exeName As String = "EPLAN.exe") As String
        ' Path.Combine returns the second path unchanged when it is rooted, so folders under
        ' AppData stay where they are, while "C:\..." under Mono is not rooted and lands in the
        ' working directory.
        Dim folder = Path.Combine(Environment.CurrentDirectory, relativeFolder)
        Directory.CreateDirectory(folder)
        Dim exe = Path.Combine(folder, exeName)
        ' Copies the stub EPLAN.exe from the test output folder, overwriting any file already
        ' there.
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "EPLAN.exe"), exe, True)
        Return exe
    End Function

    <Fact>
    Public Sub SearchFillsEmptySlotsNewestFirstFromRegistryFoldersAndProD()
        ' Under Mono a folder named "C:\" in the working directory stands for drive C.
        Dim drive = Path.Combine(Environment.CurrentDirectory, "C:\")
        ' Lies under AppData, so RunSta's cleanup deletes these installs.
        Dim installs = Path.Combine(AppData, "Installs")
        Try
            RunSta(Sub()
                       Dim native = NewExe(Path.Combine(installs, "2026", "Bin"))
                       Dim wow = NewExe(Path.Combine(installs, "2023", "Bin"))
                       Dim studio = NewExe(Path.Combine(installs, "proD"), "HStudio.exe")
                       ' One install is registered under the native key, one under WOW6432Node,
                       ' and the proD install under an uninstall entry whose DisplayName and
                       ' InstallLocation point to it.
                       Using key = Registry.LocalMachine.CreateSubKey("SOFTWARE\EPLAN\2026.0.1")
                           key.SetValue("InstallPath", Path.Combine(installs, "2026"))
                       End Using
                       Using key = Registry.LocalMachine.CreateSubKey("SOFTWARE\WOW6432Node\EPLAN\2023.0.3")
                           key.SetValue("InstallPath", Path.Combine(installs, "2023"))
                       End Using
                       Using key = Registry.LocalMachine.CreateSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\WeldeRoTest proD")
                           key.SetValue("DisplayName", "EPLAN Harness proD 2025")
                           key.SetValue("InstallLocation", Path.Combine(installs, "proD"))
                       End Using
                       ' Two more installs exist only as folders under the "C:\" folder, with no
                       ' registry entry.
                       NewExe(Path.Combine("C:\", "Program Files", "EPLAN", "Platform", "2025.0.3", "Bin"))
                       NewExe(Path.Combine("C:\", "Program Files (x86)", "EPLAN", "2024", "Platform", "2024.0.1", "Bin"))
                       ' The expected slot text is this path as built here, not the copy's full
                       ' path under the working directory.
                       Dim yearFolder = Path.Combine("C:\", "Program Files (x86)", "EPLAN", "2024", "Platform", "2024.0.1", "Bin", "EPLAN.exe")
                       Using form = OpenMainForm()
                           ' Slot 1 is already filled, so the search must leave it and start
                           ' filling from slot 2.
                           Find(Of TextBox)(form, "TXT_EPLANVERSION1").Text = "/opt/mine/EPLAN.exe"
                           Find(Of TextBox)(form, "TXT_EPLANVERSIONNAME1").Text = "2025.0.3"
                           PressKey(form, Keys.Control Or Keys.D2)
                           Using watcher As New DialogWatcher(Function(dialog) DialogResult.OK)
                               form.BTN_SearchEplanVersions.PerformClick()
                               ' Five installs are found: 2026.0.1, 2025.0.3, 2024.0.1, 2023.0.3
                               ' and proD.
                               Assert.Contains("Total versions found: 5", watcher.AllText)
                               Assert.Contains("EPLAN Versions Found", watcher.AllText)
                               Assert.Contains("Found 5 EPLAN version(s)", watcher.AllText)
                           End Using
                           Assert.Equal({"/opt/mine/EPLAN.exe", "2025.0.3"}, Slot(form, 1))
                           ' Only four of the five reach a slot: 2025.0.3 already names slot 1,
                           ' even with another path, so it is not added again; the rest follow
                           ' newest first, with proD last.
                           Assert.Equal({native, "2026.0.1"}, Slot(form, 2))
                           Assert.Equal({yearFolder, "2024.0.1"}, Slot(form, 3))
                           Assert.Equal({wow, "2023.0.3"}, Slot(form, 4))
                           Assert.Equal({studio, "1.0.0.0 Harness proD"}, Slot(form, 5))
                           Assert.Equal("", Slot(form, 6)(0))
                           ' The checkbox caption takes the slot's name.
                           Assert.Equal("2026.0.1", form.CBX_VERSION2.Text)
                       End Using
                   End Sub)
        Finally
            ' Runs even when the test fails, and after RunSta has already deleted AppData; the
            ' WOW6432Node line removes the whole EPLAN key, not only its version subkey.
            Registry.LocalMachine.DeleteSubKeyTree("SOFTWARE\EPLAN\2026.0.1", False)
            Registry.LocalMachine.DeleteSubKeyTree("SOFTWARE\WOW6432Node\EPLAN", False)
            Registry.LocalMachine.DeleteSubKeyTree("SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\WeldeRoTest proD", False)
            If Directory.Exists(drive) Then Directory.Delete(drive, True)
        End Try
    End Sub

    <Fact>
    Public Sub ClearAllEmptiesEveryPathAndName()
        RunSta(Sub()
                   Using form = OpenMainForm()
                       For index = 1 To 3
                           Find(Of TextBox)(form, "TXT_EPLANVERSION" & index).Text = "/opt/" & index & "/EPLAN.exe"
                           Find(Of TextBox)(form, "TXT_EPLANVERSIONNAME" & index).Text = "202" & index
                       Next
                       PressKey(form, Keys.Control Or Keys.D2)
                       form.Btn_Clear.PerformClick()
                       ' Find throws unless ten slot boxes exist, so the check also proves that
                       ' clearing reaches past the three filled slots.
                       For index = 1 To 10
                           Assert.Equal({"", ""}, Slot(form, index))
                       Next
                       ' With its name cleared, the checkbox falls back to its numbered caption.
                       Assert.Equal("Version 1", form.CBX_VERSION1.Text)
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub BrowseAndNamesSetTheSlotAndItsVersionCheckBox()
        RunSta(Sub()
                   Using form = OpenMainForm()
                       Dim exe = Install("EPLAN.exe")
                       PressKey(form, Keys.Control Or Keys.D2)
                       ' The file dialog is answered by typing the path into its second combo box
                       ' and clicking Save or Open.
                       Using watcher As New DialogWatcher(Function(dialog) ChooseFile(dialog, exe))
                           Find(Of Button)(form, "BTN_BROWSE_EPLAN3").PerformClick()
                       End Using
                       Assert.Equal(exe, Slot(form, 3)(0))
                       Find(Of TextBox)(form, "TXT_EPLANVERSIONNAME3").Text = "EPLAN 2025"
                       Assert.Equal("EPLAN 2025", form.CBX_VERSION3.Text)
                       ' A name made only of spaces counts as empty, so the caption falls back to
                       ' "Version 3".
                       Find(Of TextBox)(form, "TXT_EPLANVERSIONNAME3").Text = "  "
                       Assert.Equal("Version 3", form.CBX_VERSION3.Text)
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub VersionSlotRulesAndMatchingProjectVersions()
        RunSta(Sub()
                   Using form = OpenMainForm()
                       Find(Of TextBox)(form, "TXT_EPLANVERSIONNAME1").Text = "2023.0.3"
                       Find(Of TextBox)(form, "TXT_EPLANVERSIONNAME2").Text = "2024.0.1"
                       ' A project's major version ticks the matching slot when none is ticked.
                       form.AddDiscoveredProjects({CreateProject("Plant.elk", "2024.1.5")}, False)
                       Assert.True(form.CBX_VERSION2.Checked)
                       ' At most one version is ticked, and a user's choice is never overridden.
                       form.CBX_VERSION1.Checked = True
                       Assert.False(form.CBX_VERSION2.Checked)
                       ' A second 2024 project does not move the tick back to slot 2.
                       form.AddDiscoveredProjects({CreateProject("Other.elk", "2024.0.0")}, False)
                       Assert.True(form.CBX_VERSION1.Checked)
                       Assert.False(form.CBX_VERSION2.Checked)
                       ' No match ticks nothing.
                       form.CBX_VERSION1.Checked = False
                       form.AddDiscoveredProjects({CreateProject("New.elk", "2026.0.0")}, False)
                       Assert.False(form.CBX_VERSION1.Checked OrElse form.CBX_VERSION2.Checked)
                       ' Slot 5 is ticked before closing, so the next window must show it unticked
                       ' once hidden.
                       form.CBX_VERSION5.Checked = True
                       form.Close()
                   End Using
                   ' Free mode shows two slots; a hidden slot is unticked.
                   Directory.CreateDirectory(LicenseService.GetLicenseFolder())
                   ' This flag file in the licence folder puts the next window in free mode.
                   File.WriteAllText(Path.Combine(LicenseService.GetLicenseFolder(), "license_unregistered.flag"), String.Empty)
                   ' The watcher starts before the form is opened, so any window that opens while
                   ' the form loads is answered No.
                   Using watcher As New DialogWatcher(Function(dialog) DialogResult.No), form = OpenMainForm()
                       Assert.Equal({True, True, False, False}, {form.CBX_VERSION1.Visible, form.CBX_VERSION2.Visible, form.CBX_VERSION3.Visible, form.CBX_VERSION5.Visible})
                       Assert.False(form.CBX_VERSION5.Checked)
                       Assert.False(Find(Of TextBox)(form, "TXT_EPLANVERSION3").Enabled)
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub ConfigurationListsComeFromEplansCfgFolder()
        ' Each name between "BASIC." and ".XLK" becomes a list item, and the bare
        ' "COMPANY.BASIC.XLK" or "USER.BASIC.XLK" gives "(Default)"; there is no bare station
        ' file, so the station list holds only "Line1", and the OTHER file lands in no list.
        Dim cfg = CreateCfgFolder("COMPANY.BASIC.XLK", "COMPANY.BASIC.Plant.XLK", "COMPANY.BASIC.Acme.XLK", "STATION.BASIC.Line1.XLK", "USER.BASIC.XLK", "USER.BASIC.jdoe.XLK", "OTHER.BASIC.X.XLK")
        Try
            RunSta(Sub()
                       ' Set inside RunSta, after ResetMachine has reset the settings, so the
                       ' value survives until the form reads it.
                       WeldeRo.My.MySettings.Default.SelectedCompany = "Plant"
                       Using form = OpenMainForm()
                           ' The order of the items is not part of the check, so both sides are
                           ' compared sorted.
                           Assert.Equal({"(Default)", "Acme", "Plant"}, form.CBB_Company.Items.Cast(Of String)().OrderBy(Function(name) name))
                           Assert.Equal("Plant", form.CBB_Company.SelectedItem)
                           Assert.Equal({"Line1"}, form.CBB_Station.Items.Cast(Of String)())
                           Assert.Equal({"(Default)", "jdoe"}, form.CBB_User.Items.Cast(Of String)().OrderBy(Function(name) name))
                           ' Built-in variants, and a typed variant kept.
                           Assert.Contains("Pro Panel", form.CBB_Variant.Items.Cast(Of String)())
                           ' The company goes into the preview command only while its checkbox is
                           ' ticked.
                           form.CBX_Company.Checked = True
                           form.CBB_Company.SelectedItem = "Acme"
                           Assert.Contains("/Company=Acme", form.TXT_LiveCommand.Text)
                       End Using
                   End Sub)
        Finally
            ' Removes the folder CreateCfgFolder made, even when the test fails.
            If Directory.Exists(cfg) Then Directory.Delete(cfg, True)
        End Try
    End Sub

End Class
