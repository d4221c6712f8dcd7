' Lets the user edit a private copy of SSID-to-workspace-name mappings, which the caller reads
' from Mappings after the dialog closes with OK. Edits go from the two text fields through
' StoreEditor, which validates the input and writes it into Mappings. ReloadMappings then rebuilds
' the list view, sorted by the shared _sortColumn and _sortDescending fields. Selecting a row
' copies it back into the fields. Only the Save button sets DialogResult.OK, and it first commits
' any text still pending in the fields.
Imports System.Text

Public Class WifiWorkspaceDialog
    Inherits Form

    ''' <summary>
    ''' Holds every change as soon as Add or Remove runs. Cancel leaves these edits in place, so
    ''' only DialogResult tells a save apart from a cancel.
    ''' </summary>
    Public ReadOnly Mappings As Dictionary(Of String, String)
    Private ReadOnly _list As New ListView
    Private ReadOnly _ssid As New TextBox
    Private ReadOnly _workspace As New TextBox
    Private ReadOnly _status As New Label
    Private ReadOnly _toolTip As New ToolTip
    ''' <summary>
    ''' Read by both the header drawing and ReloadMappings: column 0 sorts by SSID, column 1 by
    ''' workspace name.
    ''' </summary>
    Private _sortDescending As Boolean
    Private _sortColumn As Integer

    Public Sub New(initialMappings As Dictionary(Of String, String))
        ' Copies the entries with an ordinal comparer, so the caller's dictionary is not changed
        ' and "Home" and "home" stay separate keys, matching the case-sensitive rule in the
        ' description.
        Mappings = New Dictionary(Of String, String)(initialMappings, StringComparer.Ordinal)
        ZenvinorUiTheme.ApplyDialogBase(Me, "Wi-Fi workspaces", 830, 530)

        Dim save = ZenvinorUiTheme.CreateButton("Save mappings", True)
        Dim cancel = ZenvinorUiTheme.CreateButton("Cancel", False)
        Dim addButton = ZenvinorUiTheme.CreateButton("Add / update", False)
        Dim removeButton = ZenvinorUiTheme.CreateButton("Remove selected", False)
        Dim connectedButton = ZenvinorUiTheme.CreateButton("Use connected SSID", False)

        ' Rows hold, in order, the description, SSID field, workspace field, button strip, and the
        ' list, which takes all remaining height.
        Dim layout As New TableLayoutPanel With {.Dock = DockStyle.Fill, .Padding = New Padding(18), .ColumnCount = 2, .RowCount = 5}
        layout.ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, 170))
        layout.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100))
        layout.RowStyles.Add(New RowStyle(SizeType.Absolute, 54))
        layout.RowStyles.Add(New RowStyle(SizeType.Absolute, 36))
        layout.RowStyles.Add(New RowStyle(SizeType.Absolute, 36))
        layout.RowStyles.Add(New RowStyle(SizeType.Absolute, 40))
        layout.RowStyles.Add(New RowStyle(SizeType.Percent, 100))

        Dim description = ZenvinorUiTheme.CreateMutedLabel("At EPLAN Platform startup, the connected SSID selects an existing named workspace." & Environment.NewLine & "SSID matching is case-sensitive. No match leaves EPLAN's workspace unchanged. Not used by proD.")
        description.Dock = DockStyle.Fill
        layout.Controls.Add(description, 0, 0)
        layout.SetColumnSpan(description, 2)
        layout.Controls.Add(ZenvinorUiTheme.CreateMutedLabel("Wi-Fi SSID"), 0, 1)
        layout.Controls.Add(ZenvinorUiTheme.CreateMutedLabel("EPLAN workspace name"), 0, 2)
        For Each input As Control In {_ssid, _workspace}
            input.Anchor = AnchorStyles.Left Or AnchorStyles.Right
            ZenvinorUiTheme.StyleInput(input)
        Next
        layout.Controls.Add(_ssid, 1, 1)
        layout.Controls.Add(_workspace, 1, 2)

        Dim editorButtons As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .WrapContents = False}
        For Each button As Button In {addButton, removeButton, connectedButton}
            button.AutoSize = True
            editorButtons.Controls.Add(button)
        Next
        layout.Controls.Add(editorButtons, 0, 3)
        layout.SetColumnSpan(editorButtons, 2)

        _list.Dock = DockStyle.Fill
        _list.Columns.Add("Wi-Fi SSID", 300)
        _list.Columns.Add("EPLAN workspace", 450)
        ZenvinorUiTheme.PrepareListView(_list)
        AddHandler _list.DrawColumnHeader, Sub(sender, e) ZenvinorUiTheme.DrawListHeader(e, _list.Font, _sortColumn, _sortDescending)
        AddHandler _list.DrawSubItem, Sub(sender, e) ZenvinorUiTheme.DrawListCell(e, _list.Font, ZenvinorUiTheme.TextColor)
        ' Lets the second column fill the rest of the width, with a floor of 180. With the first
        ' column at 300, a client width of 700 gives 400, and a width of 400 gives 180 instead of
        ' 100.
        AddHandler _list.Resize, Sub() _list.Columns(1).Width = Math.Max(180, _list.ClientSize.Width - _list.Columns(0).Width)
        AddHandler _list.ColumnClick, Sub(sender As Object, e As ColumnClickEventArgs)
                                          ' Must run before _sortColumn is updated. Clicking the
                                          ' current column flips the direction; clicking another
                                          ' column resets it to ascending. For example, ascending
                                          ' on column 0, then clicking 0, gives descending;
                                          ' clicking 1 next gives ascending.
                                          _sortDescending = _sortColumn = e.Column AndAlso Not _sortDescending
                                          _sortColumn = e.Column
                                          ReloadMappings()
                                      End Sub
        ' Loading the row lets Add / update overwrite that SSID. Changing the SSID text instead
        ' adds a new key and keeps the old one.
        AddHandler _list.SelectedIndexChanged, Sub()
                                                   If _list.SelectedItems.Count = 0 Then Return
                                                   _ssid.Text = _list.SelectedItems(0).Text
                                                   _workspace.Text = _list.SelectedItems(0).SubItems(1).Text
                                               End Sub
        layout.Controls.Add(_list, 0, 4)
        layout.SetColumnSpan(_list, 2)

        AddHandler addButton.Click, Sub() StoreEditor()
        ' Takes the key from the selected row, not from the editor fields. The confirmation
        ' defaults to No.
        AddHandler removeButton.Click, Sub()
                                           If _list.SelectedItems.Count = 0 Then Return
                                           Dim ssid = _list.SelectedItems(0).Text
                                           If MessageBox.Show(Me, "Remove the workspace mapping for '" & ssid & "'? EPLAN workspaces themselves are not deleted.", "Remove mapping", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) <> DialogResult.Yes Then Return
                                           Mappings.Remove(ssid)
                                           _ssid.Clear()
                                           _workspace.Clear()
                                           ReloadMappings()
                                       End Sub
        ' Handles zero, one or several connected networks. With several, the names are only listed
        ' and the field is left for the user to fill. Any exception from the reader is shown in
        ' full rather than ending the dialog.
        AddHandler connectedButton.Click, Sub()
                                              Try
                                                  Dim ssids = WifiSsidReader.GetConnectedSsids()
                                                  If ssids.Count = 0 Then
                                                      _status.Text = "No connected Wi-Fi network. You can enter an SSID manually."
                                                  ElseIf ssids.Count = 1 Then
                                                      _ssid.Text = ssids(0)
                                                      _status.Text = "Connected SSID loaded. Enter its EPLAN workspace, then Add / update."
                                                  Else
                                                      MessageBox.Show(Me, "Multiple Wi-Fi networks are connected. Enter the desired SSID:" & Environment.NewLine & String.Join(Environment.NewLine, ssids), "Connected Wi-Fi", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                                  End If
                                              Catch ex As Exception
                                                  MessageBox.Show(Me, ex.ToString(), "Wi-Fi detection", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                              End Try
                                          End Sub
        AddHandler save.Click, Sub()
                                   ' Commits the fields only when either one holds text. If
                                   ' validation fails, the dialog stays open so the input can be
                                   ' corrected. Empty fields close the dialog directly.
                                   If (_ssid.Text.Length > 0 OrElse _workspace.Text.Length > 0) AndAlso Not StoreEditor() Then Return
                                   DialogResult = DialogResult.OK
                                   Close()
                               End Sub
        AddHandler cancel.Click, Sub() Close()

        _toolTip.SetToolTip(addButton, "Add an SSID or update its mapped workspace; names must match EPLAN exactly")
        _toolTip.SetToolTip(removeButton, "Remove the selected mapping only")
        _toolTip.SetToolTip(connectedButton, "Read the currently connected SSID; Windows may require Location permission")
        _toolTip.SetToolTip(save, "Save all mappings, including the edited fields (Enter)")
        _toolTip.SetToolTip(cancel, "Discard all mapping changes (Esc)")
        Controls.Add(layout)
        Controls.Add(ZenvinorUiTheme.CreateFooter(cancel, save))
        Controls.Add(ZenvinorUiTheme.CreateStatusBar(_status, "Workspace must exist in the selected EPLAN version"))
        AcceptButton = save
        CancelButton = cancel
        ActiveControl = _ssid

        ReloadMappings()
    End Sub

    ''' <summary>
    ''' Returns False and leaves the fields untouched when the input is invalid. Otherwise it adds
    ''' or overwrites the entry, clears the fields and refreshes the list. Only the workspace name
    ''' is trimmed, so leading or trailing spaces stay part of the SSID key. The limit counts UTF-8
    ''' bytes rather than characters: 32 ASCII letters pass, but 11 characters that take 3 bytes
    ''' each (33 bytes) are rejected.
    ''' </summary>
    Private Function StoreEditor() As Boolean
        Dim workspace = _workspace.Text.Trim()
        If String.IsNullOrWhiteSpace(_ssid.Text) OrElse Encoding.UTF8.GetByteCount(_ssid.Text) > 32 OrElse workspace.Length = 0 OrElse _ssid.Text.Any(Function(character) Char.IsControl(character)) OrElse workspace.Any(Function(character) Char.IsControl(character)) Then
            MessageBox.Show(Me, "Enter an SSID (maximum 32 UTF-8 bytes) and a workspace name without control characters.", "Wi-Fi workspace", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        End If

        ' The indexer inserts a new SSID or replaces the workspace of an existing one, so
        ' duplicates cannot arise.
        Mappings(_ssid.Text) = workspace
        _ssid.Clear()
        _workspace.Clear()
        ReloadMappings()
        Return True
    End Function

    ''' <summary>
    ''' Rebuilds the whole list from Mappings and replaces whatever message the status label held.
    ''' </summary>
    Private Sub ReloadMappings()
        _list.Items.Clear()
        ' Orders by key or value with ordinal comparison, so uppercase sorts before lowercase:
        ' "Zeta" comes before "alpha" because 'Z' has a lower code than 'a'.
        Dim sorted = If(_sortDescending, Mappings.OrderByDescending(Function(pair) If(_sortColumn = 0, pair.Key, pair.Value), StringComparer.Ordinal), Mappings.OrderBy(Function(pair) If(_sortColumn = 0, pair.Key, pair.Value), StringComparer.Ordinal))
        For Each pair As KeyValuePair(Of String, String) In sorted
            Dim item As New ListViewItem(pair.Key)
            item.SubItems.Add(pair.Value)
            _list.Items.Add(item)
        Next
        _status.Text = Mappings.Count.ToString() & " mapping(s). Changes apply to future EPLAN launches."
    End Sub

    ''' <summary>
    ''' The ToolTip was created without a container and is not a control on the form, so it is
    ''' disposed here explicitly.
    ''' </summary>
    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing Then _toolTip.Dispose()
        MyBase.Dispose(disposing)
    End Sub
End Class
