' Searches the given root folders for EPLAN projects on a background task once the dialog is first
' shown, lists each hit with a checkbox, and hands the ticked full paths back through
' SelectedProjects. SearchShown runs the search, fills the list and then enables the buttons.
' SearchClosing blocks closing while a search is running, cancels the shared token and leaves the
' real Close to SearchShown's Finally block. Column sorting and custom cell drawing keep the
' header arrow and checkboxes consistent with the current sort state. Callers should read
' SelectedProjects only after DialogResult is OK.
Imports System.ComponentModel
Imports System.Threading
Imports WeldeRo.Services

Public Class ProjectSearchDialog
    Private ReadOnly _roots As List(Of String)
    ''' <summary>
    ''' One token source is shared by the search task and SearchClosing; cancelling it is how a
    ''' running search is stopped early.
    ''' </summary>
    Private ReadOnly _cancel As New CancellationTokenSource()
    Private _searching As Boolean
    ''' <summary>
    ''' Records a close attempt made during a search, so that Close can be issued again once the
    ''' search has ended.
    ''' </summary>
    Private _closeRequested As Boolean
    ''' <summary>
    ''' Stays Nothing until a search completes; OpenLog relies on the log button being enabled only
    ''' after this is set.
    ''' </summary>
    Private _result As ProjectSearchResult
    ''' <summary>
    ''' Starts at column 0 ascending, so a first click on "Project" toggles to descending, while a
    ''' first click on any other column sorts it ascending.
    ''' </summary>
    Private _sortColumn As Integer
    Private _sortAscending As Boolean = True
    ''' <summary>
    ''' Filled only by AddChecked with the Tag paths of the checked items.
    ''' </summary>
    Public ReadOnly SelectedProjects As New List(Of String)

    Private Class ResultComparer
        Implements IComparer
        Private ReadOnly _column As Integer
        Private ReadOnly _direction As Integer

        Public Sub New(column As Integer, ascending As Boolean)
            _column = column
            ' The sign multiplier reverses the ordinal case-insensitive result: "Alpha" against
            ' "beta" compares negative, and a descending sort turns that positive.
            _direction = If(ascending, 1, -1)
        End Sub

        Public Function Compare(x As Object, y As Object) As Integer Implements IComparer.Compare
            Return _direction * StringComparer.OrdinalIgnoreCase.Compare(
                DirectCast(x, ListViewItem).SubItems(_column).Text,
                DirectCast(y, ListViewItem).SubItems(_column).Text)
        End Function
    End Class

    Public Sub New(roots As List(Of String))
        _roots = roots
        ZenvinorUiTheme.ApplyDialogBase(Me, "Find EPLAN projects", 1000, 620)
        FormBorderStyle = FormBorderStyle.Sizable
        MinimumSize = New Size(720, 440)

        _list.Dock = DockStyle.Fill
        _list.CheckBoxes = True
        _list.Columns.Add("Project", 230)
        _list.Columns.Add("Type", 155)
        _list.Columns.Add("Full path", 550)
        ZenvinorUiTheme.PrepareListView(_list)
        ' The helper receives Not _sortAscending, meaning the flag it gets is true for a
        ' descending sort.
        AddHandler _list.DrawColumnHeader, Sub(sender, e) ZenvinorUiTheme.DrawListHeader(e, _list.Font, _sortColumn, Not _sortAscending)
        AddHandler _list.DrawSubItem, AddressOf DrawResultCell
        AddHandler _list.ColumnClick, AddressOf SortResults
        ' Lets the path column take the remaining width but never less than 200: a client width of
        ' 900 gives 900-230-155=515, and 500 gives 115, which is raised to 200.
        AddHandler _list.Resize, Sub(sender, e) _list.Columns(2).Width = Math.Max(200, _list.ClientSize.Width - _list.Columns(0).Width - _list.Columns(1).Width)
        AddHandler _list.KeyDown, Sub(sender, e)
                                      If e.Control AndAlso e.KeyCode = Keys.A Then
                                          For Each item As ListViewItem In _list.Items
                                              item.Checked = True
                                          Next
                                          e.SuppressKeyPress = True
                                      ElseIf e.KeyCode = Keys.Enter Then
                                          ' Enter goes through the Add button's own click path, so
                                          ' it uses the same handler and empty-check as a mouse
                                          ' click.
                                          _addButton.PerformClick()
                                          e.SuppressKeyPress = True
                                      End If
                                  End Sub

        ' Add stays disabled until a search returns at least one project, and Log until a search
        ' succeeds.
        _addButton.Enabled = False
        _logButton.Enabled = False
        AddHandler _addButton.Click, AddressOf AddChecked
        AddHandler _closeButton.Click, Sub(sender, e) Close()
        AddHandler _logButton.Click, AddressOf OpenLog
        AddHandler Shown, AddressOf SearchShown
        AddHandler FormClosing, AddressOf SearchClosing
        _toolTip.SetToolTip(_addButton, "Add checked results to empty licensed project slots (Enter); existing projects are kept")
        _toolTip.SetToolTip(_closeButton, "Cancel searching or close without adding projects (Esc)")
        _toolTip.SetToolTip(_logButton, "Open the search diagnostic log, including skipped folders")
        _toolTip.SetToolTip(_list, "Tick projects to add; Ctrl+A checks all. Click a column header to sort.")

        Dim listPanel As New Panel With {.Dock = DockStyle.Fill, .Padding = New Padding(18)}
        listPanel.Controls.Add(_list)
        Dim note = ZenvinorUiTheme.CreateMutedLabel("Tick projects to add. Existing projects are not replaced. Ctrl+A checks all results.")
        note.Dock = DockStyle.Top
        note.Height = 32
        listPanel.Controls.Add(note)
        Controls.Add(listPanel)
        Controls.Add(ZenvinorUiTheme.CreateFooter(_closeButton, _addButton, _logButton))
        Controls.Add(ZenvinorUiTheme.CreateStatusBar(_status, "Live projects only; no restore or conversion"))
        AcceptButton = _addButton
        CancelButton = _closeButton
    End Sub

    Private Sub SearchClosing(sender As Object, e As CancelEventArgs)
        If _searching Then
            ' Only sets the cancellation request; SearchShown's Finally closes the form once the
            ' background task has actually unwound.
            e.Cancel = True
            _closeRequested = True
            _cancel.Cancel()
            _closeButton.Enabled = False
            _status.Text = "Cancelling search..."
        End If
    End Sub

    ''' <summary>
    ''' After the Await, execution resumes on the UI thread, so list and status controls are updated
    ''' directly; the Progress instance, created here, posts status text back to this thread.
    ''' </summary>
    Private Async Sub SearchShown(sender As Object, e As EventArgs)
        _searching = True
        UseWaitCursor = True
        _status.Text = "Searching local folders... (Cancel stops the search)"
        Dim progress = New Progress(Of String)(Sub(text) _status.Text = text)
        Try
            _result = Await Task.Run(
                Function() ProjectService.SearchProjects(_roots, _cancel.Token, progress))
            ' Batches all insertions into a single repaint.
            _list.BeginUpdate()
            Try
                For Each projectPath In _result.Projects
                    Dim item = New ListViewItem(IO.Path.GetFileName(projectPath))
                    item.SubItems.Add(If(ProjectService.IsProDProject(projectPath), "Harness / Cable proD", "EPLAN Platform"))
                    item.SubItems.Add(projectPath)
                    item.Tag = projectPath
                    _list.Items.Add(item)
                Next
            Finally
                _list.EndUpdate()
            End Try
            _status.Text = $"{_result.Projects.Count} project(s), {_result.SkippedCount} skipped entries. Tick projects, then Add checked. Log: {_result.LogFile}"
            _addButton.Enabled = _result.Projects.Count > 0
            _logButton.Enabled = True
            _closeButton.Text = "Close"
        Catch ex As OperationCanceledException
            _status.Text = "Search cancelled; no projects added."
        Catch ex As Exception
            MessageBox.Show(Me, "Project search failed: " & ex.ToString(),
                            "Project search", MessageBoxButtons.OK, MessageBoxIcon.Error)
            _status.Text = "Search failed; no projects added."
        Finally
            _searching = False
            UseWaitCursor = False
            ' Reissues the close that SearchClosing deferred; because _searching is now False,
            ' this time the close goes through.
            If _closeRequested Then Close()
        End Try
    End Sub

    Private Sub AddChecked(sender As Object, e As EventArgs)
        ' Keeps the dialog open with a hint instead of returning OK with an empty selection.
        If _list.CheckedItems.Count = 0 Then
            _status.Text = "Tick at least one project first."
            Return
        End If

        ' Paths come from Tag rather than the displayed text, so the full path is returned
        ' whatever the sort order or column shown.
        SelectedProjects.AddRange(_list.CheckedItems.Cast(Of ListViewItem)().Select(Function(item) CStr(item.Tag)))
        DialogResult = DialogResult.OK
        Close()
    End Sub

    Private Sub OpenLog(sender As Object, e As EventArgs)
        Try
            Process.Start(New ProcessStartInfo(_result.LogFile) With {.UseShellExecute = True})
        Catch ex As Exception
            MessageBox.Show(Me, "Cannot open log: " & _result.LogFile & Environment.NewLine & ex.ToString(),
                            "Search log", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub SortResults(sender As Object, e As ColumnClickEventArgs)
        ' For example, clicking column 2 twice gives ascending on the first click and descending
        ' on the second; then clicking column 1 resets to ascending.
        _sortAscending = If(_sortColumn = e.Column, Not _sortAscending, True)
        _sortColumn = e.Column
        _list.ListViewItemSorter = New ResultComparer(_sortColumn, _sortAscending)
        _list.Sort()
        ' Forces a repaint so the header arrow reflects the new column and direction.
        _list.Invalidate()
    End Sub

    Private Sub DrawResultCell(sender As Object, e As DrawListViewSubItemEventArgs)
        ' Only the Project column is drawn here, because it needs its own checkbox; the other
        ' columns use the theme's plain cell drawing.
        If e.ColumnIndex <> 0 Then
            ZenvinorUiTheme.DrawListCell(e, _list.Font, ZenvinorUiTheme.TextColor)
            Return
        End If

        ' Selection colour wins; otherwise rows alternate by index, with even rows using the input
        ' background.
        Dim background = If(e.Item.Selected, ZenvinorUiTheme.SelectionBackColor,
                            If(e.ItemIndex Mod 2 = 0, ZenvinorUiTheme.InputBackColor, ZenvinorUiTheme.AlternateRowColor))
        Using brush As New SolidBrush(background)
            e.Graphics.FillRectangle(brush, e.Bounds)
        End Using
        Dim state = If(e.Item.Checked, Windows.Forms.VisualStyles.CheckBoxState.CheckedNormal, Windows.Forms.VisualStyles.CheckBoxState.UncheckedNormal)
        CheckBoxRenderer.DrawCheckBox(e.Graphics, New Point(e.Bounds.Left + 4, e.Bounds.Top + 5), state)
        ' Text starts 26 pixels in, clearing the checkbox drawn at +4, and the width shrinks by
        ' 30, clamped at zero for very narrow columns.
        Dim textBounds As New Rectangle(e.Bounds.Left + 26, e.Bounds.Top, Math.Max(0, e.Bounds.Width - 30), e.Bounds.Height)
        TextRenderer.DrawText(e.Graphics, e.SubItem.Text, _list.Font, textBounds, ZenvinorUiTheme.TextColor, TextFormatFlags.Left Or TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis Or TextFormatFlags.NoPrefix)
    End Sub
End Class
