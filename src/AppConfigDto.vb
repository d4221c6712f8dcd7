''' <summary>
''' Carries the same settings as AppConfig except Id, in the flat shape XmlSerializer writes into
''' the configuration file; ConfigManager converts to and from it, and each conversion back gives a
''' new Id.
''' </summary>
Public Class AppConfigDto
    Public Property Name As String
    Public Property ApplicationPath As String
    Public Property ApplicationCommandLine As String
    Public Property ScriptPath As String
    Public Property DelaySeconds As Integer
    Public Property IsElcadProject As Boolean
    Public Property IsProDProject As Boolean
    Public Property InitialTimeout As Integer
    Public Property CloseAppTimeout As Integer
    Public Property SkipScriptAttach As Boolean
    Public Property WgxFileNames As List(Of String)
    Public Property AutoStartApp As Boolean
    Public Property CloseApp As Boolean
    Public Property StartScript As Boolean
    Public Property AttachScript As Boolean
    Public Property WifiRequirement As WifiRequirement

End Class
