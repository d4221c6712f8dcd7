' Finds project files by extension, walking directory trees depth-first with an explicit stack and
' skipping reparse points, offline entries and unreadable folders. Each skip is logged to a new
' file in the temp folder. SearchProjects can be cancelled, throttles its progress messages and
' returns the unique matches sorted, with the skip count and the log path.
' ScanAndPopulateProjectsList runs the search over a few common folders and passes the results to
' the main form; RefreshProjectLabels asks that form to refresh each project row, and both do
' nothing for any other form.
Imports System.IO
Imports System.Threading

Namespace Services
    Public Class ProjectSearchResult
        Public ReadOnly Projects As New List(Of String)()
        Public Property SkippedCount As Integer
        Public Property LogFile As String
    End Class

    Public Class ProjectService

        ''' <summary>
        ''' A file-dialog filter as description|pattern pairs: one entry for all three extensions,
        ''' then the first two together and the third on its own.
        ''' </summary>
        Public Const ProjectFilter As String =
            "EPLAN projects (*.elk;*.ell;*.hxproj)|*.elk;*.ell;*.hxproj|EPLAN Platform (*.elk;*.ell)|*.elk;*.ell|Harness / Cable proD (*.hxproj)|*.hxproj"

        ''' <summary>
        ''' Case-insensitive match on the extension with its dot: "A.ELK" is accepted, while a file
        ''' with no extension gives "" and is rejected.
        ''' </summary>
        Public Shared Function IsSupportedProject(filePath As String) As Boolean
            Dim extension = Path.GetExtension(filePath)

            Return extension.Equals(".elk", StringComparison.OrdinalIgnoreCase) _
                OrElse extension.Equals(".ell", StringComparison.OrdinalIgnoreCase) _
                OrElse extension.Equals(".hxproj", StringComparison.OrdinalIgnoreCase)
        End Function

        Public Shared Function IsProDProject(filePath As String) As Boolean

            Return Path.GetExtension(filePath).Equals(".hxproj", StringComparison.OrdinalIgnoreCase)
        End Function

        ''' <summary>
        ''' Only ready fixed drives are kept, so removable, network and not-ready drives are left
        ''' out; each entry is a root such as C:\.
        ''' </summary>
        Public Shared Function GetFixedDriveRoots() As List(Of String)

            Return IO.DriveInfo _
                .GetDrives() _
                .Where(Function(drive) drive.DriveType = DriveType.Fixed AndAlso drive.IsReady) _
                .Select(Function(drive) drive.RootDirectory.FullName) _
                .ToList()
        End Function

        Public Shared Function SearchProjects(
                                             roots As IEnumerable(Of String),
                                             cancellation As CancellationToken,
                                             progress As IProgress(Of String)) _
            As ProjectSearchResult

            ' The "N" format gives 32 hex digits without hyphens, so each search writes to its own
            ' log file.
            Dim result = New ProjectSearchResult With {
                .LogFile = IO.Path.Combine(
                    IO.Path.GetTempPath(),
                    "ZenviNor_ProjectSearch_" & Guid.NewGuid().ToString("N") & ".log")
            }

            ' Holds full paths compared case-insensitively, so a folder reached twice, for example
            ' a root given twice, is read only once.
            Dim visited = New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
            Dim projects = New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
            ' The Stack constructor pushes in enumeration order, so reversing puts the first root
            ' on top: roots A, B are pushed as B, A, and A is popped first.
            Dim pending = New Stack(Of String)(roots.Reverse())

            Dim elapsedTimer = Stopwatch.StartNew()

            ' False overwrites any existing file; AutoFlush keeps the log complete up to the point
            ' where a cancellation or other exception leaves the loop.
            Using writer = New StreamWriter(result.LogFile, False, System.Text.Encoding.UTF8)
                writer.AutoFlush = True
                writer.WriteLine(DateTime.Now.ToString("o") & " Search started. Reparse points and offline entries are not traversed.")

                While pending.Count > 0


                    ' Cancelling throws OperationCanceledException out of the method; the writer
                    ' is still closed, but the partial result is lost.
                    cancellation.ThrowIfCancellationRequested()

                    ' GetFullPath normalizes the path, so C:\a\..\b and C:\b collide in visited.
                    Dim directoryPath = IO.Path.GetFullPath(pending.Pop())

                    If Not visited.Add(directoryPath) Then

                        Continue While
                    End If

                    ' Sends at most one report per 200 ms, and only when a new folder is about to
                    ' be read.
                    If elapsedTimer.ElapsedMilliseconds >= 200 Then

                        If progress IsNot Nothing Then
                            progress.Report(
                                $"{projects.Count} project(s), {result.SkippedCount} skipped. Searching {directoryPath}")
                        End If
                        elapsedTimer.Restart()
                    End If

                    Try
                        Dim currentDirectory = New DirectoryInfo(directoryPath)

                        ' The folder itself is tested too, so a root that is a junction or link is
                        ' skipped, and link loops are never followed.
                        If (currentDirectory.Attributes And (FileAttributes.ReparsePoint Or FileAttributes.Offline)) <> 0 Then

                            result.SkippedCount += 1
                            writer.WriteLine("SKIP reparse/offline: " & directoryPath)
                            Continue While
                        End If

                        ' Entries are enumerated lazily; if this throws part-way, the files and
                        ' folders already seen stay in the sets and on the stack.
                        For Each item In currentDirectory.EnumerateFileSystemInfos()
                            cancellation.ThrowIfCancellationRequested()

                            If (item.Attributes And (FileAttributes.ReparsePoint Or FileAttributes.Offline)) <> 0 Then

                                result.SkippedCount += 1
                                writer.WriteLine("SKIP reparse/offline: " & item.FullName)
                            ElseIf (item.Attributes And FileAttributes.Directory) <> 0 Then
                                pending.Push(item.FullName)
                            ElseIf IsSupportedProject(item.FullName) Then
                                projects.Add(item.FullName)
                            End If
                        Next
                    Catch ex As Exception When TypeOf ex Is UnauthorizedAccessException OrElse
                                               TypeOf ex Is IOException OrElse
                                               TypeOf ex Is Security.SecurityException
                        ' Only the three filtered exception types are caught, each counting once
                        ' for the folder; any other exception leaves SearchProjects.
                        result.SkippedCount += 1
                        writer.WriteLine("SKIP " & directoryPath & Environment.NewLine & ex.ToString())
                    End Try
                End While

                ' Sorted by file name first, then by full path, both ignoring case: D:\x\a.elk
                ' comes before C:\y\b.elk.
                result.Projects.AddRange(
                    projects _
                        .OrderBy(Function(projectFile) IO.Path.GetFileName(projectFile), StringComparer.OrdinalIgnoreCase) _
                        .ThenBy(Function(projectFile) projectFile, StringComparer.OrdinalIgnoreCase))
                writer.WriteLine($"{DateTime.Now:o} Finished: {result.Projects.Count} projects; {result.SkippedCount} skipped entries.")
            End Using

            Return result
        End Function

        ''' <summary>
        ''' Runs synchronously on the caller's thread, with no cancellation and no progress; folders
        ''' that do not exist are filtered out before the search.
        ''' </summary>
        Public Shared Sub ScanAndPopulateProjectsList(form As Form)
            Dim mainWindow = TryCast(form, MainForm)

            If mainWindow IsNot Nothing Then

                Dim commonLocations = New String() {
                    IO.Path.Combine(
                        Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments),
                        "EPLAN"),
                    IO.Path.Combine(
                        Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments),
                        "EPLAN Projects"),
                    "C:\EPLAN\Projects",
                    "C:\EPLAN\Data\Projects"
                }

                Try

                    Dim result = SearchProjects(commonLocations.Where(Function(folder) IO.Directory.Exists(folder)), CancellationToken.None, Nothing)

                    mainWindow.AddDiscoveredProjects(result.Projects, False)

                    If result.SkippedCount > 0 Then

                        mainWindow.ReportProjectStatus($"Common-folder scan: {result.SkippedCount} skipped entries. Log: {result.LogFile}")
                    End If
                Catch ex As Exception

                    ' Any exception, including one from the form's own methods, is shown with its
                    ' full text.
                    MessageBox.Show(form, "Could not scan common project folders: " & ex.ToString(), "Project search", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
            End If
        End Sub

        Public Shared Sub RefreshProjectLabels(form As Form)

            Dim mainWindow = TryCast(form, MainForm)

            If mainWindow IsNot Nothing Then

                For Each row In mainWindow.ProjectRows

                    mainWindow.PopulateProjectVersion(row)
                Next
            End If
        End Sub

    End Class
End Namespace
