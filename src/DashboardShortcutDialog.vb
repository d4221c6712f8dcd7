' Shows a modal dialog that asks for a shortcut name and a group subfolder, and returns the full
' path of a .lnk file to create there, or an empty string when the dialog is dismissed. Open
' builds the form, fills the group list from the visible subfolders of the shortcuts folder and
' lays out rows through AddRow. The Save handler cleans up the name and group, creates the group
' folder and stores the path in a local that Open returns once the dialog closes with OK. Only the
' path is produced here; no shortcut file is written.
Imports System.Drawing
Imports System.Text.RegularExpressions
Imports System.Windows.Forms

Public NotInheritable Class DashboardShortcutDialog

    ''' <summary>
    ''' First entry of the group list; choosing it, or leaving the group empty, puts the shortcut
    ''' directly in the shortcuts folder instead of a subfolder.
    ''' </summary>
    Private Const MainGroupText As String = "My shortcuts (main folder)"

    ''' <summary>
    ''' The constructor is private, so the class is used only through its shared Open function.
    ''' </summary>
    Private Sub New()
    End Sub

    ''' <summary>
    ''' shortcutsFolder must already exist, because its subfolders are listed before the form is
    ''' shown.
    ''' </summary>
    Public Shared Function Open(ByVal owner As IWin32Window, ByVal shortcutsFolder As String, ByVal defaultName As String) As String
        ' The Save handler captures savedPath, and Open reads it after the Using block; it stays
        ' empty unless Save gets as far as setting OK.
        Dim savedPath As String = String.Empty
        Using form As New Form
            ZenvinorUiTheme.ApplyDialogBase(form, "Save to Dashboard", 640, 250)

            Dim fields As New TableLayoutPanel With {.Dock = DockStyle.Fill, .Padding = New Padding(20, 12, 20, 8)}
            fields.ColumnCount = 2
            fields.ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, 150))
            fields.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100))

            Dim nameBox As New TextBox With {.Text = defaultName, .Anchor = AnchorStyles.Left Or AnchorStyles.Right}
            ' DropDown style allows free typing, so a name that is not in the list becomes a new
            ' group folder when saved.
            Dim groupCombo As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDown, .Anchor = AnchorStyles.Left Or AnchorStyles.Right}
            groupCombo.Items.Add(MainGroupText)
            ' Sorting ignores case, so the list order does not depend on the order the file system
            ' returns; hidden subfolders are left out.
            For Each existingFolder As String In System.IO.Directory.GetDirectories(shortcutsFolder).OrderBy(Function(name) name, StringComparer.OrdinalIgnoreCase)
                If (System.IO.File.GetAttributes(existingFolder) And System.IO.FileAttributes.Hidden) = 0 Then groupCombo.Items.Add(System.IO.Path.GetFileName(existingFolder))
            Next
            ' Preselecting the main-folder entry makes an untouched dialog save into the root
            ' shortcuts folder.
            groupCombo.SelectedIndex = 0
            ZenvinorUiTheme.StyleInput(nameBox)
            ZenvinorUiTheme.StyleInput(groupCombo)

            Dim header As Label = ZenvinorUiTheme.CreateSectionLabel("ZenviNor Dashboard shortcut")
            header.Dock = DockStyle.Fill
            Dim hint As Label = ZenvinorUiTheme.CreateMutedLabel("Type a new group name to create that group. Folder: " & shortcutsFolder)
            hint.TextAlign = ContentAlignment.TopLeft

            ' The header passes no field, so AddRow spans it over both columns; the hint passes no
            ' caption and sits only under the input column.
            AddRow(fields, 34, header, Nothing)
            AddRow(fields, 38, New Label With {.Text = "Name", .Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleLeft, .ForeColor = ZenvinorUiTheme.TextColor}, nameBox)
            AddRow(fields, 38, New Label With {.Text = "Group", .Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleLeft, .ForeColor = ZenvinorUiTheme.TextColor}, groupCombo)
            AddRow(fields, 40, Nothing, hint)
            form.Controls.Add(fields)

            Dim cancel As Button = ZenvinorUiTheme.CreateButton("Cancel", False)
            cancel.DialogResult = DialogResult.Cancel
            Dim save As Button = ZenvinorUiTheme.CreateButton("Save", True)
            AddHandler save.Click, Sub(sender As Object, e As System.EventArgs)
                                       ' Every character other than a word character, hyphen, dot
                                       ' or space becomes an underscore, after trimming; for
                                       ' example "Plant A/B: v2" becomes "Plant A_B_ v2".
                                       Dim name As String = Regex.Replace(nameBox.Text.Trim(), "[^\w\-. ]", "_")
                                       ' A name that is empty after trimming falls back to
                                       ' defaultName as it was passed in.
                                       If name.Length = 0 Then name = defaultName
                                       Dim selectedGroup As String = groupCombo.Text.Trim()
                                       Dim targetFolder As String = shortcutsFolder
                                       ' The comparison with MainGroupText is exact and
                                       ' case-sensitive, so only that entry, or an empty text,
                                       ' maps to the root folder.
                                       If selectedGroup.Length > 0 AndAlso selectedGroup <> MainGroupText Then
                                           Dim invalidCharacters As Char() = System.IO.Path.GetInvalidFileNameChars()
                                           targetFolder = System.IO.Path.Combine(shortcutsFolder, New String(selectedGroup.Select(Function(character) If(invalidCharacters.Contains(character), "_"c, character)).ToArray()).Trim().TrimEnd("."c))
                                       End If
                                       Try
                                           ' CreateDirectory does nothing for an existing folder.
                                           ' On failure the handler returns before setting
                                           ' DialogResult, so the dialog stays open for another
                                           ' try.
                                           System.IO.Directory.CreateDirectory(targetFolder)
                                       Catch exception As Exception
                                           MessageBox.Show(form, "The group folder could not be created:" & Environment.NewLine & targetFolder & Environment.NewLine & exception.Message, "Save to Dashboard", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                           Return
                                       End Try
                                       ' Nothing here checks whether a shortcut with this name
                                       ' already exists in the target folder.
                                       savedPath = System.IO.Path.Combine(targetFolder, name & ".lnk")
                                       ' Setting DialogResult closes the modal form, so ShowDialog
                                       ' returns OK.
                                       form.DialogResult = DialogResult.OK
                                   End Sub
            Call New ToolTip().SetToolTip(save, "Save the shortcut in this ZenviNor Dashboard group (Enter)")

            form.Controls.Add(ZenvinorUiTheme.CreateFooter(New Button() {cancel, save}))
            form.AcceptButton = save
            form.CancelButton = cancel
            ' Focus starts in the name box, and the caret is moved to the end so the suggested
            ' name can be extended directly.
            form.ActiveControl = nameBox
            nameBox.Select(nameBox.TextLength, 0)

            ' Cancel, Escape or closing the window returns an empty string instead of savedPath.
            If form.ShowDialog(owner) <> DialogResult.OK Then Return String.Empty
        End Using
        Return savedPath
    End Function

    ''' <summary>
    ''' Appends one fixed-height row, with the caption in column 0 and the field in column 1. A
    ''' caption without a field spans both columns; passing Nothing for both adds an empty row.
    ''' </summary>
    Private Shared Sub AddRow(ByVal table As TableLayoutPanel, ByVal height As Integer, ByVal caption As Control, ByVal field As Control)
        table.RowCount += 1
        table.RowStyles.Add(New RowStyle(SizeType.Absolute, height))
        ' RowCount starts at zero, so the new row's index is one less than the new count; on the
        ' third call the count goes from 2 to 3 and rowIndex is 2.
        Dim rowIndex As Integer = table.RowCount - 1
        If caption IsNot Nothing Then
            table.Controls.Add(caption, 0, rowIndex)
            If field Is Nothing Then table.SetColumnSpan(caption, 2)
        End If
        If field IsNot Nothing Then table.Controls.Add(field, 1, rowIndex)
    End Sub

End Class
