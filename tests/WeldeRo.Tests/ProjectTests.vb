Imports System.Threading

''' <summary>
''' Exercises the main window's project rows: assigning by browsing, project info, row options, bulk
''' adding under the licence limit, settings kept across starts, and the folder search.
''' </summary>
Public Class ProjectTests

    <Fact>
    Public Sub BrowseAssignsTheProjectWithItsVersionLabel()
        RunSta(Sub()
                   Using form = OpenMainForm()
                       ' The second argument is the version the row's label is expected to show.
                       Dim project = CreateProject("Plant7.elk", "2025.0.3")
                       Using watcher As New DialogWatcher(Function(dialog) ChooseFile(dialog, project))
                           ' Index 1 is the second row; the file chooser answers with the new
                           ' project.
                           form.ProjectRows(1).Browse.PerformClick()
                       End Using
                       Dim row = form.ProjectRows(1)
                       ' The row keeps the full path in its text box and Tag, shows only the file
                       ' name on its checkbox, and shows the version on its label.
                       Assert.Equal({project, project, "Plant7.elk", "2025.0.3"}, {row.Text.Text, CStr(row.Text.Tag), row.Check.Text, row.VersionLabel.Text})
                       ' The checkbox tooltip carries the full path that the checkbox text leaves
                       ' out.
                       Assert.Equal(project, form.ToolTip_Main.GetToolTip(row.Check))
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub ProjectInfoShowsTheFieldsOfProjectinfoXml()
        RunSta(Sub()
                   Using form = OpenMainForm()
                       Dim project = CreateProject("Plant.elk")
                       ' Projectinfo.xml sits in the .edb folder beside the .elk; the creation
                       ' time is stored as Unix seconds and shown as a formatted date.
                       File.WriteAllText(Path.Combine(Path.GetDirectoryName(project), "Plant.edb", "Projectinfo.xml"),
                           "<EplanPxfRoot><Property id=""10043"">2025.0.3</Property><Property id=""10021"">1700000000</Property>" &
                           "<Property id=""10902"">2</Property><Property id=""10009"">Plant.elk</Property><Property id=""10015"">ACME</Property></EplanPxfRoot>")
                       ' False leaves the rows unticked; the second project has the other format
                       ' and no info, and the third row stays empty.
                       form.AddDiscoveredProjects({project, CreateProject("Loom.hxproj", Nothing)}, False)
                       Dim fields As String() = Nothing
                       Using watcher As New DialogWatcher(Function(dialog)
                                                              Dim info = TryCast(dialog, Project_Info)
                                                              ' The fields are copied while the dialog is still
                                                              ' open, before it is answered and closed.
                                                              If info IsNot Nothing Then fields = {info.TXT_ProjectCreationDate.Text, info.TXT_ProjectType.Text, info.TXT_ProjectExtension.Text, info.TXT_ClientName.Text, info.TXT_EplanVersion.Text, info.TXT_ProjectCreator.Text}
                                                              Return DialogResult.OK
                                                          End Function)
                           form.ProjectRows(0).Info.PerformClick()
                           ' No creator property is in the XML, so that field reads "Not found";
                           ' type 2 and the .elk extension get their descriptive text.
                           Assert.Equal({"2023-11-14 22:13:20", "2 - Macro Project", ".elk - Standard EPLAN project", "ACME", "2025.0.3", "Not found"}, fields)
                           form.ProjectRows(1).Info.PerformClick()
                           Assert.Contains("Harness / Cable proD project:", watcher.AllText)
                           form.ProjectRows(2).Info.PerformClick()
                           ' An empty row gives a message naming the row by its 1-based number.
                           Assert.Contains("No project path specified for Project 3.", watcher.AllText)
                       End Using
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub OptionsSetTheDirectorySchemeAndRemoveTheProjectWithoutDeletingIt()
        RunSta(Sub()
                   Using form = OpenMainForm()
                       Dim project = CreateProject("Plant.elk")
                       form.AddDiscoveredProjects({project}, True)
                       Dim row = form.ProjectRows(0)
                       ' A scheme containing quotes, which must be refused.
                       Dim scheme = "Scheme ""A"""
                       ' The options dialog gets the current scheme and Save, or "Remove from
                       ' list" once scheme is Nothing; the validation message cancels the options
                       ' dialog; anything else, such as the removal confirmation, gets Yes.
                       Using watcher As New DialogWatcher(Function(dialog)
                                                              Select Case dialog.Text
                                                                  Case "Project options"
                                                                      All(Of TextBox)(dialog).Single().Text = scheme
                                                                      Return ClickLater(FindByText(Of Button)(dialog, If(scheme Is Nothing, "Remove from list", "Save")))
                                                                  Case "Directory scheme"
                                                                      ' The options dialog is still open behind the
                                                                      ' message, so its DialogResult is set to Cancel from
                                                                      ' here to close it without a change.
                                                                      Application.OpenForms.OfType(Of ProjectOptionsDialog)().Single().DialogResult = DialogResult.Cancel
                                                                      Return DialogResult.OK
                                                                  Case Else
                                                                      Return DialogResult.Yes
                                                              End Select
                                                          End Function)
                           row.Options.PerformClick()
                           Assert.Contains("cannot contain quotes or control characters", watcher.AllText)
                           ' An empty scheme after the refusal shows nothing was stored.
                           Assert.Equal("", row.PathsScheme)
                           scheme = " Site B "
                           row.Options.PerformClick()
                           ' Surrounding spaces are trimmed before the scheme is kept.
                           Assert.Equal("Site B", row.PathsScheme)
                           ' The kept scheme goes into the live command line as a quoted
                           ' PathsScheme argument.
                           Assert.Contains("/PathsScheme:""Site B""", form.TXT_LiveCommand.Text)
                           scheme = Nothing
                           row.Options.PerformClick()
                       End Using
                       ' Removal clears the text, name and scheme and unticks the row.
                       Assert.Equal({"", "", "", "False"}, {row.Text.Text, row.Check.Text, row.PathsScheme, row.Check.Checked.ToString()})
                       ' The file stays on disk; removal only takes it off the list.
                       Assert.True(File.Exists(project))
                       ' The removed project can be listed again.
                       form.AddDiscoveredProjects({project}, False)
                       ' The cleared row is the first free one, so the project is listed again in
                       ' the same row.
                       Assert.Equal(project, row.Text.Text)
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub FolderSearchResultsGoIntoFreeRowsWithDuplicatesAndTheLimitReported()
        RunSta(Sub()
                   Using form = OpenMainForm()
                       Dim folder = Path.Combine(AppData, "Desktop")
                       Dim listed = CreateProject("B Listed.elk")
                       form.AddDiscoveredProjects({listed}, False)
                       ' Six more projects, including .ell and .hxproj, so the search finds seven
                       ' together with the listed one.
                       For Each name In {"A.elk", "C.ell", "D.hxproj", "E.elk", "F.elk", "G.elk"}
                           CreateProject(name, Nothing)
                       Next
                       ' A file that is not a project, which the search must ignore.
                       File.WriteAllText(Path.Combine(folder, "Projects", "notes.txt"), String.Empty)
                       ' What "Add from folder..." does with the ticked results of its search dialog (the
                       ' dialog's async search needs the program's single UI thread, which tests do not keep).
                       Dim found = ProjectService.SearchProjects({folder}, Threading.CancellationToken.None, Nothing).Projects
                       ' Results come back in file-name order, so "B Listed" falls between A and
                       ' C.
                       Assert.Equal({"A.elk", "B Listed.elk", "C.ell", "D.hxproj", "E.elk", "F.elk", "G.elk"}, found.Select(Function(item) Path.GetFileName(item)))
                       Using watcher As New DialogWatcher(Function(dialog) DialogResult.OK)
                           ' The licence allows 5 rows and "B Listed" already holds one, so A, C,
                           ' D and E fill four and F and G are refused: 7 found = 4 added + 1
                           ' already listed + 2 not added.
                           form.AddDiscoveredProjects(found, True)
                           Pump()
                           Assert.Contains("2 project(s) could not be added: all 5 licensed project slots are occupied", watcher.AllText)
                       End Using
                       Assert.Equal({"B Listed.elk", "A.elk", "C.ell", "D.hxproj", "E.elk"}, form.ProjectRows.Select(Function(row) row.Check.Text))
                       ' "B Listed" keeps its earlier unticked state; only the newly added rows
                       ' are ticked.
                       Assert.Equal({False, True, True, True, True}, form.ProjectRows.Select(Function(row) row.Check.Checked))
                       ' Adding ticked rows switches the projects mode to Selected.
                       Assert.True(form.RDB_UseLastOpenedProjects_Selected.Checked)
                       Assert.Contains(All(Of Label)(form), Function(label) label.Text.EndsWith("Added 4; already listed 1; not added 2 (license allows 5 projects)."))
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub SettingsAreSavedOnCloseAndReadBackAtTheNextStart()
        RunSta(Sub()
                   Dim project = CreateProject("Plant.elk")
                   Using form = OpenMainForm()
                       form.AddDiscoveredProjects({project}, True)
                       form.ProjectRows(0).PathsScheme = "Site B"
                       form.CBX_Nosplash.Checked = True
                       form.TXT_CustomArgument.Text = "Custom:1"
                       Find(Of TextBox)(form, "TXT_EPLANVERSIONNAME2").Text = "EPLAN 2025"
                       form.WifiWorkspaces("Lab") = "Lab workspace"
                       form.RDB_UseLastOpenedProjects_None.Checked = True
                       ' An unnamed checkbox, saved first, does not keep the named ones from loading.
                       Dim unnamed As New CheckBox()
                       form.Controls.Add(unnamed)
                       form.Controls.SetChildIndex(unnamed, 0)
                       ' Closing saves the settings, and the second form reads them back.
                       form.Close()
                   End Using
                   ' Choosing the None mode is stored as 0.
                   Assert.Equal(0, WeldeRo.My.MySettings.Default.UseLastOpenedProjects)
                   ' No temporary file may remain beside the config file after saving.
                   Assert.Empty(Directory.GetFiles(Path.GetDirectoryName(ConfigurationService.GetConfigFilePath()), "*.tmp"))
                   Using form = OpenMainForm()
                       Dim row = form.ProjectRows(0)
                       Assert.Equal({project, "Site B", "True", "2025.0.3"}, {CStr(row.Text.Tag), row.PathsScheme, row.Check.Checked.ToString(), row.VersionLabel.Text})
                       Assert.True(form.CBX_Nosplash.Checked)
                       Assert.Equal("Custom:1", form.TXT_CustomArgument.Text)
                       ' The name typed into TXT_EPLANVERSIONNAME2 comes back as the text of
                       ' CBX_VERSION2.
                       Assert.Equal("EPLAN 2025", form.CBX_VERSION2.Text)
                       Assert.Equal("Lab workspace", form.WifiWorkspaces("Lab"))
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub ProjectsModeAndCompanyAreSelectedAgainAtTheNextStart()
        ' Two company files give the combo box at least two entries, so index 1 is a real choice.
        Dim cfg = CreateCfgFolder("COMPANY.BASIC.XLK", "COMPANY.BASIC.Plant.XLK")
        Try
            RunSta(Sub()
                       Dim company As String
                       Using form = OpenMainForm()
                           form.RDB_UseLastOpenedProjects_Selected.Checked = True
                           form.CBX_Company.Checked = True
                           ' Not the first entry, which a start without a saved company selects.
                           company = CStr(form.CBB_Company.Items(1))
                           form.CBB_Company.SelectedItem = company
                           form.Close()
                       End Using
                       Using form = OpenMainForm()
                           Assert.True(form.RDB_UseLastOpenedProjects_Selected.Checked)
                           Assert.Equal(company, form.CBB_Company.SelectedItem)
                       End Using
                   End Sub)
        Finally
            ' The folder is removed even when the run fails.
            Directory.Delete(cfg, True)
        End Try
    End Sub

    <Fact>
    Public Sub AnInvalidStoredProjectsModeFallsBackToMostRecentAndIsRewritten()
        RunSta(Sub()
                   ' 7 is not a valid mode, so startup must fall back to MostRecent and store 1.
                   WeldeRo.My.MySettings.Default.UseLastOpenedProjects = 7
                   Using form = OpenMainForm()
                       Assert.True(form.RDB_UseLastOpenedProjects_MostRecent.Checked)
                       Assert.Equal(1, WeldeRo.My.MySettings.Default.UseLastOpenedProjects)
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub VersionLabelsCoverEveryProjectinfoVariant()
        RunSta(Sub()
                   Using form = OpenMainForm()
                       Dim noInfo = CreateProject("NoInfo.elk", Nothing)
                       Dim noVersion = CreateProject("NoVersion.elk", "")
                       Dim broken = CreateProject("Broken.elk")
                       ' A Projectinfo.xml that is not XML gives "Error" on the label.
                       File.WriteAllText(Path.Combine(Path.GetDirectoryName(broken), "Broken.edb", "Projectinfo.xml"), "<not xml")
                       form.AddDiscoveredProjects({noInfo, noVersion, broken, CreateProject("Loom.hxproj", Nothing)}, False)
                       ' Four projects and five labels: no info, empty version, unreadable XML,
                       ' the other format, then the empty fifth row with a blank label.
                       Assert.Equal({"No Project info", "Version not found", "Error", "Harness / Cable proD", ""}, form.ProjectRows.Select(Function(row) row.VersionLabel.Text))
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub SearchSkipsLinksAndStopsWhenCancelled()
        ' A unique folder under temp so repeated runs do not share files.
        Dim root = Path.Combine(Path.GetTempPath(), "weldero-search-" & Guid.NewGuid().ToString("N"))
        Try
            Directory.CreateDirectory(Path.Combine(root, "Sub"))
            File.WriteAllText(Path.Combine(root, "Sub", "Plant.ELK"), String.Empty)
            ' .elp is not picked up, while the .ELK inside Sub is, so extension matching ignores
            ' case.
            File.WriteAllText(Path.Combine(root, "Plant.elp"), String.Empty)
            ' ln -s makes a directory symbolic link, which the search counts as a reparse point
            ' and skips.
            Process.Start("ln", "-s """ & Path.Combine(root, "Sub") & """ """ & Path.Combine(root, "Link") & """").WaitForExit()
            ' The root is given twice, yet the result holds the project once.
            Dim result = ProjectService.SearchProjects({root, root}, CancellationToken.None, Nothing)
            Assert.Equal({Path.Combine(root, "Sub", "Plant.ELK")}, result.Projects)
            ' The one skip is the link.
            Assert.Equal(1, result.SkippedCount)
            ' Each skip is logged with its reason and path.
            Assert.Contains("SKIP reparse/offline: " & Path.Combine(root, "Link"), File.ReadAllText(result.LogFile))
            Using cancelled As New CancellationTokenSource()
                ' Cancelled before the search starts, so it throws at once.
                cancelled.Cancel()
                Assert.Throws(Of OperationCanceledException)(Function() ProjectService.SearchProjects({root}, cancelled.Token, Nothing))
            End Using
        Finally
            Directory.Delete(root, True)
        End Try
    End Sub

End Class
