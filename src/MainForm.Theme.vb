' Rebuilds the main launcher form into a themed layout and runs the header, footer, keyboard and
' license behaviour that goes with it. ApplyZenvinorLayout is the entry point: it moves each tab
' page's controls into a scroll panel and pairs every panel with a header button in _pages and
' _pageButtons. ShowPage, ThemeKeyDown and LayoutStartPage then work from those two parallel
' lists, so they must be filled before any of them runs. ApplyContentTheme records per-section
' notes in _sectionNotes, and PaintSectionBox reads them whenever a group box repaints. The
' status, license and shortcut helpers all report through the shared _statusLabel.
Imports System.ComponentModel
Imports WeldeRo.Forms
Imports WeldeRo.Services
Imports BrileTra

Partial Public Class MainForm
    Inherits Form

    Private Sub ApplyZenvinorLayout()
        ' Layout is suspended while dozens of controls are reparented and docked, and it is
        ' resumed once near the end so the form is arranged in a single pass.
        SuspendLayout()
        BackColor = ZenvinorUiTheme.WindowBackColor
        ForeColor = ZenvinorUiTheme.TextColor
        Try
            ' If the icon cannot be read from the executable, the exception is swallowed and the
            ' form keeps the icon it already had.
            Icon = Drawing.Icon.ExtractAssociatedIcon(Application.ExecutablePath)
        Catch ex As Exception
        End Try

        ' The generated header is replaced by the shared themed header.
        LBL_Title.Visible = False
        LinkLabel1.Visible = False

        Dim closeButton As Button = ZenvinorUiTheme.CreateButton("Close", False)
        AddHandler closeButton.Click, Sub(sender, e) Close()

        Dim infoButton As Button = ZenvinorUiTheme.CreateButton("About...", False)
        ' The About button reuses the existing link label handler, so both open the same window
        ' even though the label itself is now hidden.
        AddHandler infoButton.Click, Sub(sender, e) LinkLabel1_LinkClicked(LinkLabel1, Nothing)

        Dim licenseButton As Button = ZenvinorUiTheme.CreateButton("License...", False)
        AddHandler licenseButton.Click, Sub(sender, e) ShowLicenseDialog()

        Dim helpButton As Button = ZenvinorUiTheme.CreateButton("Help (F1)", False)
        AddHandler helpButton.Click, Sub(sender, e) ShowLocalHelp()

        Dim updatesButton As Button = ZenvinorUiTheme.CreateButton("Check for updates...", False)
        AddHandler updatesButton.Click, Sub(sender, e) CheckForUpdates()

        ' BTN_DesktopShortcut opens a shortcut menu instead of
        ' immediately creating a desktop shortcut.
        BTN_DesktopShortcut.Text = "Create Shortcut ▾"
        BuildShortcutMenu()

        ' These four buttons share one extra Click handler that only writes a status line. Only
        ' BTN_Start gets the primary height and colours.
        For Each startButton As Button In {BTN_Start, BTN_StartSelection, BTN_StartRecent, BTN_DesktopShortcut}
            PrepareFooterButton(startButton, startButton Is BTN_Start)
            AddHandler startButton.Click, AddressOf StartButtonClicked
        Next

        ' Hints on the footer buttons.
        _themeToolTip.SetToolTip(closeButton, "Close the window (Esc); the settings are saved")
        _themeToolTip.SetToolTip(infoButton, "Version, copyright and machine ID")
        _themeToolTip.SetToolTip(licenseButton, "Activate a ZenviNor license (.lic file or pasted key), show the machine ID for a new license, or remove the license")
        _themeToolTip.SetToolTip(helpButton, "Open local Startup Suite help (F1); no internet or license is needed")
        _themeToolTip.SetToolTip(updatesButton, "Manually check for a signed Startup Suite update; installation is never automatic")
        _themeToolTip.SetToolTip(BTN_StartSelection, "Start EPLAN with the projects that are ticked in the list")
        _themeToolTip.SetToolTip(BTN_StartRecent, "Start EPLAN with the projects that were open last time")
        _themeToolTip.SetToolTip(BTN_DesktopShortcut, "Create a shortcut that starts EPLAN with these settings: on the desktop, at a place you choose, or in the ZenviNor Dashboard")

        ' Setting CancelButton makes Esc click the Close button, which matches its tooltip.
        CancelButton = closeButton

        LBL_EplanVersionLabel.Left = TXT_EPLANVERSIONNAME1.Left
        LBL_EplanVersionLabel.Anchor = AnchorStyles.Top Or AnchorStyles.Right

        ' The page content is moved into scroll panels.
        Dim contentHost As New Panel With {.Size = TabPage1.ClientSize, .Dock = DockStyle.Fill, .BackColor = ZenvinorUiTheme.WindowBackColor}
        For Each page As TabPage In {TabPage1, TabPage2}
            Dim scroller As New Panel With {.Size = page.ClientSize, .BackColor = ZenvinorUiTheme.WindowBackColor, .AutoScroll = True, .Visible = False}
            ' The controls are copied to an array first, because adding a control to the scroller
            ' removes it from page.Controls, and that would change the collection during the
            ' enumeration.
            For Each control As Control In page.Controls.Cast(Of Control)().ToArray()
                scroller.Controls.Add(control)
            Next
            scroller.Dock = DockStyle.Fill
            contentHost.Controls.Add(scroller)
            _pages.Add(scroller)

            ' pageIndex is declared inside the loop, so each button's lambda captures its own
            ' index. With two pages, the buttons call ShowPage(0) and ShowPage(1).
            Dim pageIndex As Integer = _pages.Count - 1
            Dim pageButton = ZenvinorUiTheme.CreateButton(page.Text, False)
            AddHandler pageButton.Click, Sub(sender, e) ShowPage(pageIndex)
            _pageButtons.Add(pageButton)
        Next

        ' This minimum scroll size makes the first page scroll once its height falls below the
        ' project box top, plus the minimum list height, plus the bottom box, plus a 20-pixel
        ' margin. It keeps LayoutStartPage from squeezing the project list under its minimum.
        _pages(0).AutoScrollMinSize = New Size(0, GBX_Projects.Top + MinimumProjectListHeight + GBX_UseLastOpenedProjects.Height + 20)
        ' Each resize of the start page re-runs LayoutStartPage, so the bottom box stays at the
        ' lower edge and the project list takes up the rest of the height.
        AddHandler _pages(0).Resize, AddressOf LayoutStartPage

        ' The original tab pages are hidden; the navigation was moved into the header.
        TabControl1.Visible = False

        _themeToolTip.SetToolTip(_pageButtons(0), "EPLAN version, configuration, startup options and projects (Ctrl+1)")
        _themeToolTip.SetToolTip(_pageButtons(1), "EPLAN installations: path of EPLAN.exe and version name (Ctrl+2)")

        Dim commandPanel As New Panel With {.Dock = DockStyle.Bottom, .Height = 86, .Padding = New Padding(18, 0, 18, 10), .BackColor = ZenvinorUiTheme.WindowBackColor}
        ' The anchor is reset before Fill docking, so the preview box fills the panel below its
        ' section label.
        TXT_LiveCommand.Anchor = AnchorStyles.Top Or AnchorStyles.Left
        TXT_LiveCommand.Dock = DockStyle.Fill
        TXT_LiveCommand.ScrollBars = ScrollBars.Vertical
        ZenvinorUiTheme.StyleInput(TXT_LiveCommand)
        TXT_LiveCommand.Font = New Font("Consolas", 9.0!)
        commandPanel.Controls.Add(TXT_LiveCommand)
        commandPanel.Controls.Add(ZenvinorUiTheme.CreateSectionLabel("Command line preview"))
        ' Hint for the currently built EPLAN command line parameters.
        _themeToolTip.SetToolTip(TXT_LiveCommand, "The EPLAN command line arguments of the current choices")

        ' The flow runs right to left, so the first control added sits at the right edge.
        Dim pageButtonsPanel As New FlowLayoutPanel With {.Dock = DockStyle.Top, .Height = 44, .FlowDirection = FlowDirection.RightToLeft, .WrapContents = False, .Padding = New Padding(0, 10, 18, 0), .BackColor = Color.Transparent}
        ' The buttons are added from last to first, so the right-to-left flow shows them in page
        ' order from left to right, with the first page leftmost.
        For pageIndex As Integer = _pageButtons.Count - 1 To 0 Step -1
            pageButtonsPanel.Controls.Add(_pageButtons(pageIndex))
        Next

        ' The license status is shown beside the tabs in the header (click opens LicenseDialog).
        _licenseLabel.AutoSize = False
        ' Inside navigationPanel, the license label is docked to the bottom and the page buttons
        ' to the top, stacking the status line under the tab buttons.
        _licenseLabel.Dock = DockStyle.Bottom
        _licenseLabel.Height = 26
        _licenseLabel.Padding = New Padding(0, 0, 18, 0)
        _licenseLabel.TextAlign = ContentAlignment.TopRight
        _licenseLabel.AutoEllipsis = True
        _licenseLabel.Cursor = Cursors.Hand
        AddHandler _licenseLabel.Click, Sub(sender, e) ShowLicenseDialog()

        ' Wider than the tabs for the whole status text; long texts are ellipsized.
        Dim navigationPanel As New Panel With {.Width = 640, .BackColor = Color.Transparent}
        navigationPanel.Controls.Add(_licenseLabel)
        navigationPanel.Controls.Add(pageButtonsPanel)

        ' contentHost is added first because WinForms docks the controls at the back of the
        ' collection first. The header, command panel, footer and status bar claim their edges,
        ' and contentHost fills whatever remains.
        Controls.Add(contentHost)
        ' The window title is set before CreateHeader reads it through Text.
        Text = "Startup Suite v" & _runningVersion
        Controls.Add(ZenvinorUiTheme.CreateHeader(Text, "Starts EPLAN with the chosen version, configuration, startup options and projects.", navigationPanel))
        Controls.Add(commandPanel)
        Controls.Add(ZenvinorUiTheme.CreateFooter(closeButton, BTN_Start, BTN_StartSelection, BTN_StartRecent, BTN_DesktopShortcut, infoButton, licenseButton, helpButton, updatesButton))
        Controls.Add(ZenvinorUiTheme.CreateStatusBar(_statusLabel, ConfigurationService.GetConfigFilePath()))

        ' The content tree is themed first, then the font pass runs over the whole form, so the
        ' header, footer and status bar added above get Segoe UI as well.
        ApplyContentTheme(contentHost)
        ApplyUiFonts(Me)
        RefreshLicenseLine()
        KeyPreview = True
        ' KeyPreview lets the form see F1 and Ctrl shortcuts before the focused control does.
        AddHandler KeyDown, AddressOf ThemeKeyDown

        ShowPage(0)
        ' LayoutStartPage is called after ResumeLayout, once docking has given the start page its
        ' final client height.
        ResumeLayout(True)
        LayoutStartPage()
        SetStatus(String.Format("{0} project row(s), {1} EPLAN version(s). {2}", ProjectRows.Count, EplanRows.Count, _license.Describe()))
    End Sub

    Private Sub LayoutStartPage()
        ' This guard covers Resize events or calls that arrive before any scroll page exists.
        If _pages.Count = 0 Then Return

        Dim page = _pages(0)
        ' The bottom box is placed first, and the project list height is then taken from that
        ' position, so both steps depend on this client height.
        Dim available As Integer = page.ClientSize.Height
        ' GBX_Projects.Top already holds the scroll offset; DisplayRectangle.Top adds it to the
        ' bottom-edge position. For example, unscrolled, with the project box at 40, a minimum of
        ' 200, a bottom box 100 high and 500 available, the bottom box goes to max(246, 392) = 392
        ' and the project list gets max(200, 346) = 346.
        GBX_UseLastOpenedProjects.Top = Math.Max(GBX_Projects.Top + MinimumProjectListHeight + 6, page.DisplayRectangle.Top + available - GBX_UseLastOpenedProjects.Height - 8)
        ' The list height never drops below MinimumProjectListHeight. Any shortfall is left to the
        ' page's AutoScrollMinSize to scroll.
        GBX_Projects.Height = Math.Max(MinimumProjectListHeight, GBX_UseLastOpenedProjects.Top - 6 - GBX_Projects.Top)
    End Sub

    ''' <summary>
    ''' Every footer start button gets a fixed font, so the measured widths are comparable. A
    ''' primary button is 2 pixels taller.
    ''' </summary>
    Private Sub PrepareFooterButton(button As Button, primary As Boolean)
        button.Anchor = AnchorStyles.Top Or AnchorStyles.Left
        button.Font = New Font("Segoe UI", 9.0!)
        button.Margin = New Padding(6, 2, 0, 2)
        button.Height = If(primary, 30, 28)
        ' The width is the measured text plus 30 pixels, with a floor of 96. Text measuring 50
        ' pixels gives max(96, 80) = 96, and text measuring 100 gives 130.
        button.Width = Math.Max(96, TextRenderer.MeasureText(button.Text, button.Font).Width + 30)
        ZenvinorUiTheme.ApplyButtonColors(button, primary)
    End Sub

    Private Sub ApplyContentTheme(content As Control)
        ZenvinorUiTheme.ApplyToControlTree(content, BTN_Start)
        ApplyUiFonts(content)
        For Each control As Control In FindControls(Of Control)(content)
            If TypeOf control Is CheckBox OrElse TypeOf control Is RadioButton OrElse TypeOf control Is Label OrElse TypeOf control Is Panel Then
                control.ForeColor = control.ForeColor
            End If
        Next
        ' Group boxes get their caption colour and semibold font here. The frame and caption are
        ' drawn by PaintSectionBox, which reads this font to measure the caption.
        For Each groupBox In FindControls(Of GroupBox)(content)
            groupBox.ForeColor = ZenvinorUiTheme.AccentHoverColor
            groupBox.Font = New Font("Segoe UI Semibold", 9.0!)
            AddHandler groupBox.Paint, AddressOf PaintSectionBox
        Next
        ' The panels lose their native border, and PaintFramePanel draws a one-pixel frame in the
        ' theme's border colour instead.
        For Each panel In New Panel() {Panel1, Panel2}
            panel.BorderStyle = BorderStyle.None
            AddHandler panel.Paint, AddressOf PaintFramePanel
        Next

        ' Anchoring the version label, info control and checkbox to the right keeps each project
        ' row's right-hand controls aligned with the page edge as it resizes.
        For Each project In ProjectRows
            project.VersionLabel.ForeColor = ZenvinorUiTheme.MutedTextColor
            project.VersionLabel.Anchor = AnchorStyles.Top Or AnchorStyles.Right
            project.Info.Anchor = AnchorStyles.Top Or AnchorStyles.Right
            project.Check.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        Next

        For Each label In New Label() {LBL_EplanPathLabel, LBL_EplanVersionLabel}
            label.Text = label.Text.ToUpperInvariant()
            ZenvinorUiTheme.ApplySectionStyle(label)
        Next
        LBL_SettingsTitle.ForeColor = ZenvinorUiTheme.MutedTextColor

        ' The EPLAN version limit of the license is shown under the settings title.
        Dim limitNote As New Label With {.AutoSize = True, .ForeColor = ZenvinorUiTheme.WarningColor, .Font = _noteFont}
        limitNote.Text = String.Format("License allows {0} EPLAN version(s).", _license.MaxEplanVersions)
        limitNote.Location = New Point(LBL_SettingsTitle.Left, LBL_SettingsTitle.Bottom + 4)
        LBL_SettingsTitle.Parent.Controls.Add(limitNote)

        ' The colours are compared by ARGB value, because Color equality in .NET also compares
        ' names, and a red that was set by value would not equal Color.Red.
        If TXT_CustomArgument.ForeColor.ToArgb() = Color.Red.ToArgb() Then
            TXT_CustomArgument.ForeColor = ZenvinorUiTheme.ErrorColor
        End If
        ' This note is drawn by PaintSectionBox next to the projects box caption. Boxes without an
        ' entry show only their caption.
        _sectionNotes(GBX_Projects) = String.Format("license allows {0} project(s)", _license.MaxProjects)
    End Sub

    ''' <summary>
    ''' Gives the UI text the Segoe UI font: controls whose font is Consolas are
    ''' switched to Segoe UI, except the command line preview and the section boxes.
    ''' </summary>
    Private Sub ApplyUiFonts(root As Control)
        For Each control As Control In root.Controls
            ' The command preview keeps the Consolas font set in the layout method, and group
            ' boxes keep their semibold caption font. Controls in any other font are left
            ' unchanged.
            If control IsNot TXT_LiveCommand AndAlso Not TypeOf control Is GroupBox AndAlso control.Font.Name = "Consolas" Then
                control.Font = New Font("Segoe UI", 9.0!)
            End If
            ' The method recurses into every container, so nested panels and group boxes are
            ' covered at any depth.
            If control.HasChildren Then ApplyUiFonts(control)
        Next
    End Sub

    ''' <summary>
    ''' The search is depth-first: each parent comes before its own children, and the root itself is
    ''' never included. An empty tree gives an empty list.
    ''' </summary>
    Private Shared Function FindControls(Of T As Control)(root As Control) As List(Of T)
        Dim result As New List(Of T)()
        For Each child As Control In root.Controls
            If TypeOf child Is T Then
                result.Add(DirectCast(child, T))
            End If
            If child.HasChildren Then result.AddRange(FindControls(Of T)(child))
        Next
        Return result
    End Function

    ''' <summary>
    ''' Section border that also carries the notes. The note is set from the outside
    ''' (version/project limits) and drawn after the section title.
    ''' </summary>
    Private Sub PaintSectionBox(sender As Object, e As PaintEventArgs)
        Dim groupBox = DirectCast(sender, GroupBox)
        ' The caption is upper-cased at paint time only, so groupBox.Text keeps its original case.
        Dim caption As String = groupBox.Text.ToUpperInvariant()
        Dim captionSize As Size = TextRenderer.MeasureText(caption, groupBox.Font)
        Dim textHeight As Integer = captionSize.Height \ 2
        ' The Paint event runs after the default group box drawing, so the surface is cleared
        ' first to remove the native frame and caption.
        e.Graphics.Clear(groupBox.BackColor)
        Using panelPen As New Pen(ZenvinorUiTheme.BorderLineColor)
            ' The frame starts halfway down the caption height, so the top line runs through the
            ' middle of the title. A 16-pixel-high caption puts the line at y = 8. The sizes are
            ' reduced by one so the right and bottom lines stay inside the control.
            e.Graphics.DrawRectangle(panelPen, 0, textHeight, groupBox.Width - 1, groupBox.Height - textHeight - 1)
        End Using

        ' Note placed after the border: title + note.
        Dim note As String = String.Empty
        ' A box with no entry leaves note as Nothing, which the IsNullOrEmpty test below turns
        ' into a note width of 0.
        _sectionNotes.TryGetValue(groupBox, note)
        Dim noteWidth As Integer = If(String.IsNullOrEmpty(note), 0, TextRenderer.MeasureText(note, _noteFont).Width + 12)
        Using background As New SolidBrush(groupBox.BackColor)
            ' A background strip blanks the frame line behind the caption and note. A caption 80
            ' wide with a note measuring 100 gives a strip 80 + 8 + 112 = 200 wide, starting at x
            ' = 6.
            e.Graphics.FillRectangle(background, 6, 0, captionSize.Width + 8 + noteWidth, captionSize.Height)
        End Using
        TextRenderer.DrawText(e.Graphics, caption, groupBox.Font, New Point(10, 0), ZenvinorUiTheme.AccentHoverColor)
        If noteWidth > 0 Then
            ' The note starts 4 pixels after the caption. With an 80-pixel caption, it is drawn at
            ' x = 94.
            TextRenderer.DrawText(e.Graphics, note, _noteFont, New Point(10 + captionSize.Width + 4, 0), ZenvinorUiTheme.WarningColor)
        End If
    End Sub

    ''' <summary>
    ''' Square border for the two framed panels.
    ''' </summary>
    Private Sub PaintFramePanel(sender As Object, e As PaintEventArgs)
        Dim panel = DirectCast(sender, Panel)
        Using panelPen As New Pen(ZenvinorUiTheme.BorderLineColor)
            e.Graphics.DrawRectangle(panelPen, 0, 0, panel.Width - 1, panel.Height - 1)
        End Using
    End Sub

    Private Sub ShowPage(index As Integer)
        ' _currentPage is stored so that Ctrl+Tab can step on from the page that is showing.
        _currentPage = index
        For pageIndex As Integer = 0 To _pages.Count - 1
            ' Exactly one scroll panel is visible, and its button gets the primary colours. An
            ' index outside the list hides every page.
            _pages(pageIndex).Visible = pageIndex = index
            ZenvinorUiTheme.ApplyButtonColors(_pageButtons(pageIndex), pageIndex = index)
        Next
    End Sub

    Private Sub ThemeKeyDown(sender As Object, e As KeyEventArgs)
        If e.KeyCode = Keys.F1 Then
            ShowLocalHelp()
            e.Handled = True
            ' SuppressKeyPress also keeps F1 from reaching the focused control as a character.
            e.SuppressKeyPress = True
        ElseIf e.Control AndAlso (e.KeyCode = Keys.D1 OrElse e.KeyCode = Keys.NumPad1) Then
            ShowPage(0)
            e.Handled = True
        ElseIf e.Control AndAlso (e.KeyCode = Keys.D2 OrElse e.KeyCode = Keys.NumPad2) Then
            ShowPage(1)
            e.Handled = True
        ElseIf e.Control AndAlso e.KeyCode = Keys.Tab AndAlso _pages.Count > 0 Then
            ' Ctrl+Tab cycles through the pages with wrap-around. With two pages, moving on from
            ' page 1 gives (1 + 1) Mod 2 = 0.
            ShowPage((_currentPage + 1) Mod _pages.Count)
            e.Handled = True
        End If
    End Sub

    Private Sub ShowLocalHelp()
        ProductLifecycle.ShowHelp(Me, "Startup Suite", _runningVersion, GetHelpText())
    End Sub

    Private Sub CheckForUpdates()
        ProductLifecycle.ShowUpdates(Me, "Startup Suite", _runningVersion)
    End Sub

    Private Shared Function GetHelpText() As String
        ' The lines are joined with new lines, and each empty string produces a blank line between
        ' the help sections.
        Return String.Join(Environment.NewLine,
            "Purpose and first steps",
            "WeldeRo starts EPLAN with a selected installation, optional startup settings and configured projects. Choose an EPLAN version, review the command-line preview, then use Start, Start Selected or Start Recent.",
            "",
            "EPLAN versions and settings",
            "Use Settings to configure installed EPLAN versions or Search for EPLAN Versions to detect them. Each version entry points to an EPLAN.exe and optional variant name. Harness / Cable proD entries use their native launchers. Confirm the path and version before starting projects.",
            "Project selections, startup options, directory schemes and Wi-Fi workspace mappings are saved in the per-user WeldeRo settings. Creating shortcuts stores the chosen startup arguments; choose the Dashboard option to add one to a Dashboard shortcuts group.",
            "",
            "Licensing and offline use",
            "Use License... to see this computer's machine ID, current license state and limits, or to import a signed license/activation document. The program and machine binding, entitlements and issuer-signed offline policy are checked locally. The issuer-controlled offline period is at most 30 days. Online activation and revocation enforcement are not enabled while the host is unconfigured. Help remains available regardless of license state; ask the license issuer for a replacement or recovery document if the license is blocked.",
            "",
            "Updates",
            "Check for updates is manual. Online hosting is not configured for this installation, so the action reports that state and does not claim the installed version is current. A check never installs automatically. Review and explicitly approve a signed update, close the Startup Suite, then install its release ZIP with the ZenviNor Dashboard.",
            "",
            "Troubleshooting",
            "If EPLAN does not start, verify the executable path, variant, command-line preview and project paths. Check the application settings and logs for diagnostics; do not move the fixed installed folder while a shortcut points to it. Use About... for the running version and machine ID.")
    End Function


    Private Sub StartButtonClicked(sender As Object, e As EventArgs)
        Dim button = DirectCast(sender, Button)
        ' The shortcut button shares this handler but gets no start message, because it only saves
        ' a shortcut.
        If button IsNot BTN_DesktopShortcut Then
            ' The play glyph and surrounding spaces are stripped, so the status line names the
            ' button by its plain text.
            SetStatus("EPLAN start requested (" & button.Text.Replace("▶", String.Empty).Trim() & ").")
        End If
    End Sub

    ''' <summary>
    ''' Shortcut destination menu: a given place, a freely chosen place and file name,
    ''' or an icon tile in the shortcut group of the ZenviNor Dashboard.
    ''' </summary>
    Private Sub BuildShortcutMenu()
        ' Each menu item passes its own destination value to CreateShortcutTo. The tooltips below
        ' are set by index, so they depend on this add order.
        _shortcutMenu.Items.Add("Save to desktop", Nothing, Sub(s, e) CreateShortcutTo(EplanService.ShortcutDestination.Desktop))
        _shortcutMenu.Items.Add("Save shortcut as...", Nothing, Sub(s, e) CreateShortcutTo(EplanService.ShortcutDestination.SaveAs))
        _shortcutMenu.Items.Add("Save to ZenviNor Dashboard...", Nothing, Sub(s, e) CreateShortcutTo(EplanService.ShortcutDestination.ZenvinorDashboard))
        _shortcutMenu.Items(0).ToolTipText = "As before: a .lnk on your desktop"
        _shortcutMenu.Items(1).ToolTipText = "Choose the folder and file name of the .lnk"
        _shortcutMenu.Items(2).ToolTipText = "Into a group of the shortcuts folder of the ZenviNor Dashboard (its Settings); the dashboard shows it as a tile"
        ZenvinorUiTheme.StyleMenu(_shortcutMenu)
    End Sub

    Private Sub ShowShortcutMenu()
        ' The menu opens at the button's lower-left corner, directly under it.
        _shortcutMenu.Show(BTN_DesktopShortcut, New Point(0, BTN_DesktopShortcut.Height))
    End Sub

    Private Sub CreateShortcutTo(destination As EplanService.ShortcutDestination)
        Dim path As String = New EplanService().CreateShortcut(Me, destination)
        ' An empty path means no shortcut was written, and the status line reports it as not
        ' created.
        SetStatus(If(path.Length > 0, "Shortcut saved: " & path, "Shortcut not created."))
    End Sub

    Private Sub SetStatus(text As String)
        ' Every status message is prefixed with the local time in 24-hour HH:mm:ss form and two
        ' spaces.
        _statusLabel.Text = DateTime.Now.ToString("HH:mm:ss") & "  " & text
    End Sub

    ''' <summary>
    ''' The license status is shown in the header beside the tabs. A grace notice is
    ''' coloured warning, otherwise the muted tone; the trial gets the info colour.
    ''' </summary>
    Private Sub RefreshLicenseLine()
        _licenseLabel.Text = _license.Describe()
        _themeToolTip.SetToolTip(_licenseLabel,
            (If(_license.Problem.Length > 0, "License file not used: " & _license.Problem & Environment.NewLine, String.Empty)) _
            & "Click to activate or view the ZenviNor license of this computer")
        ' A trial shows the info colour, and a licensed state shows the muted colour unless it is
        ' in grace. Every other state shows the warning colour.
        Select Case _license.State
            Case LicenseState.Trial
                _licenseLabel.ForeColor = ZenvinorUiTheme.InfoColor
            Case LicenseState.Licensed
                _licenseLabel.ForeColor = If(_license.InGrace, ZenvinorUiTheme.WarningColor, ZenvinorUiTheme.MutedTextColor)
            Case Else
                _licenseLabel.ForeColor = ZenvinorUiTheme.WarningColor
        End Select
    End Sub

    ''' <summary>Opens the license window: it shows the state and activates the file given there.</summary>
    Private Sub ShowLicenseDialog()
        LicenseDialog.OpenAndApply(Me)
    End Sub

    ''' <summary>A notice about the license status at start; it does not block use.</summary>
    Private Sub CheckLicenseAtStart()
        ' These figures are the Free-mode limits quoted in each notice below. They are fixed
        ' numbers, not read from _license.
        Dim thresholds As String = String.Format("{0} projects, {1} EPLAN versions", 3, 2)
        Dim notice As String = String.Empty

        ' The branches are checked in priority order: a file problem, then an expired trial, then
        ' a license expiry not yet noticed, then grace. At most one message is produced.
        If _license.Problem.Length > 0 Then
            notice = "The license file of this computer cannot be used: " & _license.Problem & "." & Environment.NewLine _
                & "The program runs in Free mode (" & thresholds & ")."
        ElseIf _license.State = LicenseState.TrialExpired Then
            notice = "Your trial has expired. The program runs in Free mode (" & thresholds & ")."
        ElseIf _license.State = LicenseState.Expired AndAlso Not WasExpiryNoticeShown() Then
            ' This branch and the grace branch read ExpiresAt.Value, so they depend on those
            ' license states carrying an expiry date.
            notice = "Your license expired on " & _license.ExpiresAt.Value.ToLocalTime().ToString("yyyy-MM-dd") _
                & ". The program runs in Free mode (" & thresholds & ")."
        ElseIf _license.InGrace Then
            ' Grace produces only a status line, with no dialog. The end of grace is the expiry
            ' plus GraceDays, so expiring on the 1st with 14 grace days gives a working date up to
            ' the 15th.
            SetStatus("License expired on " & _license.ExpiresAt.Value.ToLocalTime().ToString("yyyy-MM-dd") _
                & "; it keeps working until " & _license.ExpiresAt.Value.AddDays(_license.GraceDays).ToLocalTime().ToString("yyyy-MM-dd") _
                & " (grace period). Renew it in time.")
        End If

        ' When no blocking notice was built, including the grace case, startup continues without a
        ' dialog.
        If notice.Length = 0 Then Return

        ' Answering No just dismisses the notice. The program keeps running either way, and only
        ' Yes opens the license window.
        If MessageBox.Show(Me, notice & Environment.NewLine & Environment.NewLine & "Open the License window to activate a license now?",
                           "License", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = DialogResult.Yes Then
            ShowLicenseDialog()
        End If
    End Sub

End Class
