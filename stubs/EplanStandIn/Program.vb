' Stand-in for EPLAN.exe and the Harness / Cable proD studios (HStudio.exe, CStudio.exe): the CAD
' host cannot be had here. Each start appends its own file name, working folder and arguments to
' starts.log beside it, then ends. It does nothing else.
Imports System.IO

Module Program

    Sub Main(args As String())
        Dim lines As New List(Of String) From {
            "start: " & Path.GetFileName(Reflection.Assembly.GetEntryAssembly().Location),
            "folder: " & Environment.CurrentDirectory}
        For Each argument In args
            lines.Add("arg: " & argument)
        Next
        File.AppendAllLines(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "starts.log"), lines)
    End Sub

End Module
