Imports Microsoft.CodeAnalysis
Imports Microsoft.CodeAnalysis.VisualBasic

Public Class StartEplanTests

    ''' <summary>
    ''' Keeps only the lines that begin with "arg: " and cuts those five characters, in their
    ''' recorded order, so "arg: /Variant:Electric P8" becomes "/Variant:Electric P8" and the
    ''' "start: " and "folder: " lines drop out.
    ''' </summary>
    Private Shared Function Args(starts As List(Of String)) As List(Of String)
        Return starts.Where(Function(line) line.StartsWith("arg: ")).Select(Function(line) line.Substring(5)).ToList()
    End Function

    <Fact>
    Public Sub StartWithMostRecentProjectsStartsTheSelectedEplanInItsFolder()
        RunSta(Sub()
                   Using form = OpenMainForm()
                       Dim exe = Install("EPLAN.exe")
                       SelectVersion(form, exe)
                       ' Assert.Equal at the end compares the whole argument list, so with
                       ' MostRecent ticked any argument beyond these two would fail the test.
                       form.RDB_UseLastOpenedProjects_MostRecent.Checked = True
                       form.BTN_Start.PerformClick()
                       Dim starts = WaitForStarts(exe)
                       ' The first two recorded lines must name the started file and a working
                       ' folder equal to the executable's own directory.
                       Assert.Equal({"start: EPLAN.exe", "folder: " & Path.GetDirectoryName(exe)}, starts.Take(2))
                       Assert.Equal({"/Variant:Electric P8", "/UseLastOpenedProjects:1"}, Args(starts))
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub StartSelectedWritesTheProjectScriptNamingEachProject()
        RunSta(Sub()
                   Using form = OpenMainForm()
                       Dim exe = Install("EPLAN.exe")
                       SelectVersion(form, exe)
                       Dim first = CreateProject("Plant A.elk")
                       ' The embedded double quotes make the file name "Plant "B".ell", which the
                       ' script has to escape.
                       Dim second = CreateProject("Plant ""B"".ell")
                       form.AddDiscoveredProjects({first, second}, True)
                       form.BTN_StartSelection.PerformClick()
                       Dim arguments = Args(WaitForStarts(exe))
                       ' After these three arguments the fourth is "/ScriptFile:<path>", and
                       ' cutting the prefix's length leaves the path of the script the start
                       ' wrote.
                       Assert.Equal({"/Variant:Electric P8", "/UseLastOpenedProjects:0", "ExecuteScript"}, arguments.Take(3))
                       Dim script = File.ReadAllText(arguments(3).Substring("/ScriptFile:".Length))
                       ' Inside a Visual Basic string literal a quote is written twice, so the
                       ' second name is expected as Plant ""B"".ell inside the array literal of
                       ' both returned values.
                       Assert.Contains("{""" & first & """, """ & second.Replace("""", """""") & """}", script)
                       Assert.Contains("Public NotInheritable Class WifiSsidReader", script)
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub StartRecentUsesTheProjectHistoryAndMasksThePasswordInTheLaunchLog()
        RunSta(Sub()
                   Using form = OpenMainForm()
                       Dim exe = Install("EPLAN.exe")
                       SelectVersion(form, exe)
                       ' The radio button is set to None, yet the Recent button must still send
                       ' "/UseLastOpenedProjects:1", so the button's mode wins over the radio
                       ' choice.
                       form.RDB_UseLastOpenedProjects_None.Checked = True
                       form.CBX_Password.Checked = True
                       ' The value is pw"1 23 at run time, with a quote and a space in it.
                       form.TXT_Password.Text = "pw""1 23"
                       Dim before = DateTime.Now
                       form.BTN_StartRecent.PerformClick()
                       Dim arguments = Args(WaitForStarts(exe))
                       Assert.Contains("/UseLastOpenedProjects:1", arguments)
                       ' The whole password arrives in one argument, and neither the quote nor the
                       ' space splits it.
                       Assert.Contains("/Password:pw""1 23", arguments)
                       ' Takes the newest launch log in the temp folder by write time and relies
                       ' on this start having written it last.
                       Dim launchLog = New DirectoryInfo(Path.GetTempPath()).GetFiles("ZenviNor_StartupLaunch_*.log").OrderBy(Function(file) file.LastWriteTime).Last()
                       Dim logged = File.ReadAllText(launchLog.FullName)
                       Assert.Contains(exe, logged)
                       ' The log holds the masked form "/Password:"***"", and the next check makes
                       ' sure no piece of the real value after its quote leaked.
                       Assert.Contains("/Password:""***""", logged)
                       Assert.DoesNotContain("1 23", logged)
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub ProDStudioStartsWithItsModuleSwitchAndOneProject()
        RunSta(Sub()
                   Using form = OpenMainForm()
                       Dim exe = Install("CStudio.exe")
                       SelectVersion(form, exe)
                       ' Nothing is passed where other calls pass a version string such as
                       ' "2024.1".
                       Dim project = CreateProject("Harness.hxproj", Nothing)
                       form.AddDiscoveredProjects({project}, True)
                       ' For CStudio.exe the row's label reads "Harness / Cable proD".
                       Assert.Equal("Harness / Cable proD", form.ProjectRows(0).VersionLabel.Text)
                       form.BTN_StartSelection.PerformClick()
                       Dim starts = WaitForStarts(exe)
                       Assert.Equal("start: CStudio.exe", starts(0))
                       ' Only the "/Cable" switch and the single project path are sent, with no
                       ' variant or UseLastOpenedProjects argument.
                       Assert.Equal({"/Cable", project}, Args(starts))
                   End Using
               End Sub)
    End Sub

    ''' <summary>Clicks the button and returns the message the refusal showed; nothing may start.</summary>
    Private Shared Function Refusal(button As Button, exe As String) As String
        ' Every window that opens is answered with OK, so the refusal message cannot block the UI
        ' thread.
        Using watcher As New DialogWatcher(Function(dialog) DialogResult.OK)
            button.PerformClick()
            ' Gives the watcher's 100 ms timer time to see the refusal and answer it.
            Pump(300)
            ' A start would leave starts.log beside the executable, so its absence proves nothing
            ' ran; the watcher's text becomes the failure message.
            Assert.False(File.Exists(Path.Combine(Path.GetDirectoryName(exe), "starts.log")), watcher.AllText)
            Return watcher.AllText
        End Using
    End Function

    ''' <summary>
    ''' The steps share one form and its rows, so each refusal depends on the state the earlier
    ''' steps left behind.
    ''' </summary>
    <Fact>
    Public Sub StartsAreRefusedForInvalidChoices()
        RunSta(Sub()
                   Using form = OpenMainForm()
                       Dim exe = Install("EPLAN.exe")
                       Dim platformProject = CreateProject("Plant.elk")
                       Dim otherProject = CreateProject("Other.elk", "2024.1")
                       Dim proDProject = CreateProject("Cable.hxproj", Nothing)
                       Dim secondProD = CreateProject("Cable2.hxproj", Nothing)

                       ' No version ticked and none derivable from the ticked projects.
                       Find(Of TextBox)(form, "TXT_EPLANVERSION1").Text = exe
                       ' The first project carries no explicit version, while the second is
                       ' created with "2024.1", so the ticked projects disagree and no version can
                       ' be taken from them.
                       form.AddDiscoveredProjects({platformProject, otherProject}, True)
                       Assert.Contains("different EPLAN versions", Refusal(form.BTN_Start, exe))
                       ' In MostRecent mode the ticked projects no longer matter, so the refusal
                       ' turns to the missing version choice.
                       form.RDB_UseLastOpenedProjects_MostRecent.Checked = True
                       Assert.Contains("Select a licensed EPLAN version", Refusal(form.BTN_Start, exe))

                       ' Missing executable, wrong executable name.
                       form.CBX_VERSION1.Checked = True
                       Find(Of TextBox)(form, "TXT_EPLANVERSION1").Text = exe & ".missing"
                       Assert.Contains("does not exist", Refusal(form.BTN_Start, exe))
                       ' An empty file is enough, since the refusal is expected to come from the
                       ' file name alone.
                       Dim notepad = Path.Combine(Path.GetDirectoryName(exe), "notepad.exe")
                       File.WriteAllText(notepad, String.Empty)
                       Find(Of TextBox)(form, "TXT_EPLANVERSION1").Text = notepad
                       Assert.Contains("not notepad.exe", Refusal(form.BTN_Start, exe))
                       Find(Of TextBox)(form, "TXT_EPLANVERSION1").Text = exe

                       ' No ticked project in Selected mode; Recent refused for proD.
                       For Each row In form.ProjectRows
                           row.Check.Checked = False
                       Next
                       Assert.Contains("Select at least one project", Refusal(form.BTN_StartSelection, exe))

                       ' Different directory schemes, quotes in a scheme.
                       form.ProjectRows(0).Check.Checked = True
                       form.ProjectRows(1).Check.Checked = True
                       ' Only row 0 gets a scheme, so the two ticked rows differ.
                       form.ProjectRows(0).PathsScheme = "Scheme A"
                       Assert.Contains("different directory schemes", Refusal(form.BTN_StartSelection, exe))
                       form.ProjectRows(1).Check.Checked = False
                       form.ProjectRows(0).PathsScheme = "Scheme ""A"""
                       Assert.Contains("quotes or control characters", Refusal(form.BTN_StartSelection, exe))
                       form.ProjectRows(0).PathsScheme = String.Empty

                       ' Platform and proD projects mixed, two proD projects, Recent with proD.
                       form.AddDiscoveredProjects({proDProject, secondProD}, True)
                       Assert.Contains("launched separately", Refusal(form.BTN_StartSelection, exe))
                       Dim studio = Path.Combine(Path.GetDirectoryName(exe), "HStudio.exe")
                       ' A copy of the stub under the name HStudio.exe is used as the proD
                       ' executable.
                       File.Copy(exe, studio)
                       Find(Of TextBox)(form, "TXT_EPLANVERSION1").Text = studio
                       ' Unticking both platform rows leaves the two proD projects ticked.
                       form.ProjectRows(0).Check.Checked = False
                       form.ProjectRows(1).Check.Checked = False
                       Assert.Contains("one project at a time", Refusal(form.BTN_StartSelection, studio))
                       ' Start recent is refused for the proD executable whatever rows are ticked.
                       Assert.Contains("Start recent uses EPLAN Platform's project history", Refusal(form.BTN_StartRecent, studio))
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub ThePreviewFollowsTheOptionsAndWritesNoScript()
        RunSta(Sub()
                   Using form = OpenMainForm()
                       ' The preview command changes as soon as the checkbox changes, with no
                       ' button click.
                       form.CBX_Nosplash.Checked = True
                       Assert.Contains("/NoSplash", form.TXT_LiveCommand.Text)
                       form.CBX_Nosplash.Checked = False
                       Assert.DoesNotContain("/NoSplash", form.TXT_LiveCommand.Text)
                       form.AddDiscoveredProjects({CreateProject("Plant.elk")}, True)
                       ' With a ticked project the preview shows the placeholder "[Preview]"
                       ' instead of a script path.
                       Assert.EndsWith("/UseLastOpenedProjects:0 ExecuteScript /ScriptFile:[Preview]", form.TXT_LiveCommand.Text)
                       ' Building the preview must not create the Scripts folder under AppData.
                       Assert.False(Directory.Exists(Path.Combine(AppData, "ZenviNor", "StartupSuite", "Scripts")))
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub TheGeneratedStartupScriptIsOneValidVisualBasicSource()
        RunSta(Sub()
                   Using form = OpenMainForm()
                       Dim exe = Install("EPLAN.exe")
                       SelectVersion(form, exe)
                       form.AddDiscoveredProjects({CreateProject("Plant.elk")}, True)
                       form.BTN_StartSelection.PerformClick()
                       Dim script = File.ReadAllText(Args(WaitForStarts(exe))(3).Substring("/ScriptFile:".Length))
                       ' Only parsing is done, with no compilation, so syntax errors are found but
                       ' unresolved names or types are not.
                       Dim errors = VisualBasicSyntaxTree.ParseText(script).GetDiagnostics().Where(Function(d) d.Severity = DiagnosticSeverity.Error)
                       ' The diagnostics are compared as strings so a failure lists each error.
                       Assert.Empty(errors.Select(Function(d) d.ToString()))
                   End Using
               End Sub)
    End Sub

End Class
