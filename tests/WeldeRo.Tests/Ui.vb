Imports System.Threading
Imports System.Runtime.ExceptionServices

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs the program's forms as the program does, on an STA thread with a message loop, answers
''' the modal windows they open, and gives each test a fresh machine for the program: no licence
''' folder, no trial marker, no settings.
''' </summary>
Friend Module Ui

    ''' <summary>The program's ApplicationData (settings, scripts, Dashboard.ini) for this test run.</summary>
    Friend ReadOnly AppData As String = Path.Combine(Path.GetTempPath(), "weldero-tests-" & Guid.NewGuid().ToString("N"))

    ''' <summary>
    ''' The test run's one UI thread: an STA thread with a message loop, as the program has one, on
    ''' which every test body runs. A thread per test would leave Mono a message queue, windows and
    ''' timers on each dead thread.
    ''' </summary>
    Private _uiLoop As Control
    Private _uiThread As Thread

    Private Function UiLoop() As Control
        If _uiLoop Is Nothing Then
            If _uiThread Is Nothing Then AddHandler AppDomain.CurrentDomain.DomainUnload, AddressOf EndUiLoop
            Dim ready As New ManualResetEventSlim()
            Dim startFailure As ExceptionDispatchInfo = Nothing
            _uiThread = New Thread(Sub()
                                       Try
                                           ' A failure in an event handler fails the test instead of opening Mono's error window.
                                           Application.SetUnhandledExceptionMode(UnhandledExceptionMode.ThrowException, True)
                                           ' Mono opens its display before System.Drawing first does (a first control's
                                           ' font): in that order Mono at times, under load often, cannot open it.
                                           Application.DoEvents()
                                           _uiLoop = New Control()
                                           _uiLoop.CreateControl()
                                       Catch ex As Exception
                                           _uiLoop = Nothing
                                           startFailure = ExceptionDispatchInfo.Capture(ex)
                                       Finally
                                           ready.Set()
                                       End Try
                                       If startFailure Is Nothing Then Application.Run()
                                   End Sub)
            ' A window left open by a failed test must not keep the test run from ending.
            _uiThread.IsBackground = True
            _uiThread.SetApartmentState(ApartmentState.STA)
            _uiThread.Start()
            ready.Wait()
            If startFailure IsNot Nothing Then startFailure.Throw()
        End If
        Return _uiLoop
    End Function

    ''' <summary>
    ''' Ends the UI thread, closing its windows, before the test run's domain unloads: no window or
    ''' timer of it may still work while Mono finalizes their fonts and graphics.
    ''' </summary>
    Private Sub EndUiLoop(sender As Object, e As EventArgs)
        If _uiLoop Is Nothing Then Return
        _uiLoop.BeginInvoke(New Action(AddressOf Application.ExitThread))
        _uiThread.Join(TimeSpan.FromSeconds(10))
    End Sub

    ''' <summary>Fresh machine state; runs the body on the UI thread and rethrows its failure.</summary>
    Friend Sub RunSta(body As Action)
        Dim failure As ExceptionDispatchInfo = Nothing
        Dim finished As New ManualResetEventSlim()
        UiLoop().BeginInvoke(New Action(Sub()
                                            Try
                                                ResetMachine()
                                                body()
                                            Catch ex As Exception
                                                failure = ExceptionDispatchInfo.Capture(ex)
                                            Finally
                                                finished.Set()
                                            End Try
                                        End Sub))
        Try
            If Not finished.Wait(TimeSpan.FromSeconds(90)) Then
                ' The stuck thread is left behind; the next test gets a UI thread of its own.
                _uiLoop = Nothing
                Throw New TimeoutException("The test's window is still open (an unanswered dialog?).")
            End If
            If failure IsNot Nothing Then failure.Throw()
        Finally
            ' The test's projects and installs must not stay behind for a later search of this machine.
            If Directory.Exists(AppData) Then Directory.Delete(AppData, True)
        End Try
    End Sub

    Friend Sub ResetMachine()
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", AppData)
        Environment.SetEnvironmentVariable("XDG_DESKTOP_DIR", Path.Combine(AppData, "Desktop"))
        ' My.Settings keeps its user.config there; a Reset under Mono reads that file back.
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", AppData)
        If Directory.Exists(AppData) Then Directory.Delete(AppData, True)
        Directory.CreateDirectory(Path.Combine(AppData, "Desktop"))
        Dim licenseFolder = LicenseService.GetLicenseFolder()
        If Directory.Exists(licenseFolder) Then Directory.Delete(licenseFolder, True)
        Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree("Software\ZenviNor", False)
        WeldeRo.My.MySettings.Default.Reset()
    End Sub

    ''' <summary>The main window, created, loaded and shown as the program starts it.</summary>
    Friend Function OpenMainForm() As MainForm
        Dim form As New MainForm()
        form.Show()
        Pump()
        Return form
    End Function

    ''' <summary>Lets the message loop run for a while.</summary>
    Friend Sub Pump(Optional milliseconds As Integer = 200)
        Dim until = DateTime.UtcNow.AddMilliseconds(milliseconds)
        Do
            Application.DoEvents()
            Thread.Sleep(10)
        Loop While DateTime.UtcNow < until
    End Sub

    ''' <summary>
    ''' The open forms of every thread, read under the lock Mono takes while the status window's
    ''' thread adds or removes its form.
    ''' </summary>
    Friend Function OpenFormsNow() As List(Of Form)
        SyncLock Application.OpenForms
            Return Application.OpenForms.Cast(Of Form)().ToList()
        End SyncLock
    End Function

    Friend Function Find(Of T As Control)(root As Control, name As String) As T
        Return DirectCast(root.Controls.Find(name, True).Single(), T)
    End Function

    ''' <summary>The first control below root of type T whose text is the given one.</summary>
    Friend Function FindByText(Of T As Control)(root As Control, text As String) As T
        For Each child As Control In root.Controls
            If TypeOf child Is T AndAlso child.Text = text Then Return DirectCast(child, T)
            Dim inner = FindByText(Of T)(child, text)
            If inner IsNot Nothing Then Return inner
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Answers every window that opens while it runs: the answer gets the window and may work
    ''' in it; the result it returns (None to leave the window open) closes it. Seen lists each
    ''' window's caption and texts.
    ''' </summary>
    Friend Class DialogWatcher
        Implements IDisposable

        Public ReadOnly Seen As New List(Of String)
        Private ReadOnly _known As New HashSet(Of Form)
        Private ReadOnly _timer As New System.Windows.Forms.Timer With {.Interval = 100}
        Private ReadOnly _answer As Func(Of Form, DialogResult)

        Public Sub New(answer As Func(Of Form, DialogResult))
            _answer = answer
            _known.UnionWith(OpenFormsNow())
            AddHandler _timer.Tick, AddressOf Tick
            _timer.Start()
        End Sub

        Private Sub Tick(sender As Object, e As EventArgs)
            For Each form In OpenFormsNow()
                If _known.Contains(form) OrElse form.IsDisposed OrElse Not form.Visible OrElse form.InvokeRequired Then Continue For
                _known.Add(form)
                Seen.Add(Describe(form))
                ' Answered from a one-shot timer, so this one stays free to answer the windows that
                ' an answer opens in turn (Mono never re-enters a busy timer).
                Dim once As New System.Windows.Forms.Timer With {.Interval = 1}
                AddHandler once.Tick, Sub()
                                          once.Dispose()
                                          Dim result = _answer(form)
                                          If result <> DialogResult.None Then form.DialogResult = result
                                      End Sub
                once.Start()
            Next
        End Sub

        Public ReadOnly Property AllText As String
            Get
                Return String.Join(Environment.NewLine, Seen)
            End Get
        End Property

        Public Sub Dispose() Implements IDisposable.Dispose
            _timer.Dispose()
        End Sub
    End Class

    ''' <summary>Every control of type T below root, parents before their children.</summary>
    Friend Function All(Of T As Control)(root As Control) As List(Of T)
        Dim found As New List(Of T)
        For Each child As Control In root.Controls
            If TypeOf child Is T Then found.Add(DirectCast(child, T))
            found.AddRange(All(Of T)(child))
        Next
        Return found
    End Function

    ''' <summary>A key press as the form's KeyDown handlers see it.</summary>
    Friend Sub PressKey(form As Control, keyData As Keys)
        GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(form, {New KeyEventArgs(keyData)})
    End Sub

    ''' <summary>Answers Mono's open or save file dialog with the given file.</summary>
    Friend Function ChooseFile(dialog As Form, fileName As String) As DialogResult
        All(Of ComboBox)(dialog)(1).Text = fileName
        All(Of Button)(dialog).First(Function(button) button.Text = "Save" OrElse button.Text = "Open").PerformClick()
        Return DialogResult.None
    End Function

    ''' <summary>
    ''' Clicks from the button's own message loop: a window the click opens is then answered too
    ''' (Mono answers no window that opens inside an answer).
    ''' </summary>
    Friend Function ClickLater(button As Button) As DialogResult
        button.BeginInvoke(New Action(AddressOf button.PerformClick))
        Return DialogResult.None
    End Function

    ''' <summary>Caption, message (Mono's message box keeps it in a field) and every control text.</summary>
    Friend Function Describe(form As Form) As String
        Dim parts As New List(Of String) From {form.Text}
        For Each field In form.GetType().GetFields(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
            If field.FieldType Is GetType(String) Then parts.Add(CStr(field.GetValue(form)))
        Next
        AddTexts(form, parts)
        Return String.Join(" | ", parts.Where(Function(part) Not String.IsNullOrEmpty(part)))
    End Function

    Private Sub AddTexts(root As Control, parts As List(Of String))
        For Each child As Control In root.Controls
            parts.Add(child.Text)
            AddTexts(child, parts)
        Next
    End Sub

End Module
