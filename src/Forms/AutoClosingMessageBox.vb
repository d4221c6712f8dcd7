' Shows a topmost status dialog whose message lines are coloured by pattern, counts down once per
' second and closes itself when the count runs out. A second timer polls every 200 ms for a
' running process named after the first line of the startup command, and closes the dialog early
' once that process has a main window, unless the checkbox is ticked. The constructor builds the
' layout and text but starts neither timer. ShowAutoClosingMessageBox starts both, shows the
' dialog modally and disposes it afterwards. Both close paths stop both timers before calling
' Close.
Imports System.Windows.Forms
Imports System.Drawing

Namespace Forms
Partial Public Class AutoClosingMessageBox
    Inherits Form

    Private WithEvents closeTimer As Timer
    Private WithEvents eplanCheckTimer As Timer
    ''' <summary>
    ''' Starts at durationSeconds and drops by one per tick; the form closes on the tick that brings
    ''' it to zero or below, so 5 closes after about five seconds and 0 or a negative value closes
    ''' on the first tick.
    ''' </summary>
    Private remainingSeconds As Integer
    ''' <summary>
    ''' Latches: once set it is never cleared, so later check ticks return at once without looking
    ''' up processes.
    ''' </summary>
    Private eplanWindowDetected As Boolean = False
    Private startupCommand As String = String.Empty

    Public Sub New(message As String, durationSeconds As Integer, Optional completeStartupCommand As String = "")
        Me.Text = "EPLAN Status"
        Me.Width = 850
        Me.Height = 800
        Me.BackColor = ZenvinorUiTheme.WindowBackColor
        Me.FormBorderStyle = FormBorderStyle.FixedToolWindow
        Me.ControlBox = False
        Me.ShowInTaskbar = False
        Me.TopMost = True
        
        ' Store startup command for later use
        startupCommand = completeStartupCommand

        ' Position window in lower right corner of primary monitor
        Dim screenBounds As Rectangle = Screen.PrimaryScreen.WorkingArea
        ' Keeps a 15 pixel margin from the working area's right and bottom edges; with a working
        ' area ending at x 1920 the form's left edge is 1920 - 850 - 15 = 1055.
        Me.Left = screenBounds.Right - Me.Width - 15
        Me.Top = screenBounds.Bottom - Me.Height - 15

        ' Countdown label at top
        lblCountdown = New Label()
        lblCountdown.AutoSize = False
        lblCountdown.Location = New Point(15, 10)
        lblCountdown.Width = Me.Width - 45
        lblCountdown.Height = 50
        lblCountdown.Font = New Font("Consolas", 14, FontStyle.Bold)
        lblCountdown.ForeColor = ZenvinorUiTheme.AccentHoverColor
        lblCountdown.TextAlign = System.Drawing.ContentAlignment.TopCenter
        lblCountdown.Padding = New Padding(5)
        ' The tick handler later replaces this text with a singular-aware version that also
        ' mentions EPLAN opening; this first text is always plural.
        lblCountdown.Text = $"⏱ Closing in {durationSeconds} seconds..."

        ' Rich text display in center
        richTextBox = New RichTextBox()
        richTextBox.Location = New Point(15, 65)
        richTextBox.Width = Me.Width - 45
        ' 800 - 160 = 640 pixels tall, so the box spans y 65 to 705 and leaves room for the
        ' checkbox at y 715.
        richTextBox.Height = Me.Height - 160
        richTextBox.BorderStyle = BorderStyle.None
        richTextBox.ReadOnly = True
        richTextBox.Font = New Font("Consolas", 10, FontStyle.Regular)
        richTextBox.ForeColor = ZenvinorUiTheme.TextColor
        richTextBox.BackColor = ZenvinorUiTheme.InputBackColor
        richTextBox.WordWrap = True

        ' Checkbox for override
        chkOverrideAutoClose = New CheckBox()
        chkOverrideAutoClose.Location = New Point(15, Me.Height - 85)
        chkOverrideAutoClose.Width = Me.Width - 45
        chkOverrideAutoClose.Height = 30
        chkOverrideAutoClose.Font = New Font("Consolas", 10, FontStyle.Regular)
        chkOverrideAutoClose.ForeColor = ZenvinorUiTheme.TextColor
        chkOverrideAutoClose.BackColor = ZenvinorUiTheme.WindowBackColor
        chkOverrideAutoClose.Text = "☑ Wait for timer to finish (do not close when EPLAN opens)"
        chkOverrideAutoClose.TextAlign = ContentAlignment.MiddleLeft
        chkOverrideAutoClose.Checked = False

        ' Parse message and add formatted text
        ParseAndColorizeMessage(message)

        ' Add controls to form
        Me.Controls.Add(lblCountdown)
        Me.Controls.Add(richTextBox)
        Me.Controls.Add(chkOverrideAutoClose)

        ' Add brand label at bottom left
        Dim brandLabel As Label = ZenvinorUiTheme.CreateBrandLabel()
        ' The checkbox ends at 715 + 30 = 745, so the brand label sits at y 747.
        brandLabel.Location = New Point(18, chkOverrideAutoClose.Bottom + 2)
        Me.Controls.Add(brandLabel)

        remainingSeconds = durationSeconds
        closeTimer = New Timer()
        ' Neither timer is started here; ShowAutoClosingMessageBox starts them just before
        ' ShowDialog.
        closeTimer.Interval = 1000 ' 1 second

        ' Initialize EPLAN window check timer (checks every 200ms)
        eplanCheckTimer = New Timer()
        eplanCheckTimer.Interval = 200

        ' The check timer is wired here, while closeTimer is wired by the Handles clause on
        ' CloseTimer_Tick.
        AddHandler eplanCheckTimer.Tick, AddressOf EplanCheckTimer_Tick
    End Sub

    ''' <summary>
    ''' Splits only on Environment.NewLine, so a message using bare line feeds is treated as one
    ''' line. Each line takes the first matching branch in the order written; for example "Selected
    ''' ✓ Enabled" is styled by the Enabled branch, not the Selected branch.
    ''' </summary>
    Private Sub ParseAndColorizeMessage(message As String)
        ' Split message by lines to identify patterns
        Dim lines As String() = message.Split(New String() {Environment.NewLine}, StringSplitOptions.None)
        
        For Each line As String In lines
            ' Check if this is an empty line
            If String.IsNullOrWhiteSpace(line) Then
                richTextBox.AppendText(Environment.NewLine)
                Continue For
            End If
            
            ' Check for Enabled/Disabled status patterns
            If line.Contains("✓ Enabled") Then
                ' Split and color the ✓ symbol in the success color
                Dim beforeSymbol As String = line.Substring(0, line.IndexOf("✓"))
                ' IndexOf finds the first ✓ in the line, so everything from that symbol to the end
                ' of the line is drawn bold in the success colour.
                Dim symbolAndAfter As String = line.Substring(line.IndexOf("✓"))
                
                ' RichTextBox applies the current SelectionColor and SelectionFont to the text
                ' appended next, so each style is set before its AppendText.
                richTextBox.SelectionColor = ZenvinorUiTheme.TextColor
                richTextBox.AppendText(beforeSymbol)
                richTextBox.SelectionColor = ZenvinorUiTheme.SuccessColor
                richTextBox.SelectionFont = New Font("Consolas", 10, FontStyle.Bold)
                richTextBox.AppendText(symbolAndAfter)
                ' Resetting to the regular font keeps the newline and later lines from staying
                ' bold; the colour is not reset, because every non-empty branch sets its own
                ' colour first.
                richTextBox.SelectionFont = New Font("Consolas", 10, FontStyle.Regular)
                richTextBox.AppendText(Environment.NewLine)
            ElseIf line.Contains("✗ Disabled") Then
                ' Split and color the ✗ symbol in the error color
                Dim beforeSymbol As String = line.Substring(0, line.IndexOf("✗"))
                Dim symbolAndAfter As String = line.Substring(line.IndexOf("✗"))
                
                richTextBox.SelectionColor = ZenvinorUiTheme.TextColor
                richTextBox.AppendText(beforeSymbol)
                richTextBox.SelectionColor = ZenvinorUiTheme.ErrorColor
                richTextBox.SelectionFont = New Font("Consolas", 10, FontStyle.Bold)
                richTextBox.AppendText(symbolAndAfter)
                richTextBox.SelectionFont = New Font("Consolas", 10, FontStyle.Regular)
                richTextBox.AppendText(Environment.NewLine)
            ElseIf line.StartsWith("━━━") Then
                ' Separator line - color it in the accent color
                richTextBox.SelectionColor = ZenvinorUiTheme.AccentHoverColor
                richTextBox.SelectionFont = New Font("Consolas", 10, FontStyle.Bold)
                richTextBox.AppendText(line)
                richTextBox.SelectionFont = New Font("Consolas", 10, FontStyle.Regular)
                richTextBox.AppendText(Environment.NewLine)
            ElseIf line.StartsWith("EPLAN launched successfully") Then
                ' Success line - accent color and bold
                richTextBox.SelectionColor = ZenvinorUiTheme.AccentHoverColor
                richTextBox.SelectionFont = New Font("Consolas", 11, FontStyle.Bold)
                richTextBox.AppendText(line)
                richTextBox.SelectionFont = New Font("Consolas", 10, FontStyle.Regular)
                richTextBox.AppendText(Environment.NewLine)
            ElseIf line.StartsWith("Selected") Then
                ' Selection line - text color and bold
                richTextBox.SelectionColor = ZenvinorUiTheme.TextColor
                richTextBox.SelectionFont = New Font("Consolas", 10, FontStyle.Bold)
                richTextBox.AppendText(line)
                richTextBox.SelectionFont = New Font("Consolas", 10, FontStyle.Regular)
                richTextBox.AppendText(Environment.NewLine)
            Else
                ' Default text
                richTextBox.SelectionColor = ZenvinorUiTheme.TextColor
                ' No font is set here; this branch relies on the regular font restored by the
                ' earlier branches.
                richTextBox.AppendText(line)
                richTextBox.AppendText(Environment.NewLine)
            End If
        Next
        
        ' Add startup command display if provided
        If Not String.IsNullOrEmpty(startupCommand) Then
            ' The startup command block always follows the message text, and is built from a
            ' separator, a header, a second separator, an empty line and the command.
            richTextBox.AppendText(Environment.NewLine)
            
            ' Closing separator
            richTextBox.SelectionColor = ZenvinorUiTheme.AccentHoverColor
            richTextBox.SelectionFont = New Font("Consolas", 10, FontStyle.Bold)
            richTextBox.AppendText("━━━━━━━━━━━━━━━━━━━━━━━━━━━━━━━━━━━━━━━━━━━")
            richTextBox.SelectionFont = New Font("Consolas", 10, FontStyle.Regular)
            richTextBox.AppendText(Environment.NewLine)
            
            ' STARTUP COMMAND header
            richTextBox.SelectionColor = ZenvinorUiTheme.AccentHoverColor
            richTextBox.SelectionFont = New Font("Consolas", 11, FontStyle.Bold)
            richTextBox.AppendText("STARTUP COMMAND")
            richTextBox.SelectionFont = New Font("Consolas", 10, FontStyle.Regular)
            richTextBox.AppendText(Environment.NewLine)
            
            ' Separator
            richTextBox.SelectionColor = ZenvinorUiTheme.AccentHoverColor
            richTextBox.SelectionFont = New Font("Consolas", 10, FontStyle.Bold)
            richTextBox.AppendText("━━━━━━━━━━━━━━━━━━━━━━━━━━━━━━━━━━━━━━━━━━━")
            richTextBox.SelectionFont = New Font("Consolas", 10, FontStyle.Regular)
            richTextBox.AppendText(Environment.NewLine)
            
            ' Empty line before command
            richTextBox.AppendText(Environment.NewLine)
            
            ' Command text (in a monospace font for easy reading)
            richTextBox.SelectionColor = ZenvinorUiTheme.TextColor
            ' Uses a smaller Courier New font only for the command, then switches back to Consolas
            ' for anything appended afterwards.
            richTextBox.SelectionFont = New Font("Courier New", 9, FontStyle.Regular)
            richTextBox.AppendText(startupCommand)
            richTextBox.SelectionFont = New Font("Consolas", 10, FontStyle.Regular)
            richTextBox.AppendText(Environment.NewLine)
        End If
        
        ' Scroll to top
        richTextBox.Select(0, 0)
    End Sub

    Private Sub CloseTimer_Tick(sender As Object, e As EventArgs) Handles closeTimer.Tick
        ' Decrements before the check, so the label never shows the starting value from this
        ' handler.
        remainingSeconds -= 1

        ' Update countdown display
        If remainingSeconds > 0 Then
            ' Pluralises by the count: 1 gives "second", any other value gives "seconds".
            lblCountdown.Text = $"⏱ Closing in {remainingSeconds} second{If(remainingSeconds = 1, "", "s")}... Or when Eplan has been opened"
            
            ' Change color to red when 2 seconds or less remain
            If remainingSeconds <= 2 Then
                lblCountdown.ForeColor = ZenvinorUiTheme.ErrorColor
            Else
                lblCountdown.ForeColor = ZenvinorUiTheme.AccentHoverColor
            End If
        Else
            ' Both timers are stopped so that no further tick runs against the closing form.
            closeTimer.Stop()
            eplanCheckTimer.Stop()
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Looks for the launched program (the executable on the first line of startupCommand)
    ''' running with a main window. The first time it is found the window closes, unless the
    ''' user asked to wait for the timer.
    ''' </summary>
    Private Sub EplanCheckTimer_Tick(sender As Object, e As EventArgs)
        ' With an empty command nothing is ever detected, so only the countdown can close the
        ' dialog.
        If eplanWindowDetected OrElse String.IsNullOrEmpty(startupCommand) Then Return
        ' Only the first line is used as the executable path; for example "C:\Tools\Eplan.exe"
        ' yields the process name "Eplan" after the extension is removed.
        Dim executable As String = startupCommand.Split(New String() {Environment.NewLine}, StringSplitOptions.None)(0)
        For Each running As Process In Process.GetProcessesByName(IO.Path.GetFileNameWithoutExtension(executable))
            ' A process counts only once it has a main window, so a process that is still starting
            ' does not trigger the close; each Process object is disposed after it is checked.
            If running.MainWindowHandle <> IntPtr.Zero Then eplanWindowDetected = True
            running.Dispose()
        Next
        ' If the checkbox is ticked when detection happens, the flag is still latched, so the
        ' early return above skips every later tick; unticking the box afterwards will not close
        ' the dialog.
        If Not eplanWindowDetected OrElse chkOverrideAutoClose.Checked Then Return
        closeTimer.Stop()
        eplanCheckTimer.Stop()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Blocks until the dialog closes; both timers are started before ShowDialog, and their ticks
    ''' run on the UI thread inside the modal loop.
    ''' </summary>
    Public Shared Sub ShowAutoClosingMessageBox(message As String, durationSeconds As Integer, Optional completeStartupCommand As String = "")
        Dim autoClosingBox As New AutoClosingMessageBox(message, durationSeconds, completeStartupCommand)
        autoClosingBox.closeTimer.Start()
        autoClosingBox.eplanCheckTimer.Start()
        autoClosingBox.ShowDialog()
        ' A form shown with ShowDialog is hidden, not disposed, when it closes, so it is disposed
        ' here explicitly.
        autoClosingBox.Dispose()
    End Sub
End Class
End Namespace
