' Holds one license's entitlements as plain settable properties, with no validation or logic of
' its own; only Status starts with a value.
Option Strict On

Imports WeldeRo
Imports System.Security.Cryptography
Imports System.Text.Json
Imports System.Text.Json.Nodes
Imports System.Net.Http

Namespace Global.BrileTra
    Public NotInheritable Class LicenseEntitlements
        Public Property LicenseId As String
        Public Property Product As String
        Public Property Username As String
        Public Property Company As String
        Public Property MachineId As String
        Public Property Model As String
        Public Property IssuedAt As Date
        Public Property NotBefore As Date
        ''' <summary>
        ''' Being nullable, this can hold Nothing, which the class leaves uninterpreted; callers
        ''' decide what a missing expiry means.
        ''' </summary>
        Public Property ExpiresAt As Date?
        Public Property GraceDays As Integer
        Public Property MaxProjects As Integer
        Public Property MaxEplanVersions As Integer
        Public Property OfflineDays As Integer
        Public Property OnlineEnforcement As Boolean
        Public Property MinimumVersion As Version
        Public Property MaximumVersion As Version
        Public Property UpdatesThrough As Date?
        ''' <summary>
        ''' Starts as Nothing until assigned, so readers must check it before looking up a feature.
        ''' </summary>
        Public Property Features As Dictionary(Of String, Boolean)
        ''' <summary>
        ''' This default text stays until a caller overwrites Status.
        ''' </summary>
        Public Property Status As String = "Online enforcement not configured; signed offline policy is prepared."
    End Class

End Namespace
