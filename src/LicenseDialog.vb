' Shows the current license in a modal dialog and lets the user activate a license from a file or
' a pasted key, copy the machine ID, remove the license, or import or refresh a signed status.
' OpenAndApply wraps Open: it reads the license before and after the dialog and restarts the
' application when the shown description or problem text has changed. Inside Open, a refresh
' action rebuilds the status label and detail text from a freshly read license, and activation,
' removal and status import each call it after changing the license. The dialog keeps no license
' state of its own; every view is read again from LicenseService.
Imports System.Drawing
Imports System.IO
Imports System.Windows.Forms

''' <summary>The license management as a dialog. If the activated license
''' changes, the program restarts so that the new limits apply.</summary>
Public NotInheritable Class LicenseDialog

    ''' <summary>
    ''' The constructor is private, so the dialog is used only through its shared methods.
    ''' </summary>
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Compares Describe() joined with Problem before and after the dialog; any difference,
    ''' including a removal or a new problem text, leads to the message and a restart.
    ''' </summary>
    Public Shared Sub OpenAndApply(ByVal owner As IWin32Window)
        Dim before As LicenseInfo = LicenseService.GetLicense(True)
        Open(owner)
        Dim after As LicenseInfo = LicenseService.GetLicense(True)
        ' If neither text changed, for example after closing without any action, the method
        ' returns without restarting.
        If after.Describe() & after.Problem <> before.Describe() & before.Problem Then
            MessageBox.Show(owner,
                "License: " & after.Describe() & Environment.NewLine & Environment.NewLine &
                "Startup Suite restarts now to apply the project and EPLAN version limits. Your settings are saved first.",
                "License", MessageBoxButtons.OK, MessageBoxIcon.Information)
            ' The message is shown first, so the user knows why the program closes and starts
            ' again.
            System.Windows.Forms.Application.Restart()
        End If
    End Sub

    ''' <summary>
    ''' Shows the dialog with no restart logic; callers that need new limits to take effect use
    ''' OpenAndApply.
    ''' </summary>
    Public Shared Sub Open(ByVal owner As IWin32Window)
        Using form As New Form
            ZenvinorUiTheme.ApplyDialogBase(form, "License", 1000, 470)

            Dim content As New Panel With {.Dock = DockStyle.Fill, .Padding = New Padding(20, 16, 20, 8)}

            Dim status As New Label With {.Dock = DockStyle.Top, .Height = 30, .Font = New Font("Segoe UI Semibold", 10.0F)}
            Dim detail As New TextBox With {.Dock = DockStyle.Fill, .Multiline = True, .ReadOnly = True,
                                            .WordWrap = True, .ScrollBars = ScrollBars.Vertical,
                                            .Font = New Font("Consolas", 9.0F)}
            ZenvinorUiTheme.StyleInput(detail)
            detail.BorderStyle = BorderStyle.None
            Dim hint As New Label With {.Dock = DockStyle.Bottom, .Height = 46, .ForeColor = ZenvinorUiTheme.MutedTextColor,
                                        .Text = "New license: make it with the ZenviNor License Generator " &
                                                "(license_gui.ps1) with Program = ""Startup Suite"". Fill in the " &
                                                "machine ID above to bind it to this computer (or leave it empty for " &
                                                "any computer). Max projects = project rows, Max EPLAN versions = " &
                                                "EPLAN versions on the Settings page."}
            ' Docked controls added later are laid out first, so the hint takes the bottom, the
            ' status takes the top, and the Fill text box, added first, gets the space left
            ' between them.
            content.Controls.Add(detail)
            content.Controls.Add(status)
            content.Controls.Add(hint)
            form.Controls.Add(content)

            ' Reads the license again and rewrites both the status label and the detail text; it
            ' runs once before the dialog opens and again after every change made from the dialog.
            Dim refresh As Action = Sub()
                                        Dim license As LicenseInfo = LicenseService.GetLicense(True)
                                        status.Text = license.Describe()
                                        ' Green only for a license that is Licensed and not in
                                        ' grace; Trial gets the info color; every other case,
                                        ' including Licensed in grace and Expired, gets the
                                        ' warning color.
                                        status.ForeColor = If(license.State = LicenseState.Licensed AndAlso Not license.InGrace, ZenvinorUiTheme.SuccessColor, If(license.State = LicenseState.Trial, ZenvinorUiTheme.InfoColor, ZenvinorUiTheme.WarningColor))

                                        Dim lines As New List(Of String)
                                        ' Captions are padded to one width so the values line up
                                        ' in the fixed-width font of the detail box.
                                        lines.Add("State               " & license.State.ToString() &
                                                  If(license.InGrace, " (expired, grace period)", String.Empty))
                                        ' Holder and date details appear only for Licensed or
                                        ' Expired, and trial days only for Trial; other states
                                        ' show just the limits and machine lines that follow.
                                        If license.State = LicenseState.Licensed OrElse license.State = LicenseState.Expired Then
                                            lines.Add("Program             " & If(license.Product.Length > 0, license.Product,
                                                "Startup Suite (license without program name, older License Generator)"))
                                            lines.Add("Licensed to         " & If(license.Username.Length > 0, license.Username, "-"))
                                            lines.Add("Company             " & If(license.Company.Length > 0, license.Company, "-"))
                                            ' Dates are stored as UTC-convertible values and shown
                                            ' in local time; a missing expiry date is shown as
                                            ' permanent.
                                            lines.Add("Issued              " & If(license.IssuedAt.HasValue, license.IssuedAt.Value.ToLocalTime().ToString("yyyy-MM-dd HH:mm"), "-"))
                                            lines.Add("Expires             " & If(license.ExpiresAt.HasValue, license.ExpiresAt.Value.ToLocalTime().ToString("yyyy-MM-dd HH:mm"), "never (permanent)"))
                                            lines.Add("Grace days          " & license.GraceDays.ToString())
                                            lines.Add("Bound to computer   " & If(license.MachineId.Length > 0, "yes", "no (any computer)"))
                                            lines.Add("Desktop shortcut    " & If(license.HasFeature("DesktopShortcut", True), "yes", "no"))
                                        ElseIf license.State = LicenseState.Trial Then
                                            ' The total of 14 trial days is fixed display text,
                                            ' not read from the license.
                                            lines.Add("Trial days left     " & license.TrialDaysLeft.ToString() & " of " & (14).ToString())
                                        End If
                                        ' Limits, license ID, online/offline state and problem
                                        ' text are shown for every state; ID, online/offline state
                                        ' and problem appear only when they are not empty.
                                        lines.Add("Max projects        " & license.MaxProjects.ToString())
                                        If license.LicenseId.Length > 0 Then _
                                            lines.Add("License ID          " & license.LicenseId)
                                        If license.LifecycleStatus.Length > 0 Then lines.Add("Online/offline      " & license.LifecycleStatus)
                                        lines.Add("Max EPLAN versions  " & license.MaxEplanVersions.ToString())
                                        If license.Problem.Length > 0 Then lines.Add("Problem             " & license.Problem)
                                        lines.Add(String.Empty)
                                        ' Machine ID and license file path are always listed, so
                                        ' they can be read even without a license.
                                        lines.Add("Machine ID          " & LicenseService.GetMachineId())
                                        lines.Add("License file        " & LicenseService.GetLicenseFile())
                                        detail.Text = String.Join(Environment.NewLine, lines)
                                        ' Moving the caret to the start shows the text from the
                                        ' top with nothing highlighted.
                                        detail.Select(0, 0)
                                    End Sub

                ' On success, refresh runs and the new description is confirmed. On failure,
                ' errorMessage comes back by reference from Activate; any exception replaces it
                ' with a storage message, and both failure paths end in the same warning.
                Dim activate As Action(Of String) = Sub(key As String)
                                                        Dim errorMessage As String = String.Empty
                                                        Try
                                                            If LicenseService.Activate(key, errorMessage) Then
                                                                refresh()
                                                                MessageBox.Show(form, "License activated:" & Environment.NewLine & LicenseService.GetLicense(True).Describe(),
                                                                    "License", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                                                Return
                                                            End If
                                                        Catch exception As Exception
                                                            errorMessage = "The license could not be stored in " & LicenseService.GetLicenseFile() & ": " & exception.Message
                                                        End Try
                                                        MessageBox.Show(form, "License activation failed." & Environment.NewLine & Environment.NewLine & errorMessage,
                                                            "License", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                                    End Sub

                Dim close As Button = ZenvinorUiTheme.CreateButton("Close", False)
                close.DialogResult = DialogResult.Cancel
                Dim loadFile As Button = ZenvinorUiTheme.CreateButton("Load .lic file...", True)
                ' The whole file content, trimmed, is passed on as the license key.
                AddHandler loadFile.Click, Sub(sender As Object, e As System.EventArgs)
                                               Using chooser As New OpenFileDialog
                                                   chooser.Title = "License file"
                                                   chooser.Filter = "License files (*.lic)|*.lic|All files (*.*)|*.*"
                                                   If chooser.ShowDialog(form) = DialogResult.OK Then
                                                       activate(File.ReadAllText(chooser.FileName).Trim())
                                                   End If
                                               End Using
                                           End Sub
                Dim paste As Button = ZenvinorUiTheme.CreateButton("Paste key...", False)
                AddHandler paste.Click, Sub(sender As Object, e As System.EventArgs)
                                            ' Input that is empty or only whitespace is ignored,
                                            ' and no activation is attempted.
                                            Dim key As String = ZenvinorUiTheme.ShowTextPrompt(form, "License", "Paste the license key:", String.Empty)
                                            If Not String.IsNullOrWhiteSpace(key) Then activate(key)
                                        End Sub
                Dim copyMachineId As Button = ZenvinorUiTheme.CreateButton("Copy machine ID", False)
                AddHandler copyMachineId.Click, Sub(sender As Object, e As System.EventArgs)
                                                    ' The machine ID is read again for the message, so
                                                    ' the copied and the shown values come from separate
                                                    ' calls.
                                                    Clipboard.SetText(LicenseService.GetMachineId())
                                                    MessageBox.Show(form, "Machine ID copied:" & Environment.NewLine & LicenseService.GetMachineId() &
                                                        Environment.NewLine & Environment.NewLine &
                                                        "Paste it in 'Machine ID (optional)' of the License Generator to bind the license to this computer.",
                                                        "License", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                                End Sub
                Dim remove As Button = ZenvinorUiTheme.CreateButton("Remove license", False)
                AddHandler remove.Click, Sub(sender As Object, e As System.EventArgs)
                                             ' Without a license file there is nothing to remove,
                                             ' so the user is told and no confirmation is asked.
                                             If Not File.Exists(LicenseService.GetLicenseFile()) Then
                                                 MessageBox.Show(form, "No license is activated on this computer.", "License", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                                 Return
                                             End If
                                             ' The default button is the second one (No), so
                                             ' pressing Enter does not remove the license; the
                                             ' Free-mode limits of 3 and 2 are fixed text here.
                                             If MessageBox.Show(form, "Remove the license from this computer?" &
                                                    Environment.NewLine & Environment.NewLine &
                                                    "The program continues in Free mode (" & (3).ToString() &
                                                    " projects, " & (2).ToString() &
                                                    " EPLAN versions); there is no new trial. Settings and projects are not deleted. Keep the .lic file to activate it again.",
                                                    "License", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                                                 Try
                                                     ' An error is reported, but refresh still runs
                                                     ' afterwards, so the view matches whatever state
                                                     ' remains.
                                                     LicenseService.Unregister()
                                                 Catch exception As Exception
                                                     MessageBox.Show(form, "The license could not be removed: " & exception.Message,
                                                         "License", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                                 End Try
                                                 refresh()
                                             End If
                                         End Sub

                ' This button opens a context menu of status actions instead of acting directly.
                Dim more As Button = ZenvinorUiTheme.CreateButton("License status...", False)
                Dim actionsMenu As New ContextMenuStrip
                actionsMenu.Items.Add("Import signed offline status...", Nothing, Sub(sender As Object, e As System.EventArgs)
                    BrileTra.LicensePolicy.ShowStatusImport(form, LicenseService.GetLicenseFile(), "Startup Suite",
                        GetType(LicenseService).Assembly.GetName().Version.ToString(3), LicenseService.GetMachineId())
                    refresh()
                End Sub)
                actionsMenu.Items.Add("Refresh online status...", Nothing, Sub(sender As Object, e As System.EventArgs)
                    BrileTra.LicensePolicy.ShowOnlineStatus(form, LicenseService.GetLicenseFile(), "Startup Suite",
                        GetType(LicenseService).Assembly.GetName().Version.ToString(3), LicenseService.GetMachineId())
                End Sub)
                ZenvinorUiTheme.StyleMenu(actionsMenu)
                AddHandler more.Click, Sub(sender As Object, e As System.EventArgs)
                                           ' Point(0, more.Height) opens the menu just below the
                                           ' button's lower-left corner.
                                           actionsMenu.Show(more, New Point(0, more.Height))
                                       End Sub
                ' One ToolTip component serves every footer button.
                Dim moreToolTip As New ToolTip
                moreToolTip.SetToolTip(more, "Import signed offline activation/status, or refresh online when a host is configured")
                moreToolTip.SetToolTip(loadFile, "Activate a license file (*.lic) made with the ZenviNor License Generator")
                moreToolTip.SetToolTip(paste, "Activate a license key pasted from the License Generator")
                moreToolTip.SetToolTip(copyMachineId, "Copy this computer's machine ID, for a license bound to this computer")
                moreToolTip.SetToolTip(remove, "Remove the license from this computer (Free mode afterwards)")

                form.Controls.Add(ZenvinorUiTheme.CreateFooter(New Button() {close, loadFile, paste, copyMachineId, remove, more}))
                ' Close is the CancelButton, so Escape closes the dialog; focus starts on the load
                ' button.
                form.CancelButton = close
                form.ActiveControl = loadFile
                ' Fills the label and text before the form appears, so it never opens empty.
                refresh()
                ' The dialog result is ignored; any change has already gone through
                ' LicenseService, and OpenAndApply reads the result afterwards.
                form.ShowDialog(owner)
            End Using
    End Sub

End Class
