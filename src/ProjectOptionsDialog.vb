' A modal dialog for editing one project's directory scheme name, which can also flag the project
' for removal from a list. The caller passes the project path and current scheme, shows the
' dialog, and on OK reads PathsScheme and RemoveProject. Both Save and Remove return OK, so
' RemoveProject is what tells them apart. Save rejects names containing quotes or control
' characters. The scheme box is disabled for projects that ProjectService.IsProDProject reports
' true.
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Diagnostics.CodeAnalysis
Imports WeldeRo.Services
Imports Microsoft.Win32

Public Class ProjectOptionsDialog
    Inherits Form

    Private ReadOnly _scheme As New TextBox()
    Private ReadOnly _toolTip As New ToolTip()

    ''' <summary>
    ''' Set to True only after the user confirms removal with Yes; the dialog itself deletes
    ''' nothing.
    ''' </summary>
    Public Property RemoveProject As Boolean

    ''' <summary>
    ''' Leading and trailing whitespace is dropped, so "  Std " returns "Std" and an all-blank entry
    ''' returns an empty string.
    ''' </summary>
    Public ReadOnly Property PathsScheme As String
        Get
            Return _scheme.Text.Trim()
        End Get
    End Property

    Public Sub New(projectPath As String, scheme As String)
        ZenvinorUiTheme.ApplyDialogBase(Me, "Project options", 700, 280)

        Dim save = ZenvinorUiTheme.CreateButton("Save", True)
        Dim cancel = ZenvinorUiTheme.CreateButton("Cancel", False)
        Dim remove = ZenvinorUiTheme.CreateButton("Remove from list", False)

        Dim content As New TableLayoutPanel() With {
            .Dock = DockStyle.Fill,
            .Padding = New Padding(20),
            .ColumnCount = 1,
            .RowCount = 4
        }
        ' Fixed heights for the path, section label and input rows; the hint row gets all
        ' remaining height.
        content.RowStyles.Add(New RowStyle(SizeType.Absolute, 48))
        content.RowStyles.Add(New RowStyle(SizeType.Absolute, 28))
        content.RowStyles.Add(New RowStyle(SizeType.Absolute, 34))
        content.RowStyles.Add(New RowStyle(SizeType.Percent, 100))

        Dim pathLabel = ZenvinorUiTheme.CreateMutedLabel(projectPath)
        ' With AutoSize off and the label docked, AutoEllipsis can truncate a long path to the row
        ' width.
        pathLabel.AutoSize = False
        pathLabel.Dock = DockStyle.Fill
        pathLabel.AutoEllipsis = True
        content.Controls.Add(pathLabel, 0, 0)

        content.Controls.Add(ZenvinorUiTheme.CreateSectionLabel("Directory scheme (PathsScheme)"), 0, 1)
        _scheme.Text = scheme
        _scheme.Dock = DockStyle.Fill
        ZenvinorUiTheme.StyleInput(_scheme)
        Dim proDProject = ProjectService.IsProDProject(projectPath)
        ' When disabled, the box still holds the passed scheme, so PathsScheme still returns it.
        _scheme.Enabled = Not proDProject
        content.Controls.Add(_scheme, 0, 2)
        Dim hint = ZenvinorUiTheme.CreateMutedLabel(If(proDProject, "Harness / Cable proD uses its own startup options; Platform directory schemes do not apply.",
                                                     "Enter an existing EPLAN directory scheme name. Blank inherits the global option." & Environment.NewLine &
                                                     "Projects with different effective schemes must be launched separately."))
        hint.Dock = DockStyle.Fill
        content.Controls.Add(hint, 0, 3)

        AddHandler save.Click, Sub()
            ' This checks the untrimmed text, so 'My"Scheme' is rejected and the dialog stays
            ' open. Tabs and newlines count as control characters.
            If _scheme.Text.IndexOf(""""c) >= 0 OrElse _scheme.Text.Any(Function(character As Char) Char.IsControl(character)) Then
                MessageBox.Show(Me, "A directory scheme name cannot contain quotes or control characters.", "Directory scheme",
                                MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
            End If
            DialogResult = DialogResult.OK
            Close()
        End Sub
        ' DialogResult is never set here, so a ShowDialog caller sees Cancel.
        AddHandler cancel.Click, Sub() Close()
        AddHandler remove.Click, Sub()
                                     ' Button2 makes No the default, so pressing Enter does not
                                     ' remove the entry.
                                     If MessageBox.Show(Me, "Remove this project from the Startup Suite list?" & Environment.NewLine &
                                                         projectPath & Environment.NewLine &
                                                         "No project files or folders will be deleted.", "Remove project",
                                                         MessageBoxButtons.YesNo, MessageBoxIcon.Question,
                                                         MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                                         RemoveProject = True
                                         DialogResult = DialogResult.OK
                                         Close()
                                     End If
                                 End Sub

        _toolTip.SetToolTip(save, "Apply the project options (Enter)")
        _toolTip.SetToolTip(cancel, "Discard changes (Esc)")
        _toolTip.SetToolTip(remove, "Remove this list entry only; no files are deleted")

        Controls.Add(content)
        Controls.Add(ZenvinorUiTheme.CreateFooter(New Button() {cancel, save, remove}))
        ' Enter triggers Save, including its validation, and Esc triggers Cancel, matching the
        ' tooltips.
        AcceptButton = save
        CancelButton = cancel
        ActiveControl = _scheme
    End Sub

    Protected Overrides Sub Dispose(disposing As Boolean)
        ' The ToolTip is not in Controls, so it is disposed explicitly here.
        If disposing Then _toolTip.Dispose()
        MyBase.Dispose(disposing)
    End Sub

End Class
