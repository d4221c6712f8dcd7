Imports System.Globalization
Imports BrileTra

''' <summary>
''' Drives the licence checks end to end: each test writes marker files into the licence folder,
''' then reads the resulting state from LicenseService or from the dialogs and main window the
''' program opens.
''' </summary>
Public Class LicenseTests

    ''' <summary>
    ''' Read once for the class; every marker file these tests write (trial.dat, license.lic, the
    ''' unregistered flag, the receipt) goes into this folder, so the licence service finds it
    ''' there.
    ''' </summary>
    Private Shared ReadOnly Folder As String = LicenseService.GetLicenseFolder()

    ''' <summary>A trial marker as the program writes it, for a trial that began at start.</summary>
    Private Shared Function TrialMarker(start As DateTime) As String
        ' The round-trip "o" format with the invariant culture gives the same text on any machine
        ' locale, and this exact text is what gets hashed, so the date and its hash must come from
        ' one string.
        Dim firstRun = start.ToString("o", CultureInfo.InvariantCulture)
        ' ComputeTrialHash is non-public, so it is reached by reflection as a static method and
        ' invoked with no instance, taking this machine's id and the first-run text.
        Dim hash = GetType(LicenseService).GetMethod("ComputeTrialHash", Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic).Invoke(Nothing, {LicenseService.GetMachineId(), firstRun})
        ' The marker is the date text, a pipe, then the hash; editing only the date part leaves a
        ' hash that no longer matches, which is how the tampering case below is built.
        Return firstRun & "|" & CStr(hash)
    End Function

    ''' <summary>
    ''' Creates the licence folder first because a fresh machine may not have it yet; WriteAllText
    ''' then replaces any earlier file of the same name.
    ''' </summary>
    Private Shared Sub WriteLicenseFile(name As String, text As String)
        Directory.CreateDirectory(Folder)
        File.WriteAllText(Path.Combine(Folder, name), text)
    End Sub

    ''' <summary>How many of Mono's native windows lead to the control.</summary>
    Private Shared Function NativeWindowsOf(control As Control) As Integer
        ' Hwnd is internal to Mono's Windows Forms, so the type is looked up by name in the
        ' assembly that holds Form.
        Dim hwndType = GetType(Form).Assembly.GetType("System.Windows.Forms.Hwnd")
        ' The private static "windows" table is read by reflection, and its values are the native
        ' window objects counted below.
        Dim windows = DirectCast(hwndType.GetField("windows", Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic).GetValue(Nothing), Collections.Hashtable)
        ' Each window is listed under its outer and its client handle.
        Return windows.Values.Cast(Of Object)().Distinct().Count(Function(hwnd) Control.FromHandle(CType(hwndType.GetProperty("Handle").GetValue(hwnd), IntPtr)) Is control)
    End Function

    ''' <summary>
    ''' Covers four ways the trial marker decides the state: a fresh start, an ended trial, a
    ''' tampered marker and an unregistered licence, with ResetMachine called between cases so each
    ''' starts from its own files.
    ''' </summary>
    <Fact>
    Public Sub TrialMarkersDecideBetweenTrialAndFreeMode()
        ' Every test body runs through RunSta, a single-threaded apartment, which Windows Forms
        ' dialogs and the clipboard need.
        RunSta(Sub()
                   ' A query alone does not start the trial; the start writes the marker.
                   Assert.Equal(LicenseState.Trial, LicenseService.GetLicense(False).State)
                   ' GetLicense(False) reports Trial but must not create trial.dat; only the call
                   ' with True starts the trial.
                   Assert.False(File.Exists(Path.Combine(Folder, "trial.dat")))
                   Dim started = LicenseService.GetLicense(True)
                   ' Comparing as strings lets one Equal check all four values: a new trial has 14
                   ' days left and allows 5 projects and 5 versions.
                   Assert.Equal({"Trial", "14", "5", "5"}, {started.State.ToString(), started.TrialDaysLeft.ToString(), started.MaxProjects.ToString(), started.MaxEplanVersions.ToString()})
                   Assert.True(File.Exists(Path.Combine(Folder, "trial.dat")))

                   ' Ended: Free mode.
                   ResetMachine()
                   ' Fifteen days back is one day past the 14-day period, so the hash is valid but
                   ' the trial is over.
                   WriteLicenseFile("trial.dat", TrialMarker(DateTime.UtcNow.AddDays(-15)))
                   Dim ended = LicenseService.GetLicense(True)
                   ' An ended trial drops to the Free mode limits of 3 projects and 2 versions,
                   ' reported through Describe.
                   Assert.Equal("Trial ended: Free mode - 3 projects, 2 EPLAN versions", ended.Describe())

                   ' Tampered: the date no longer matches its hash, so there is no trial.
                   ResetMachine()
                   ' Replacing the year at the start of the date with next year's leaves the hash
                   ' covering a date no longer in the marker.
                   WriteLicenseFile("trial.dat", TrialMarker(DateTime.UtcNow.AddDays(-15)).Replace(DateTime.UtcNow.AddDays(-15).Year & "-", DateTime.UtcNow.Year + 1 & "-"))
                   ' A marker whose hash fails gives TrialExpired rather than a fresh trial, so
                   ' editing the date cannot extend the period.
                   Assert.Equal(LicenseState.TrialExpired, LicenseService.GetLicense(True).State)

                   ' Removing the licence (unregistered) gives Free mode, not a new trial.
                   ResetMachine()
                   ' Only the flag's presence matters here: it is written empty.
                   WriteLicenseFile("license_unregistered.flag", String.Empty)
                   ' Describe names the missing licence as the reason instead of the ended trial,
                   ' with the same Free mode limits.
                   Assert.Equal("Free mode (no license) - 3 projects, 2 EPLAN versions", LicenseService.GetLicense(True).Describe())
               End Sub)
    End Sub

    ''' <summary>
    ''' An expired trial at startup shows a notice, offers the License window, and opens the main
    ''' window with Free mode limits.
    ''' </summary>
    <Fact>
    Public Sub AnEndedTrialStartsInFreeModeWithTheNoticeThatOffersTheLicenseWindow()
        RunSta(Sub()
                   ' Twenty days back is past the 14-day period, so startup sees an expired trial.
                   WriteLicenseFile("trial.dat", TrialMarker(DateTime.UtcNow.AddDays(-20)))
                   ' The License window (titled License, not the main form, with a Close button)
                   ' is cancelled so the test goes on; every other dialog gets Yes, which accepts
                   ' the notice's offer to open that window.
                   Using watcher As New DialogWatcher(Function(dialog) If(dialog.Text = "License" AndAlso Not TypeOf dialog Is MainForm AndAlso FindByText(Of Button)(dialog, "Close") IsNot Nothing, DialogResult.Cancel, DialogResult.Yes)),
                         form = OpenMainForm()
                       ' Pump(500) lets the startup notice and the License window it opens appear
                       ' and be answered before the checks.
                       Pump(500)
                       Assert.Contains("Your trial has expired. The program runs in Free mode (3 projects, 2 EPLAN versions).", watcher.AllText)
                       Assert.Contains("State               TrialExpired", watcher.AllText)
                       ' Free mode shows in the main form as 3 project rows and only 2 enabled
                       ' version fields.
                       Assert.Equal(3, form.ProjectRows.Count)
                       Assert.Equal(2, form.EplanRows.Where(Function(row) row.VersionText.Enabled).Count())
                       ' The shortcut button is hidden in Free mode.
                       Assert.False(form.BTN_DesktopShortcut.Visible)
                       Assert.NotNull(FindByText(Of Label)(form, "Trial ended: Free mode - 3 projects, 2 EPLAN versions"))
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub ABlockedLicenseRefusesEveryStart()
        RunSta(Sub()
                   ' A licence file that is not a signed payload.signature document puts the
                   ' service in Blocked state.
                   WriteLicenseFile("license.lic", "not a license")
                   Dim blocked = LicenseService.GetLicense(True)
                   ' Blocked allows 0 projects and 0 versions, stricter than Free mode's 3 and 2.
                   Assert.Equal({"Blocked", "0", "0"}, {blocked.State.ToString(), blocked.MaxProjects.ToString(), blocked.MaxEplanVersions.ToString()})
                   Assert.Contains("payload.signature", blocked.Problem)
                   Using watcher As New DialogWatcher(Function(dialog) DialogResult.No), form = OpenMainForm()
                       Pump(300)
                       Assert.Contains("The license file of this computer cannot be used", watcher.AllText)
                       ' No project rows at all, matching the zero project limit.
                       Assert.Empty(form.ProjectRows)
                       SelectVersion(form, Install("EPLAN.exe"))
                       ' Each of the three start buttons is tried; Seen is cleared first so a
                       ' message left by the previous button cannot satisfy the next check.
                       For Each start In {form.BTN_Start, form.BTN_StartSelection, form.BTN_StartRecent}
                           watcher.Seen.Clear()
                           start.PerformClick()
                           Assert.Contains("EPLAN was not started because the current license state blocks this operation.", watcher.AllText)
                       Next
                       ' Unregister throws while the licence is blocked.
                       Assert.Throws(Of InvalidOperationException)(Sub() LicenseService.Unregister())
                   End Using
                   ' An unsigned status file is refused.
                   Dim status = Path.Combine(AppData, "status.activation")
                   ' The text has the dotted two-part form but no valid signature, so the import
                   ' must reject it.
                   File.WriteAllText(status, "not.signed")
                   ' The chooser whose title starts with "Import signed" is given the status file;
                   ' every other dialog is confirmed with OK.
                   Using chooser As New DialogWatcher(Function(dialog) If(dialog.Text.StartsWith("Import signed"), ChooseFile(dialog, status), DialogResult.OK))
                       LicensePolicy.ShowStatusImport(Nothing, LicenseService.GetLicenseFile(), "Startup Suite", "1.0.0", LicenseService.GetMachineId())
                       Assert.Contains("Status import failed.", chooser.AllText)
                   End Using
                   ' A receipt without its licence file is blocked too.
                   File.Delete(LicenseService.GetLicenseFile())
                   ' A receipt left beside a deleted licence file counts as a licence removed by
                   ' hand, and Describe reports that.
                   WriteLicenseFile("license.receipt", "key")
                   Assert.Contains("removed outside the license dialog", LicenseService.GetLicense(True).Describe())
               End Sub)
    End Sub

    ''' <summary>
    ''' Every way into activation is tried from the License window, and each refused key must leave
    ''' no licence file and no receipt behind.
    ''' </summary>
    <Fact>
    Public Sub TheLicenseWindowRefusesKeysItCannotVerifyAndWritesNothing()
        RunSta(Sub()
                   Using form = OpenMainForm()
                       Dim keyFile = Path.Combine(AppData, "license.lic")
                       ' A two-part payload.signature string with a trailing line feed: well
                       ' formed, but its signature cannot verify.
                       File.WriteAllText(keyFile, "eyJLaW5kIjoiTGljZW5zZSJ9.AAAA" & vbLf)
                       ' Each step starts when the window that the step before opened is answered.
                       Dim window As Form = Nothing
                       ' The buttons are clicked in this order, one per dialog answered; Close
                       ' ends the sequence.
                       Dim steps As New Queue(Of String)({"Paste key...", "Load .lic file...", "Copy machine ID", "Remove license", "Close"})
                       ' The file chooser gets the key file; the paste prompt, known by its Cancel
                       ' button, gets non-key text; the License window, known by its Close button,
                       ' is remembered so each later answer clicks the next step on it.
                       Using watcher As New DialogWatcher(Function(dialog)
                                                              If dialog.Text = "License file" Then Return ChooseFile(dialog, keyFile)
                                                              If FindByText(Of Button)(dialog, "Cancel") IsNot Nothing Then
                                                                  ' Plain text lacks the payload.signature form, which
                                                                  ' produces the "Expected a signed ... document"
                                                                  ' message.
                                                                  All(Of TextBox)(dialog).Single().Text = "plain text"
                                                                  Return DialogResult.OK
                                                              End If
                                                              If FindByText(Of Button)(dialog, "Close") IsNot Nothing Then window = dialog
                                                              ClickLater(FindByText(Of Button)(window, steps.Dequeue()))
                                                              ' The License window itself gets None so it stays
                                                              ' open for the next step; message boxes and prompts
                                                              ' are closed with OK.
                                                              Return If(dialog Is window, DialogResult.None, DialogResult.OK)
                                                          End Function)
                           FindByText(Of Button)(form, "License...").PerformClick()
                           Pump(300)
                           Dim seen = watcher.AllText
                           Assert.Contains("State               Trial", seen)
                           Assert.Contains("Machine ID          " & LicenseService.GetMachineId(), seen)
                           Assert.Contains("License activation failed.", seen)
                           Assert.Contains("Expected a signed ZenviNor document (payload.signature).", seen)
                           Assert.Contains("Invalid ZenviNor signature.", seen)
                           Assert.Contains("Machine ID copied:", seen)
                           Assert.Contains("No license is activated on this computer.", seen)
                           ' No step may announce a restart, since no key was accepted.
                           Assert.DoesNotContain("restarts now", seen)
                       End Using
                       ' Both the licence file and the receipt must be absent after all the
                       ' refused steps.
                       Assert.False(File.Exists(LicenseService.GetLicenseFile()))
                       Assert.False(File.Exists(Path.Combine(Folder, "license.receipt")))
                       ' RefreshOnline throws because no online host is set up; any exception type
                       ' passes and only its message is checked.
                       Dim online = Assert.ThrowsAny(Of Exception)(Sub() LicensePolicy.RefreshOnline(keyFile, "Startup Suite", "1.0.0", LicenseService.GetMachineId()))
                       Assert.Contains("Online license checks are not configured", online.Message)
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub AboutShowsTheProductTheLicenseAndTheMachineId()
        RunSta(Sub()
                   Using form = OpenMainForm()
                       Dim about As About = Nothing
                       Dim aboutWindows = 0
                       ' Each step starts when the window that the step before opened is answered.
                       Dim steps As New Queue(Of String)({"Copy", "Unregister", "Activate License", "OK"})
                       Using watcher As New DialogWatcher(Function(dialog)
                                                              If TypeOf dialog Is About Then
                                                                  about = DirectCast(dialog, About)
                                                                  ' Counted when About first appears, before any step
                                                                  ' runs.
                                                                  aboutWindows = NativeWindowsOf(about)
                                                              End If
                                                              ' about is set on the first call, when About itself
                                                              ' opens, so the next step is always looked up on the
                                                              ' About window.
                                                              ClickLater(FindByText(Of Button)(about, steps.Dequeue()))
                                                              ' About gets None so it stays open across the steps.
                                                              If dialog Is about Then Return DialogResult.None
                                                              ' The License window opened by Activate License is
                                                              ' cancelled; the copy and unregister messages are
                                                              ' confirmed with OK.
                                                              Return If(dialog.Text = "License" AndAlso FindByText(Of Button)(dialog, "Close") IsNot Nothing, DialogResult.Cancel, DialogResult.OK)
                                                          End Function)
                           FindByText(Of Button)(form, "About...").PerformClick()
                           ' A window property set after the window exists makes Mono leave a second one behind.
                           Assert.Equal(1, aboutWindows)
                           Assert.StartsWith("Startup Suite v1.0.0", about.Label1.Text)
                           Assert.StartsWith("ZenviNor ©", about.Label2.Text)
                           Assert.Contains("Current Machine ID:" & Environment.NewLine & LicenseService.GetMachineId(), about.txtLicense.Text)
                           ' Unregister found no licence to remove, so the fresh trial state shows
                           ' unchanged.
                           Assert.Contains("Trial, 14 day(s) left - 5 projects, 5 EPLAN versions", about.txtLicense.Text)
                           Assert.Equal("https://www.zenvinor.example", about.LinkLabel1.Text)
                           Assert.Contains("License copied to clipboard.", watcher.AllText)
                           ' The Copy step puts exactly the licence box's text on the clipboard.
                           Assert.Equal(about.txtLicense.Text, Clipboard.GetText())
                           Assert.Contains("No license is activated on this computer.", watcher.AllText)
                           Assert.Contains("State               Trial", watcher.AllText)
                       End Using
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub F1OpensTheHelpAndUpdatesReportThatNoHostIsConfigured()
        RunSta(Sub()
                   Using form = OpenMainForm()
                       Using watcher As New DialogWatcher(Function(dialog) DialogResult.Cancel)
                           ' F1 on the main form opens the help; the watcher cancels it once its
                           ' text has been recorded.
                           PressKey(form, Keys.F1)
                           Assert.Contains("Startup Suite - Help", watcher.AllText)
                           Assert.Contains("Purpose and first steps", watcher.AllText)
                           FindByText(Of Button)(form, "Check for updates...").PerformClick()
                           ' Pump lets the update check's message appear before it is looked for.
                           Pump(300)
                           Assert.Contains("Online updates are not configured.", watcher.AllText)
                       End Using
                   End Using
               End Sub)
    End Sub

End Class
