' Checks a signed license key against the running product, version and computer, and builds a
' LicenseEntitlements from its fields. Each failed rule throws InvalidDataException with a message
' meant for the user. Validate does the core checks and then, unless told not to, checks the
' signed activation and revocation documents cached in the license folder through CheckLocalState.
' Each cached document is paired with a DPAPI-protected watermark file holding revision, timestamp
' and hash, so an older, swapped or deleted document, or a clock set back, is refused.
' ImportStatus stores new documents and watermarks under a folder lock, RefreshOnline downloads
' them, and the Show methods wrap both for a Windows Forms owner window.
Imports WeldeRo
Imports System.IO
Imports System.Security.Cryptography
Namespace Global.BrileTra
Public NotInheritable Class LicensePolicy
    ''' <summary>
    ''' The private constructor keeps the class from being instantiated; every member is Shared.
    ''' </summary>
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Checks run in a fixed order: identity, product, machine, model and dates, limits, version
    ''' range, update rights, features, and finally the cached local state when checkActivation is
    ''' True. ImportStatus and RefreshOnline pass False. They must validate the key before any
    ''' activation exists, and this also keeps the background refresh from queueing itself again.
    ''' releasePath overrides the default release.signed beside the application.
    ''' </summary>
    Public Shared Function Validate(key As String, product As String, version As String, machine As String,
                                    folder As String, Optional checkActivation As Boolean = True,
                                    Optional releasePath As String = Nothing) As LicenseEntitlements
        Dim data = SignedDocuments.Read(key, "License")
        Dim result As New LicenseEntitlements With {.LicenseId = SignedDocuments.Text(data, "LicenseId", False)}
        Dim parsedId As Guid
        ' Only the hyphenated "D" form is accepted, so a braced or unhyphenated GUID in the key is
        ' rejected.
        If Not Guid.TryParseExact(result.LicenseId, "D", parsedId) Then _
            Throw New InvalidDataException("LicenseId must be a UUID.")

        Dim products = SignedDocuments.Strings(data, "Products")
        ' The caller's product name must appear exactly in the signed Products list. An empty list
        ' is rejected outright.
        If products.Count = 0 OrElse Not products.Contains(product) Then _
            Throw New InvalidDataException("License is not for " & product & ".")
        result.Product = product
        result.Username = SignedDocuments.Text(data, "Username", True)
        result.Company = SignedDocuments.Text(data, "Company", True)
        result.MachineId = SignedDocuments.Text(data, "MachineId", True)
        ' The machine is required even when the license is not bound to one, because activation
        ' and revocation checks compare against it. The literal "unknown" is treated like a
        ' missing ID.
        If String.IsNullOrWhiteSpace(machine) OrElse machine = "unknown" Then _
            Throw New InvalidDataException("Cannot determine this computer's Machine ID.")
        ' An empty MachineId in the license means it is not bound to a computer. Otherwise the
        ' comparison ignores case.
        If result.MachineId.Length > 0 AndAlso Not String.Equals(result.MachineId, machine,
                StringComparison.OrdinalIgnoreCase) Then _
            Throw New InvalidDataException("License is bound to another computer.")

        result.Model = SignedDocuments.Text(data, "Model", False)
        If result.Model <> "Perpetual" AndAlso result.Model <> "Subscription" AndAlso
           result.Model <> "Evaluation" Then _
            Throw New InvalidDataException("Unsupported license model.")
        result.IssuedAt = SignedDocuments.UtcDate(data, "IssuedAt", False).Value
        result.NotBefore = SignedDocuments.UtcDate(data, "NotBefore", False).Value
        result.ExpiresAt = SignedDocuments.UtcDate(data, "ExpiresAt", True)
        result.GraceDays = SignedDocuments.Number(data, "GraceDays", 0, 365)
        ' Subscription and Evaluation need an ExpiresAt, and Perpetual must not have one. Every
        ' later expiry check can therefore rely on HasValue alone to know whether the license
        ' lapses.
        If result.Model <> "Perpetual" AndAlso Not result.ExpiresAt.HasValue Then _
            Throw New InvalidDataException("A subscription/evaluation needs an expiry date.")
        If result.Model = "Perpetual" AndAlso result.ExpiresAt.HasValue Then _
            Throw New InvalidDataException(
                "Perpetual licenses must have no expiry; use Subscription for a time-limited right to run.")
        If result.ExpiresAt.HasValue AndAlso result.ExpiresAt.Value <= result.NotBefore _
            Then Throw New InvalidDataException("Invalid license validity interval.")

        Dim now = DateTime.UtcNow
        ' IssuedAt may be up to five minutes in the future to allow for clock skew. NotBefore gets
        ' no such allowance.
        If result.IssuedAt > now.AddMinutes(5) OrElse result.NotBefore > now _
            Then Throw New InvalidDataException("License is not valid yet; check the system clock.")
        ' The grace period extends the expiry. With GraceDays 7, the license still validates until
        ' seven days after ExpiresAt and fails at any moment after that.
        If result.ExpiresAt.HasValue AndAlso now > result.ExpiresAt.Value.AddDays(result.GraceDays) _
            Then Throw New InvalidDataException("License validity and expiry grace have ended.")

        Dim maxProjects = SignedDocuments.Number(data, "MaxProjects", 0, Integer.MaxValue)
        Dim maxVersions = SignedDocuments.Number(data, "MaxEplanVersions", 0, Integer.MaxValue)
        ' An Unlimited flag overrides the numeric limit with Integer.MaxValue. The number is still
        ' read first, so its range check applies either way.
        result.MaxProjects = If(SignedDocuments.Flag(data, "UnlimitedProjects"), Integer.MaxValue, maxProjects)
        result.MaxEplanVersions = If(SignedDocuments.Flag(data, "UnlimitedEplanVersions"), Integer.MaxValue,
                                     maxVersions)
        ' OfflineDays must be between 1 and 365. ValidateActivation later uses it to cap how far
        ' an activation may reach past its own IssuedAt.
        result.OfflineDays = SignedDocuments.Number(data, "OfflineDays", 1, 365)
        result.OnlineEnforcement = SignedDocuments.Flag(data, "OnlineEnforcement")
        result.MinimumVersion = OptionalVersion(data, "MinimumVersion")
        result.MaximumVersion = OptionalVersion(data, "MaximumVersion")
        ' Each bound is optional. When both are present, an inverted pair such as minimum 3.0 and
        ' maximum 2.0 is rejected before the running version is compared.
        If result.MinimumVersion IsNot Nothing AndAlso result.MaximumVersion IsNot Nothing AndAlso
            result.MinimumVersion > result.MaximumVersion _
            Then Throw New InvalidDataException("Invalid licensed version range.")
        Dim currentVersion = SignedDocuments.ProductVersion(version)
        If result.MinimumVersion IsNot Nothing AndAlso currentVersion < result.MinimumVersion _
            Then Throw New InvalidDataException("This version is below the licensed minimum.")
        If result.MaximumVersion IsNot Nothing AndAlso currentVersion > result.MaximumVersion _
            Then Throw New InvalidDataException("This version is above the licensed maximum.")

        result.UpdatesThrough = SignedDocuments.UtcDate(data, "UpdatesThrough", True)
        ' Update rights are checked only when the license carries UpdatesThrough. The installed
        ' release metadata must then exist and be for exactly this product and version string.
        If result.UpdatesThrough.HasValue Then
            Dim releaseFile = If(releasePath, IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "release.signed"))
            If Not IO.File.Exists(releaseFile) Then _
                Throw New InvalidDataException(
                    "Cannot verify update rights: the installed signed release metadata is missing.")
            Dim release = SignedDocuments.Read(IO.File.ReadAllText(releaseFile), "Release")
            If SignedDocuments.Text(release, "Product", False) <> product OrElse
                SignedDocuments.Text(release, "Version", False) <> version Then _
                    Throw New InvalidDataException(
                        "Installed release metadata does not match this product/version.")

            Dim installedReleaseDate = SignedDocuments.UtcDate(release, "ReleasedAt", False).Value
            ' The installed release must not be dated in the future, and it must not be dated
            ' after UpdatesThrough. A release from before the cut-off stays usable even after the
            ' update rights end.
            If installedReleaseDate > now OrElse installedReleaseDate > result.UpdatesThrough.Value _
                Then Throw New InvalidDataException(
                    "This installed version was released after the licensed update-rights date; " &
                    "use an entitled version or renew update rights.")
        End If

        ' Feature keys are case-insensitive. This means "Export" and "export" in one map count as
        ' a duplicate and are refused.
        result.Features = New Dictionary(Of String, Boolean)(StringComparer.OrdinalIgnoreCase)
        Dim rawFeatures As Object = Nothing
        If Not data.TryGetValue("Features", rawFeatures) OrElse
            Not TypeOf rawFeatures Is Dictionary(Of String, Object) _
            Then Throw New InvalidDataException("A feature map is required.")
        For Each item In DirectCast(rawFeatures, Dictionary(Of String, Object))
            ' Each entry needs a non-blank key and a Boolean value. Numbers or strings such as
            ' "true" are rejected, not converted.
            If String.IsNullOrWhiteSpace(item.Key) OrElse Not TypeOf item.Value Is Boolean OrElse
                result.Features.ContainsKey(item.Key) _
                Then Throw New InvalidDataException("Invalid feature entitlement.")
            result.Features.Add(item.Key, CBool(item.Value))
        Next
        If checkActivation Then
            ' The refresh is queued before the local state is read, so its status text is appended
            ' both to a success message and to the message of any failure.
            Dim refreshStatus = If(result.OnlineEnforcement, QueueOnlineRefresh(folder, product, version, machine, now), String.Empty)
            Try
                result.Status = CheckLocalState(key, machine, folder, result, now) &
                    If(refreshStatus.Length = 0, String.Empty, " " & refreshStatus)
            Catch ex As Exception
                ' The original exception is kept as the inner exception, while the message gains
                ' the refresh status.
                Throw New InvalidDataException(ex.Message & If(refreshStatus.Length = 0, String.Empty, " " & refreshStatus), ex)
            End Try
        End If
        Return result
    End Function

    ''' <summary>
    ''' RefreshGate guards both dictionaries below. Both are keyed by license folder, ignoring case,
    ''' and keep one entry per folder for the life of the process.
    ''' </summary>
    Private Shared ReadOnly RefreshGate As New Object
    Private Shared ReadOnly RefreshTimes As New Dictionary(Of String, DateTime)(StringComparer.OrdinalIgnoreCase)
    Private Shared ReadOnly RefreshMessages As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

    ''' <summary>
    ''' This method starts at most one background refresh per folder per hour. It returns the latest
    ''' known message for that folder: "queued" right after starting, and the task's success or
    ''' failure text once it finishes. Without lifecycle.config it returns advice instead and starts
    ''' nothing.
    ''' </summary>
    Private Shared Function QueueOnlineRefresh(folder As String, product As String, version As String,
                                               machine As String, now As DateTime) As String
        If Not IO.File.Exists(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "lifecycle.config")) _
            Then Return "Online checks are not configured; import signed offline status."
        SyncLock RefreshGate
            Dim last As DateTime
            ' The time is recorded before the task runs, so a refresh that fails still blocks a
            ' retry for the rest of the hour. For example, a call 30 minutes after a failure only
            ' returns the failure message.
            If Not RefreshTimes.TryGetValue(folder, last) OrElse now.Subtract(last).TotalHours >= 1 Then
                RefreshTimes(folder) = now
                RefreshMessages(folder) = "Authenticated online refresh queued."
                Task.Run(Sub()
                             Dim message As String
                             Try
                                 ' The task assumes the key file is license.lic in the folder.
                                 RefreshOnline(IO.Path.Combine(folder, "license.lic"), product, version,
                                               machine)
                                 message = "Last authenticated online refresh succeeded at " &
                                     DateTime.UtcNow.ToString("u")
                             Catch ex As Exception
                                 message =
                                     "Online refresh failed; the offline deadline was not extended: " & ex.Message
                             End Try
                             ' The task runs outside the outer lock, so it takes the lock again to
                             ' publish its message.
                             SyncLock RefreshGate
                                 RefreshMessages(folder) = message
                             End SyncLock
                         End Sub)
            End If
            Return RefreshMessages(folder)
        End SyncLock
    End Function

    ''' <summary>
    ''' An empty text means no bound and yields Nothing. Otherwise the text is parsed with the same
    ''' ProductVersion as the running version, so the comparisons match.
    ''' </summary>
    Private Shared Function OptionalVersion(data As Dictionary(Of String, Object), name As String) As Version
        Dim text = SignedDocuments.Text(data, name, True)
        Return If(text.Length = 0, Nothing, SignedDocuments.ProductVersion(text))
    End Function

    ''' <summary>
    ''' Checks a downloaded update's version against the licensed range and its ReleasedAt against
    ''' UpdatesThrough. It throws on the first breach and returns nothing on success.
    ''' </summary>
    Public Shared Sub CheckUpdateRights(entitlement As LicenseEntitlements, update As Dictionary(Of String, Object))
        Dim updateVersion = SignedDocuments.ProductVersion(SignedDocuments.Text(update, "Version", False))
        If entitlement.MinimumVersion IsNot Nothing AndAlso updateVersion < entitlement.MinimumVersion _
            Then Throw New InvalidDataException("Update is outside the licensed version range.")
        If entitlement.MaximumVersion IsNot Nothing AndAlso updateVersion > entitlement.MaximumVersion _
            Then Throw New InvalidDataException("Update is outside the licensed version range.")

        If entitlement.UpdatesThrough.HasValue AndAlso
            SignedDocuments.UtcDate(update, "ReleasedAt", False).Value > entitlement.UpdatesThrough.Value _
            Then Throw New InvalidDataException(
                "This update was released after the licensed update-rights date. " &
                "Your already eligible installed version remains usable.")
    End Sub

    ''' <summary>
    ''' Runs the revocation checks first, then, only for licenses with online enforcement, the
    ''' activation checks. It returns a status line for the caller to show. A revocation therefore
    ''' blocks use even when a valid activation is present.
    ''' </summary>
    Private Shared Function CheckLocalState(key As String, machine As String, folder As String,
                                            license As LicenseEntitlements, now As DateTime) As String
        Dim revokePath = IO.Path.Combine(folder, "revocations.signed")
        Dim activationPath = IO.Path.Combine(folder, "activation.signed")
        Dim revokeState = IO.Path.Combine(folder, "revocations.state")
        Dim activationState = IO.Path.Combine(folder, "activation.state")
        ' A watermark without its signed revocations document means the document was deleted. The
        ' block persists until a current document is imported.
        If IO.File.Exists(revokeState) AndAlso Not IO.File.Exists(revokePath) _
            Then Throw New InvalidDataException(
                "Cached signed revocations were removed. Import current authenticated status; " &
                "deletion does not clear a block.")
        Dim cachedStatusText = String.Empty

        If IO.File.Exists(revokePath) Then
            Dim revocations = SignedDocuments.Read(IO.File.ReadAllText(revokePath), "Revocations")
            ' With online enforcement, an expired revocation list is refused. Otherwise it is only
            ' noted in the status text and its entries still apply.
            If license.OnlineEnforcement Then
                ValidateDates(revocations, now)
            ElseIf SignedDocuments.UtcDate(revocations, "ExpiresAt", False).Value <= now Then
                cachedStatusText = " Cached blacklist expired " &
                    SignedDocuments.UtcDate(revocations, "ExpiresAt", False).Value.ToString("u") &
                    "; its entries still apply. Refresh online to update it."
            End If
            ' Entries are matched before the state file is required, so a revoked license or
            ' machine gets the revocation message first.
            CheckRevocations(revocations, license.LicenseId, machine)
            If Not IO.File.Exists(revokeState) Then _
                Throw New InvalidDataException(
                    "Revocation state is missing. Import a current authenticated status document.")
            ' This passes importing False, so the document must carry exactly the revision and
            ' hash recorded when it was imported.
            CheckWatermark(revokeState,
                           SignedDocuments.Number(revocations, "Revision", 0, Integer.MaxValue), now,
                           IO.File.ReadAllText(revokePath).Trim(), False)
        End If

        ' Licenses without online enforcement stop here and need no activation files.
        If Not license.OnlineEnforcement Then _
            Return "Online enforcement inactive for this license; offline allowance: " &
                   license.OfflineDays.ToString(Globalization.CultureInfo.InvariantCulture) &
                   " days when enabled." & cachedStatusText
        ' The signed activation and its watermark must both exist. Deleting either one does not
        ' grant a fresh allowance.
        If Not IO.File.Exists(activationPath) OrElse Not IO.File.Exists(activationState) _
            Then Throw New InvalidDataException(
                "Signed offline activation/status required. Import an activation file from " &
                "ZenviNor; no new offline allowance is granted by restarting or deleting the cache.")

        Dim activation = SignedDocuments.Read(IO.File.ReadAllText(activationPath), "Activation")
        ValidateActivation(activation, key, machine, license, now)
        CheckWatermark(activationState,
                       SignedDocuments.Number(activation, "Revision", 0, Integer.MaxValue), now,
                       IO.File.ReadAllText(activationPath).Trim(), False)
        Return "Valid offline until " & SignedDocuments.UtcDate(activation, "ExpiresAt", False).Value.ToString("u")
    End Function

    ''' <summary>
    ''' Shared by activations and revocation lists. IssuedAt may be up to five minutes ahead,
    ''' ExpiresAt must still lie in the future, and the interval must not be empty or inverted.
    ''' </summary>
    Private Shared Sub ValidateDates(data As Dictionary(Of String, Object), now As DateTime)
        Dim issuedAt = SignedDocuments.UtcDate(data, "IssuedAt", False).Value
        Dim expires = SignedDocuments.UtcDate(data, "ExpiresAt", False).Value
        If issuedAt > now.AddMinutes(5) OrElse expires <= now OrElse expires <= issuedAt _
            Then Throw New InvalidDataException(
                "Signed status has expired or is not valid yet. Refresh it through ZenviNor.")
    End Sub

    Private Shared Sub ValidateActivation(data As Dictionary(Of String, Object), key As String, machine As String,
                                          license As LicenseEntitlements, now As DateTime)
        ValidateDates(data, now)
        ' The activation is tied to this key by LicenseId, by the hash of the full key text, and
        ' by the machine. A reissued key with the same LicenseId therefore needs a new activation.
        If Not String.Equals(SignedDocuments.Text(data, "LicenseId", False), license.LicenseId,
                               StringComparison.OrdinalIgnoreCase) _
            OrElse SignedDocuments.Text(data, "LicenseHash", False) <> SignedDocuments.Hash(key) _
            OrElse Not String.Equals(SignedDocuments.Text(data, "MachineId", False), machine,
                                     StringComparison.OrdinalIgnoreCase) _
            Then Throw New InvalidDataException("Offline activation belongs to another license or computer.")
        If SignedDocuments.Text(data, "Status", False) <> "Valid" _
            Then Throw New InvalidDataException("Offline activation is not an approval.")
        Dim expires = SignedDocuments.UtcDate(data, "ExpiresAt", False).Value
        ' The activation may reach at most OfflineDays past its own IssuedAt, and no further than
        ' the license's expiry plus grace. For example, an activation issued at T with OfflineDays
        ' 30 may expire at T+30 days but not one minute later.
        If expires > SignedDocuments.UtcDate(data, "IssuedAt", False).Value.AddDays(license.OfflineDays) _
            OrElse (license.ExpiresAt.HasValue AndAlso expires > license.ExpiresAt.Value.AddDays(
                                                          license.GraceDays)) _
            Then Throw New InvalidDataException("Offline activation exceeds the signed license allowance.")
    End Sub

    ''' <summary>
    ''' Compares both lists, ignoring case, and throws on the first match. Licenses are checked
    ''' before machines.
    ''' </summary>
    Private Shared Sub CheckRevocations(data As Dictionary(Of String, Object), licenseId As String, machine As String)
        For Each value In SignedDocuments.Strings(data, "Licenses")
            If String.Equals(value, licenseId, StringComparison.OrdinalIgnoreCase) _
                Then Throw New InvalidDataException(
                    "This LicenseId is revoked. Contact ZenviNor for recovery; " &
                    "trial/Free mode cannot bypass this block.")
        Next
        For Each value In SignedDocuments.Strings(data, "Machines")
            If String.Equals(value, machine, StringComparison.OrdinalIgnoreCase) _
                Then Throw New InvalidDataException("This Machine ID is revoked. Contact ZenviNor for recovery.")
        Next
    End Sub

    ' Watermark: revision|timestamp|hash of signed document text.
    Private Shared Function ReadWatermark(statePath As String) As String()
        ' Unprotecting uses machine scope and the same fixed entropy as WriteWatermark. A state
        ' file made on another computer or with other entropy fails here with a cryptographic
        ' exception.
        Dim raw = ProtectedData.Unprotect(IO.File.ReadAllBytes(statePath),
                                          Text.Encoding.UTF8.GetBytes("BrileTra-v1"),
                                          DataProtectionScope.LocalMachine)
        Dim parts = Text.Encoding.UTF8.GetString(raw).Split("|"c)
        If parts.Length <> 3 _
            Then Throw New InvalidDataException("Invalid protected lifecycle state; import current authenticated status.")
        Return parts
    End Function

    ''' <summary>
    ''' With importing True, a higher revision is accepted, and the same revision only with an
    ''' identical hash. With importing False, the revision must be unchanged. Example: the stored
    ''' revision is 4. Importing 5 passes, 3 fails, and 4 with different text fails. At validation
    ''' time, only 4 with the same text passes.
    ''' </summary>
    Private Shared Sub CheckWatermark(statePath As String, revision As Integer, now As DateTime, signedText As String,
                                      Optional importing As Boolean = False)
        Dim previous = ReadWatermark(statePath)
        ' A stored revision that is not a number makes Integer.Parse throw. The state is then
        ' unusable until it is written again.
        Dim previousRevision = Integer.Parse(previous(0),
                                              Globalization.CultureInfo.InvariantCulture)
        If revision < previousRevision OrElse
           (Not importing AndAlso revision <> previousRevision) OrElse
           (revision = previousRevision AndAlso SignedDocuments.Hash(signedText) <> previous(2)) _
            Then Throw New InvalidDataException(
                "Replayed/conflicting lifecycle status was refused. " &
                "A changed status requires importing a newer signed revision.")
        ' The timestamp of the last write is a floor for the clock, allowing five minutes. If the
        ' state was written at T, any now earlier than T minus five minutes is refused.
        If now.AddMinutes(5) < DateTime.Parse(previous(1), Globalization.CultureInfo.InvariantCulture,
                                   Globalization.DateTimeStyles.RoundtripKind).ToUniversalTime() _
            Then Throw New InvalidDataException(
                "System clock moved backwards; import a current authenticated status after " &
                "correcting the clock.")
    End Sub

    ''' <summary>
    ''' Validates the key without activation checks, then checks the new document for its kind
    ''' before touching any file. kind must be exactly "Activation" or "Revocations".
    ''' </summary>
    Public Shared Sub ImportStatus(signedText As String, key As String, product As String, version As String,
                                  machine As String, folder As String, kind As String)
        If kind <> "Activation" AndAlso kind <> "Revocations" _
            Then Throw New ArgumentException("Expected Activation or Revocations.", NameOf(kind))
        Dim license = Validate(key, product, version, machine, folder, False, Nothing)
        Dim data = SignedDocuments.Read(signedText, kind)
        Dim now = DateTime.UtcNow
        ValidateDates(data, now)
        If kind = "Activation" Then ValidateActivation(data, key, machine, license, now)
        If kind = "Revocations" Then
            ' The lists are read only so that a malformed list throws before any state is written.
            ' The results are discarded.
            SignedDocuments.Strings(data, "Licenses")
            SignedDocuments.Strings(data, "Machines")
        End If
        Dim revision = SignedDocuments.Number(data, "Revision", 0, Integer.MaxValue)
        IO.Directory.CreateDirectory(folder)
        ' The lock file is opened with FileShare.None, which serialises imports across processes.
        ' Another process importing at the same moment gets an IO exception.
        Using New IO.FileStream(IO.Path.Combine(folder, "lifecycle.lock"), IO.FileMode.OpenOrCreate,
                                IO.FileAccess.ReadWrite, IO.FileShare.None)
            Dim statePath = IO.Path.Combine(folder, If(kind = "Activation", "activation.state", "revocations.state"))
            ' The first import has no state file to compare against, so any revision is accepted.
            If IO.File.Exists(statePath) _
                Then CheckWatermark(statePath, revision, now, signedText.Trim(), True)
            ' The watermark is written before the signed document it describes. Both use the
            ' trimmed text, so the hash matches what CheckLocalState later reads and trims.
            WriteWatermark(statePath, revision, now, signedText.Trim())
            SignedDocuments.AtomicWrite(IO.Path.Combine(folder, If(kind = "Activation", "activation.signed", "revocations.signed")), signedText.Trim())
        End Using
    End Sub

    ''' <summary>
    ''' The watermark is stored as revision, round-trip UTC timestamp and text hash, joined by "|".
    ''' ReadWatermark splits on that character and requires exactly three parts.
    ''' </summary>
    Private Shared Sub WriteWatermark(statePath As String, revision As Integer, now As DateTime, signedText As String)
        Dim raw = ProtectedData.Protect(Text.Encoding.UTF8.GetBytes(
            revision.ToString(Globalization.CultureInfo.InvariantCulture) & "|" &
            now.ToString("o", Globalization.CultureInfo.InvariantCulture) & "|" & SignedDocuments.Hash(signedText)),
                                        Text.Encoding.UTF8.GetBytes("BrileTra-v1"), DataProtectionScope.LocalMachine)
        ' The protected bytes go to a unique temporary file first, then replace or become the
        ' state file. A failed write therefore does not leave a partial state file under the real
        ' name.
        Dim temporary = statePath & "." & Guid.NewGuid().ToString("N") & ".tmp"
        Dim failure As Exception = Nothing
        Try
            IO.File.WriteAllBytes(temporary, raw)
            If IO.File.Exists(statePath) Then SignedDocuments.ReplaceFileWithRetry(temporary, statePath) Else IO.File.Move(temporary, statePath)
        Catch ex As Exception
            failure = ex
            Throw
        Finally
            SignedDocuments.CleanupFile(temporary, failure)
        End Try
    End Sub

    ''' <summary>
    ''' The license folder is taken as the directory of the key file. The file extension picks the
    ''' kind: only ".revocations", in any case, is imported as revocations, and every other file is
    ''' treated as an activation.
    ''' </summary>
    Public Shared Sub ShowStatusImport(owner As IWin32Window, keyPath As String, product As String, version As String,
                                       machine As String)
        Using dialog As New OpenFileDialog With {
            .Title = "Import signed offline activation or revocation status",
            .Filter = "ZenviNor signed status (*.activation;*.revocations)|*.activation;*.revocations|" &
                      "All files (*.*)|*.*"
        }
            If dialog.ShowDialog(owner) <> DialogResult.OK Then Return
            Try
                ImportStatus(IO.File.ReadAllText(dialog.FileName).Trim(), IO.File.ReadAllText(keyPath).Trim(), product,
                             version, machine, IO.Path.GetDirectoryName(keyPath),
                             If(IO.Path.GetExtension(dialog.FileName).Equals(".revocations",
                                                                             StringComparison.OrdinalIgnoreCase),
                                "Revocations", "Activation"))
                MessageBox.Show(owner,
                                "Authenticated status imported. Revocation blocks take effect immediately; an activation never overrides a revocation.",
                                "License", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch ex As Exception
                ' The full exception text, including the stack trace, is shown to the user.
                MessageBox.Show(owner, "Status import failed." & Environment.NewLine & ex.ToString(), "License",
                                MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Requires a signed Deployment document for this product that has not expired. It downloads
    ''' and imports the revocation list, then, only for online-enforced licenses, a fresh
    ''' activation.
    ''' </summary>
    Public Shared Sub RefreshOnline(keyPath As String, product As String, version As String, machine As String)
        Dim configPath = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "lifecycle.config")
        If Not IO.File.Exists(configPath) _
            Then Throw New InvalidOperationException(
                "Online license checks are not configured. No production host is active; " &
                "use a ZenviNor-signed offline activation/status file.")
        Dim deployment = SignedDocuments.Read(IO.File.ReadAllText(configPath), "Deployment")
        If SignedDocuments.Text(deployment, "Product", False) <> product OrElse
            SignedDocuments.UtcDate(deployment, "ExpiresAt", False).Value <= DateTime.UtcNow _
            Then Throw New InvalidDataException(
                "The signed deployment configuration is expired or for another product.")
        Dim key = IO.File.ReadAllText(keyPath).Trim()
        Dim folder = IO.Path.GetDirectoryName(keyPath)
        Dim license = Validate(key, product, version, machine, folder, False, Nothing)
        Dim revocationUri = ProductLifecycle.SecureUri(SignedDocuments.Text(deployment, "RevocationUrl", False))
        Dim activationUri = ProductLifecycle.SecureUri(SignedDocuments.Text(deployment, "ActivationUrl", False))
        Dim revocationText = ProductLifecycle.DownloadText(revocationUri)
        ImportStatus(revocationText, key, product, version, machine, folder, "Revocations")
        ' ImportStatus checks only the list's structure and watermark, so the downloaded entries
        ' are matched against this license and machine here.
        CheckRevocations(SignedDocuments.Read(revocationText, "Revocations"), license.LicenseId, machine)
        If license.OnlineEnforcement Then
            Dim query = "licenseId=" & Uri.EscapeDataString(license.LicenseId) &
                        "&machineId=" & Uri.EscapeDataString(machine) &
                        "&licenseHash=" & Uri.EscapeDataString(SignedDocuments.Hash(key))
            ' The query is appended with "?" when the activation URL has none, and with "&"
            ' otherwise. For example, an activation URL already ending in "?a=1" gets
            ' "&licenseId=…" added.
            ImportStatus(ProductLifecycle.DownloadText(ProductLifecycle.SecureUri(
                             activationUri.AbsoluteUri & If(activationUri.Query.Length = 0, "?", "&") & query)),
                         key, product, version, machine, folder, "Activation")
        End If
    End Sub

    ''' <summary>
    ''' Async Sub, so errors are caught inside; none reach the caller. The download runs on a worker
    ''' thread. The message boxes run after the await, on the caller's context.
    ''' </summary>
    Public Shared Async Sub ShowOnlineStatus(owner As IWin32Window, keyPath As String, product As String,
                                             version As String, machine As String)
        Try
            Await Task.Run(Sub() RefreshOnline(keyPath, product, version, machine))
            MessageBox.Show(owner,
                            "Authenticated license status refreshed. Reopen the license window to see the current status.",
                            "License", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            MessageBox.Show(owner,
                            "Online status could not be refreshed; the existing signed offline deadline was not extended." &
                            Environment.NewLine & ex.ToString(), "License",
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
End Namespace
