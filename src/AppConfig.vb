''' <summary>
''' Wi-Fi requirement for launching
''' </summary>
Public Enum WifiRequirement
    ''' <summary>
    ''' Any is the first member, so it has the value 0, the default for a field of this enum;
    ''' ElcadWifi is 1 and EcadWifi is 2.
    ''' </summary>
    Any
    ElcadWifi
    EcadWifi
End Enum

''' <summary>
''' Represents an application configuration with its settings
''' </summary>
Public Class AppConfig
    ' Identifier
    Public Property Id As Guid

    ' Application settings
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
    Public Property WgxFileNames As List(Of String) = New List(Of String)()
    Public Property AutoStartApp As Boolean 'depreceated
    Public Property CloseApp As Boolean 'depreceated
    Public Property StartScript As Boolean 'depreceated
    Public Property AttachScript As Boolean 'depreceated
    ''' <summary>
    ''' A new instance starts at Any, so EnsureWifiDefaults leaves it as it is unless the value has
    ''' been set to -1.
    ''' </summary>
    Public Property WifiRequirement As WifiRequirement = WifiRequirement.Any

    Public Sub EnsureWifiDefaults()
        ' Only -1, which matches none of the three members, is replaced; Any, ElcadWifi and
        ' EcadWifi stay. Example: -1 with IsElcadProject True gives ElcadWifi, and with False
        ' gives EcadWifi.
        If WifiRequirement = CType(-1, WifiRequirement) Then
            If IsElcadProject Then
                WifiRequirement = WifiRequirement.ElcadWifi
            Else
                WifiRequirement = WifiRequirement.EcadWifi
            End If
        End If
    End Sub

    ''' <summary>
    ''' Creates a deep copy of the configuration
    ''' </summary>
    ''' <returns>New AppConfig instance with copied values</returns>
    Public Function Clone() As AppConfig
        ' The copy gets a fresh Id, so it never shares identity with the source. WgxFileNames is
        ' copied into a new list, so edits to one list do not show in the other; a Nothing list
        ' makes the List constructor throw.
        Dim clonedConfig = New AppConfig() With {
            .Id = Guid.NewGuid(),
            .Name = Name,
            .ApplicationPath = ApplicationPath,
            .ApplicationCommandLine = ApplicationCommandLine,
            .ScriptPath = ScriptPath,
            .DelaySeconds = DelaySeconds,
            .IsElcadProject = IsElcadProject,
            .IsProDProject = IsProDProject,
            .InitialTimeout = InitialTimeout,
            .CloseAppTimeout = CloseAppTimeout,
            .SkipScriptAttach = SkipScriptAttach,
            .WgxFileNames = New List(Of String)(WgxFileNames),
            .AutoStartApp = AutoStartApp,
            .CloseApp = CloseApp,
            .StartScript = StartScript,
            .AttachScript = AttachScript,
            .WifiRequirement = WifiRequirement
        }
        clonedConfig.EnsureWifiDefaults()
        Return clonedConfig
    End Function

End Class
