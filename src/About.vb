' The About dialog shows the product name and version, a fixed license notice, this computer's
' Machine ID and the current license state. Its buttons let the user copy that text, open the link
' label's address, activate a license file, or remove the installed license. The Load handler
' fills the labels from the entry assembly's version info and sets the dialog's form properties.
' It then builds the license text before styling runs and wires the link and copy handlers in
' code. Activation rebuilds the displayed text, while a successful removal restarts the
' application.
Imports System.Environment
Imports System.IO
Imports System.Reflection

Public Class About
    Inherits Form

    ''' <summary>
    ''' The text is rebuilt whatever the file dialog's outcome, so a cancelled dialog simply redraws
    ''' the same state.
    ''' </summary>
    Private Sub btnActivate_Click(sender As Object, e As EventArgs) Handles btnActivate.Click
        ' Use the file dialog to select and apply a new license file.
        LicenseDialog.OpenAndApply(Me)
        ' Refresh the displayed Machine ID and license status after a possible change.
        RefreshLicenseDisplay()
    End Sub

    Private Sub btnUnregister_Click(sender As Object, e As EventArgs) Handles btnUnregister.Click
        ' If no license file exists on disk, nothing is removed and the user sees no confirmation
        ' prompt.
        If Not File.Exists(LicenseService.GetLicenseFile()) Then
            MessageBox.Show(Me, "No license is activated on this computer.", "License",
                            MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If

        Dim msg As String = "Remove the license from this computer?" & NewLine & NewLine &
                            "The program continues in Free mode (3 projects, 2" &
                            " EPLAN versions); there is no new trial. Settings and projects are not deleted. " &
                            "Keep the .lic file to activate it again."
        ' Button2 makes No the default, so pressing Enter cancels; any result other than Yes,
        ' including closing the box, returns without changes.
        If MessageBox.Show(Me, msg, "License", MessageBoxButtons.YesNo,
                           MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) <> DialogResult.Yes Then
            Return
        End If

        ' If Unregister throws, the error is shown with the file path and the method returns
        ' early, so the restart only happens after a removal that did not throw.
        Try
            ' Remove the installed license.
            LicenseService.Unregister()
        Catch ex As Exception
            MessageBox.Show(Me, "The license could not be removed from " & LicenseService.GetLicenseFile() & ": " & ex.Message,
                            "License", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End Try

        MessageBox.Show(Me, "License removed. The application will now restart.",
                        "License", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Application.Restart()
    End Sub

    ''' <summary>
    ''' The report always includes the limits and file path, while the user, company, Machine ID and
    ''' expiry lines appear only for Licensed or Expired. Any exception turns the whole block into a
    ''' single "License error:" line, so RefreshLicenseDisplay still has text to append.
    ''' </summary>
    Private Function GetLicenseInfo() As String
        Try
            Dim info = LicenseService.GetLicense(False)
            Dim lines As New List(Of String) From {
                "License Information:",
                info.Describe()
            }
            If info.State = LicenseState.Licensed OrElse info.State = LicenseState.Expired Then
                ' An empty user or company shows as "N/A"; an empty Machine ID shows as "Any".
                lines.Add("User: " & If(info.Username.Length > 0, info.Username, "N/A"))
                lines.Add("Company: " & If(info.Company.Length > 0, info.Company, "N/A"))
                lines.Add("Machine ID: " & If(info.MachineId.Length > 0, info.MachineId, "Any"))
                ' A stored expiry is shown in local time, formatted like "2030-01-31 23:59:00";
                ' with no value the line reads "Permanent".
                lines.Add("Expires: " & If(info.ExpiresAt.HasValue, info.ExpiresAt.Value.ToLocalTime().ToString("yyyy-MM-dd HH:mm:ss"), "Permanent"))
            End If
            lines.Add("Max Projects: " & info.MaxProjects.ToString())
            lines.Add("Max EPLAN Versions: " & info.MaxEplanVersions.ToString())
            If info.Problem.Length > 0 Then lines.Add("Problem: " & info.Problem)
            lines.Add("License file: " & LicenseService.GetLicenseFile())
            Return String.Join(NewLine, lines)
        Catch ex As Exception
            Return "License error: " & ex.Message
        End Try
    End Function

    Private Sub About_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            ' GetEntryAssembly can return Nothing, for example when the assembly is loaded by
            ' unmanaged code, so the executing assembly is used instead.
            Dim asm = Assembly.GetEntryAssembly()
            If asm Is Nothing Then asm = Assembly.GetExecutingAssembly()
            If asm IsNot Nothing Then
                Dim info = FileVersionInfo.GetVersionInfo(asm.Location)
                Dim productName As String = If(String.IsNullOrWhiteSpace(info.ProductName), asm.GetName().Name, info.ProductName)
                Dim productVersion As String = If(String.IsNullOrWhiteSpace(info.FileVersion), asm.GetName().Version?.ToString(), info.FileVersion)
                Label1.Text = productName & If(String.IsNullOrWhiteSpace(productVersion), String.Empty, " v" & productVersion)
                If Not String.IsNullOrWhiteSpace(info.CompanyName) Then
                    Label2.Text = info.CompanyName & " © 2024-" & DateTime.Now.Year.ToString()
                End If
            End If
        Catch
        End Try

        ' The caption is built after the Try, so if the version lookup failed it uses whatever
        ' text Label1 still holds from the designer.
        Text = "About " & Label1.Text
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterParent

        ' Fill the text before the theme runs, so Select(0,0) in ApplyZenvinorTheme puts the caret
        ' back at the top after AppendText moved it to the end.
        RefreshLicenseDisplay()

        ' These two handlers are attached in code here, while the Activate and Unregister buttons
        ' use Handles clauses.
        AddHandler LinkLabel1.LinkClicked, AddressOf LinkLabel1_LinkClicked
        AddHandler btnCopyLicense.Click, AddressOf BtnCopyLicense_Click

        ' Theming runs last so it styles the already-filled text box and the fully wired controls.
        ApplyZenvinorTheme()
    End Sub

    Private Sub ApplyZenvinorTheme()
        BackColor = ZenvinorUiTheme.WindowBackColor
        ForeColor = ZenvinorUiTheme.TextColor

        ' The font and colour assignments below come after the tree-wide pass, so they replace
        ' whatever that pass set on these controls.
        ZenvinorUiTheme.ApplyToControlTree(Me, btnOK)

        Label1.Font = New Font("Segoe UI Semibold", 12.0F)
        Label1.ForeColor = Color.White
        Label2.ForeColor = ZenvinorUiTheme.MutedTextColor
        LinkLabel1.LinkColor = ZenvinorUiTheme.AccentHoverColor
        LinkLabel1.ActiveLinkColor = ZenvinorUiTheme.AccentColor
        LinkLabel1.VisitedLinkColor = ZenvinorUiTheme.AccentHoverColor

        txtLicense.Font = New Font("Consolas", 9.0F)
        txtLicense.Select(0, 0)

        For Each uiButton In New Button() {btnCopyLicense, btnActivate, btnUnregister, btnOK}
            uiButton.Font = New Font("Segoe UI", 9.0F)
        Next

        Dim brand As Label = ZenvinorUiTheme.CreateBrandLabel()
        ' The brand label is vertically centred on the OK button using integer division. For
        ' example, a button at Top 400 with Height 30 and a label with PreferredHeight 16 gives
        ' 400 + (30 - 16) \ 2 = 407.
        brand.Location = New Point(txtLicense.Left, btnOK.Top + (btnOK.Height - brand.PreferredHeight) \ 2)
        ' Anchoring to the left and bottom keeps the label in line with the bottom buttons if the
        ' client area changes size.
        brand.Anchor = AnchorStyles.Left Or AnchorStyles.Bottom
        Controls.Add(brand)

        ' Because OK is both the accept and cancel button, Enter and Esc both act as OK, and focus
        ' starts on it.
        AcceptButton = btnOK
        CancelButton = btnOK
        ActiveControl = btnOK
    End Sub

    ' Rebuild the license text (legal text, disclaimer and the current license state).
    Private Sub RefreshLicenseDisplay()
        ' Assigning Lines replaces the whole text, so repeated refreshes never stack copies of the
        ' notice.
        txtLicense.Clear()
        txtLicense.Lines = New String() {
            "WeldeRo - License",
            "",
            "Copyright (c) 2026 Jan Peeters - ZenviNor. All rights reserved.",
            "",
            "WeldeRo is commercial software. It is licensed, not sold.",
            "",
            "Use",
            "- Without a license key the program runs as a 14-day trial and then in Free mode with limits.",
            "- With a license key from ZenviNor you may use the program within the terms of that key",
            "  (licensee, computer, period, number of projects and EPLAN versions).",
            "- The license key is personal to the licensee. Do not share, copy or transfer it.",
            "",
            "Restrictions",
            "- You may not sell, rent, lend or redistribute the program, changed or unchanged,",
            "  and you may not publish it under another name. Share the ZenviNor download page instead.",
            "- You may not decompile, change or bypass the license check, or remove this notice.",
            "",
            "The program is provided ""as is"", without warranty of any kind. Use it at your own risk",
            "and back up your projects first. ZenviNor is not liable for any damage, data loss or lost",
            "time caused by using the program.",
            "",
            "═════════════════════════════════════════════════════════════════════════════",
            "",
            "DISCLAIMER:",
            "",
            "EPLAN is a registered trademark of EPLAN Software Services GmbH. EPLAN is not",
            "property of ZenviNor. This application is an independent tool that interfaces with",
            "EPLAN software and is not endorsed by or affiliated with EPLAN Software Services",
            "GmbH. All EPLAN product names and trademarks are the property of their respective",
            "owners.",
            "",
            "═════════════════════════════════════════════════════════════════════════════",
            ""
        }

        ' Append the current Machine ID.
        txtLicense.AppendText("Current Machine ID:" & Environment.NewLine)
        ' Each AppendText moves the caret to the end; the theme's Select(0, 0) later returns it to
        ' the top.
        txtLicense.AppendText(LicenseService.GetMachineId())
        txtLicense.AppendText(Environment.NewLine)
        txtLicense.AppendText("═════════════════════════════════════════════════════════════════════════════")
        txtLicense.AppendText(Environment.NewLine & Environment.NewLine)

        ' Append the current license state.
        txtLicense.AppendText(GetLicenseInfo())
    End Sub

    Private Sub BtnCopyLicense_Click(sender As Object, e As EventArgs)
        Try
            ' The copy includes the whole box, so notice, Machine ID and license report are copied
            ' together. Clipboard failures land in the Catch, for example when another process
            ' holds the clipboard.
            If txtLicense IsNot Nothing AndAlso Not String.IsNullOrEmpty(txtLicense.Text) Then
                Clipboard.SetText(txtLicense.Text)
                MessageBox.Show("License copied to clipboard.", "Copied", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                MessageBox.Show("No license text to copy.", "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show("Copy failed: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    Private Sub LinkLabel1_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs)
        Try
            Dim url As String = LinkLabel1.Text
            If Not url.StartsWith("http", StringComparison.OrdinalIgnoreCase) Then
                url = "https://" & url.TrimStart("/"c)
            End If
            ' UseShellExecute must be True for Process.Start to hand a URL to the default browser,
            ' because modern .NET defaults it to False.
            Process.Start(New ProcessStartInfo(url) With {.UseShellExecute = True})
        Catch ex As Exception
            ' Any failure to start the browser is reported as a warning, and the dialog stays
            ' open.
            MessageBox.Show($"Unable to open link: {ex.Message}", "Error", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

End Class
