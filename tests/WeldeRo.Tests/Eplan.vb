Imports System.Threading

''' <summary>Installs the EPLAN stand-in for a test and reads what its starts recorded.</summary>
Friend Module Eplan

    ''' <summary>Copies the stand-in as exeName into a fresh "Program Files"-like folder; returns its path.</summary>
    Friend Function Install(exeName As String) As String
        Dim folder = Path.Combine(AppData, "EPLAN " & Guid.NewGuid().ToString("N").Substring(0, 6), "Bin")
        Directory.CreateDirectory(folder)
        Dim target = Path.Combine(folder, exeName)
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "EPLAN.exe"), target)
        Return target
    End Function

    ''' <summary>Puts the executable into version slot 1 of the main window and ticks it.</summary>
    Friend Sub SelectVersion(form As MainForm, exePath As String)
        Find(Of TextBox)(form, "TXT_EPLANVERSION1").Text = exePath
        form.CBX_VERSION1.Checked = True
    End Sub

    ''' <summary>Closes the status window that follows the start, then waits (running the loop) for the stand-in's record of its starts.</summary>
    Friend Function WaitForStarts(exePath As String) As List(Of String)
        CloseStatusWindow()
        Dim log = Path.Combine(Path.GetDirectoryName(exePath), "starts.log")
        Dim until = DateTime.UtcNow.AddSeconds(20)
        While Not File.Exists(log) AndAlso DateTime.UtcNow < until
            Pump(100)
        End While
        Return If(File.Exists(log), File.ReadAllLines(log).ToList(), New List(Of String)())
    End Function

    ''' <summary>An EPLAN project file with its Projectinfo.xml carrying the version.</summary>
    Friend Function CreateProject(name As String, Optional version As String = "2025.0.3") As String
        Dim folder = Path.Combine(AppData, "Desktop", "Projects")
        Directory.CreateDirectory(Path.Combine(folder, Path.GetFileNameWithoutExtension(name) & ".edb"))
        Dim projectPath = Path.Combine(folder, name)
        File.WriteAllText(projectPath, String.Empty)
        If version IsNot Nothing Then
            File.WriteAllText(Path.Combine(folder, Path.GetFileNameWithoutExtension(name) & ".edb", "Projectinfo.xml"),
                "<?xml version=""1.0""?><EplanPxfRoot><Property id=""10043"">" & version & "</Property></EplanPxfRoot>")
        End If
        Return projectPath
    End Function

    ''' <summary>EPLAN's Cfg folder holding the given empty files; returns its path.</summary>
    Friend Function CreateCfgFolder(ParamArray fileNames As String()) As String
        ' Under Mono the whole Windows path is one folder name in the working directory.
        Dim cfg = Path.Combine(Environment.CurrentDirectory, "C:\Users\Public\EPLAN\Settings\2026\Electric P8\2026.0.3\x64\Cfg\")
        Directory.CreateDirectory(cfg)
        For Each name In fileNames
            File.WriteAllText(Path.Combine(cfg, name), String.Empty)
        Next
        Return cfg
    End Function

    ''' <summary>
    ''' Closes the auto-closing status window that follows a start on its own thread (under Mono
    ''' its modal loop would keep the main window disabled for 30 s) and waits for that thread to
    ''' end. Meanwhile the test's thread runs no loop: Mono draws text through one Pango font map,
    ''' which two threads must not use at once.
    ''' </summary>
    Friend Sub CloseStatusWindow()
        Dim until = DateTime.UtcNow.AddSeconds(10)
        Do
            Dim status = OpenFormsNow().OfType(Of Forms.AutoClosingMessageBox)().FirstOrDefault()
            If status IsNot Nothing AndAlso status.IsHandleCreated Then
                ' The status window's own loop runs this once the window is shown.
                Dim statusThread As Thread = Nothing
                Dim shown = status.BeginInvoke(New Action(Sub() statusThread = Thread.CurrentThread))
                If Not shown.AsyncWaitHandle.WaitOne(TimeSpan.FromSeconds(10)) Then Throw New TimeoutException("The status window's loop did not run.")
                status.BeginInvoke(New Action(AddressOf status.Close))
                If Not statusThread.Join(TimeSpan.FromSeconds(10)) Then Throw New TimeoutException("The status window did not close.")
                Pump()
                Return
            End If
            Thread.Sleep(50)
        Loop While DateTime.UtcNow < until
        Throw New TimeoutException("No status window after the start.")
    End Sub

End Module
