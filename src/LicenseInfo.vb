''' <summary>
''' Holds the result of a license check and turns it into feature answers and a status line.
''' HasFeature and InGrace only give True when State is Licensed. Describe picks its wording by
''' State and, for a license, asks InGrace whether to show the grace end date. Expiry is compared
''' against Date.UtcNow and converted to local time only for display.
''' </summary>
Public Class LicenseInfo
    Public Property State As LicenseState = LicenseState.Free
    Public Property Product As String = String.Empty
    Public Property Username As String = String.Empty
    Public Property Company As String = String.Empty
    Public Property MachineId As String = String.Empty
    Public Property IssuedAt As Date?
    Public Property ExpiresAt As Date?
    Public Property GraceDays As Integer
    Public Property MaxProjects As Integer
    Public Property MaxEplanVersions As Integer
    Public Property TrialDaysLeft As Integer
    Public Property Problem As String = String.Empty
    Public Property LicenseId As String = String.Empty
    Public Property LifecycleStatus As String = String.Empty
    ''' <summary>
    ''' Keys match case-insensitively, so "Export" and "export" share one entry.
    ''' </summary>
    Public Property Features As New Dictionary(Of String, Boolean)(StringComparer.OrdinalIgnoreCase)

    ''' <summary>
    ''' Any state other than Licensed returns False even if whenMissing is True. Under Licensed, a
    ''' stored key returns its value and an absent key returns whenMissing.
    ''' </summary>
    Public Function HasFeature(name As String, Optional whenMissing As Boolean = False) As Boolean
        If State <> LicenseState.Licensed Then Return False
        Dim v As Boolean
        If Features.TryGetValue(name, v) Then Return v
        Return whenMissing
    End Function

    Public ReadOnly Property InGrace As Boolean
        Get
            ' This is True once a dated license has passed ExpiresAt. It does not read GraceDays,
            ' which Describe only uses to compute the date it prints.
            Return State = LicenseState.Licensed AndAlso
                   ExpiresAt.HasValue AndAlso Date.UtcNow > ExpiresAt.Value
        End Get
    End Property

    Public Function Describe() As String
        Dim caps = $"{MaxProjects} projects, {MaxEplanVersions} EPLAN versions"
        Select Case State
            Case LicenseState.Blocked
                Return "License blocked: " & Problem
            Case LicenseState.Licensed
                Dim who = (If(Username.Length > 0, Username, "unknown user")) &
                          (If(Company.Length > 0, " (" & Company & ")", String.Empty))
                ' With GraceDays 14 and a passed expiry, the text shows the expiry day and the day
                ' 14 days later. A null ExpiresAt reads "permanent".
                Dim until = If(ExpiresAt.HasValue,
                    If(InGrace,
                        $"EXPIRED {ExpiresAt.Value.ToLocalTime():yyyy-MM-dd}, grace period until {ExpiresAt.Value.AddDays(GraceDays).ToLocalTime():yyyy-MM-dd}",
                        $"valid until {ExpiresAt.Value.ToLocalTime():yyyy-MM-dd}"),
                    "permanent")
                Return "Licensed to " & who & ", " & until & " - " & caps
            Case LicenseState.Trial
                Return $"Trial, {TrialDaysLeft} day(s) left - {caps}"
            Case LicenseState.TrialExpired
                Return "Trial ended: Free mode - " & caps
            Case LicenseState.Expired
                ' When ExpiresAt is empty, the date part is left out of the text.
                Return "License expired " & (If(ExpiresAt.HasValue, ExpiresAt.Value.ToLocalTime().ToString("yyyy-MM-dd"), String.Empty)) & ": Free mode - " & caps
            ' This branch covers Free and any State value not handled above.
            Case Else ' Free (no license)
                Return "Free mode (no license) - " & caps
        End Select
    End Function
End Class
