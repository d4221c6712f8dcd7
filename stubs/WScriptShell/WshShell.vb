' Stand-in for the Windows Script Host shell object (ProgId "WScript.Shell"), which cannot be had
' here. It has only what the program calls: CreateShortcut, and the shortcut's TargetPath,
' Arguments, IconLocation, WorkingDirectory and Save. A shortcut file is plain text, one
' "Name=value" line per field.
Imports System.IO
Imports System.Runtime.InteropServices

<ProgId("WScript.Shell"), ComVisible(True)>
Public Class WshShell

    ''' <summary>Opens the shortcut at the path: an existing one with its fields, else a new one.</summary>
    Public Function CreateShortcut(pathLink As String) As WshShortcut
        Return New WshShortcut(pathLink)
    End Function

End Class

<ComVisible(True)>
Public Class WshShortcut

    Private ReadOnly _path As String
    Public Property TargetPath As String = String.Empty
    Public Property Arguments As String = String.Empty
    Public Property IconLocation As String = String.Empty
    Public Property WorkingDirectory As String = String.Empty

    Friend Sub New(pathLink As String)
        _path = pathLink
        If Not File.Exists(pathLink) Then Return
        For Each line In File.ReadAllLines(pathLink)
            Dim separator = line.IndexOf("="c)
            If separator < 0 Then Continue For
            Dim value = line.Substring(separator + 1)
            Select Case line.Substring(0, separator)
                Case "TargetPath" : TargetPath = value
                Case "Arguments" : Arguments = value
                Case "IconLocation" : IconLocation = value
                Case "WorkingDirectory" : WorkingDirectory = value
            End Select
        Next
    End Sub

    ''' <summary>Writes the shortcut's fields into its file.</summary>
    Public Sub Save()
        File.WriteAllLines(_path, {"TargetPath=" & TargetPath, "Arguments=" & Arguments, "IconLocation=" & IconLocation, "WorkingDirectory=" & WorkingDirectory})
    End Sub

End Class
