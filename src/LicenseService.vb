' Decides which license state the application runs under and which project and version limits go
' with it. GetLicense is the entry point. It first copies files from a per-user legacy folder into
' the machine-wide license folder. It then validates a signed license file through LicensePolicy,
' falls back to a hash-protected trial start kept in both a file and the current user's registry,
' and finally to Free limits. Activate and Unregister change the state by writing or deleting the
' license file, a receipt copy and an unregistered flag, and GetLicense reads that combination
' back. The class holds no in-memory state: everything lives in those files and the registry
' value.
Imports System.Globalization
Imports System.IO
Imports System.Net.NetworkInformation
Imports System.Security.Cryptography
Imports System.Text
Imports System.Text.Json
Imports BrileTra

''' <summary>
''' Every member is Shared and the constructor is private, so the class is never instantiated.
''' </summary>
Public NotInheritable Class LicenseService
    ''' <summary>
    ''' Base64 of a DER-encoded public key structure. VerifySignature walks it by hand to pull out
    ''' the RSA modulus and exponent.
    ''' </summary>
    Private Const PublicKeyBase64 As String = "MIIBojANBgkqhkiG9w0BAQEFAAOCAY8AMIIBigKCAYEAyW0WlaEcmq67v5NMdiEaSXgKqTczW885DO14eo2n/B1r924WTPGQcw0064JIH1QdoUZDyNFnnn4zb83AeUIp7ebSOZNhctzJmMjjVmeZGrzLwSllOcWwAlC6LMw4lIGjM6oj02gv1V3ZJ0wbkph4XJjniJ+16StHyYmdaUodD5szTeN8FVkiz0LM8JW7t7VQt+bahJr96yuXK4HwojcL5HoElHPbXYRni1sMwCTFUu5Rg6EhXpLN9PKlL/DabSmqYcpDftLAh0zYUMwVX6zE+udWQj8lUcQfyxw53jp+Z6j8VQlV294UF4e3Lis+3kQMuU6lKaObElF/V2aTvcG38ulh77kEL1ouhq6/EvKFWPX1AEWYA3DHQpphIz+h1OAysqFeW/NO9s+D8Of7MepcoTwAq0IUNUw/rH/ixAHutGar9c13LbGH5YIdTDjqkDo4Qr556aA8Gh4FbEJsw5ll5kC+XFR6G8C4Nk10dTQDqCn1PP/rx5jRWE8p9V31O+kJAgMBAAE="

    Public Const ProductName As String = "Startup Suite"
    Private Const DataFolderName As String = "StartupSuite"

    ''' <summary>
    ''' Appended to the machine id and start date before hashing trial markers. Changing it makes
    ''' every stored marker fail the hash check, which IsTrialValid then treats as an expired trial.
    ''' </summary>
    Private Const TrialSalt As String = "ZENVINOR_TRIAL_PROTECTION_2026"
    Private Const TrialRegistryPath As String = "Software\ZenviNor\StartupSuite"
    ''' <summary>
    ''' Counted from the earliest valid start date found in either trial store.
    ''' </summary>
    Public Const TrialDays As Integer = 14
    Public Const TrialMaxProjects As Integer = 5
    Public Const TrialMaxEplanVersions As Integer = 5
    ''' <summary>
    ''' Used for both Free and TrialExpired; GetLicense gives the two states identical limits.
    ''' </summary>
    Public Const FreeMaxProjects As Integer = 3
    Public Const FreeMaxEplanVersions As Integer = 2
    Private Const AcceptLicensesWithoutProduct As Boolean = True
    Private Const TrialRegistryValueName As String = "TrialData"
    ''' <summary>
    ''' Names that GetProductProblem treats as equal to ProductName after normalization.
    ''' </summary>
    Private Shared ReadOnly FormerProductNames() As String = {"WeldeRo"}
    ''' <summary>
    ''' Per-user folders scanned by MigrateLegacyLicense; a null or missing folder is skipped.
    ''' </summary>
    Private Shared ReadOnly LegacyLicenseFolders() As String = {Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "ZenviNor", "StartupSuite")}

    Private Sub New()
    End Sub

    ''' <summary>
    ''' Returns an empty string if the license belongs to this product; otherwise a non-empty warning string.
    ''' </summary>
    Public Shared Function GetProductProblem(info As LicenseInfo) As String
        ' A license with no product name counts as belonging to this product.
        If info.Product.Length = 0 Then Return String.Empty
        If AcceptLicensesWithoutProduct AndAlso info.Product.Length = 0 Then
            Return "the license has no program name (made with an older License Generator, e.g. for WeldeRo)"
        End If
        ' Comparison ignores case, spaces and punctuation, so "My-App 2" and "myapp2" match.
        Dim normalizedProduct = NormalizeProduct(info.Product)
        If normalizedProduct = NormalizeProduct(ProductName) OrElse
           FormerProductNames.Any(Function(name) NormalizeProduct(name) = normalizedProduct) Then Return String.Empty
        Return "the license is for the program """ & info.Product & """, not for ""Startup Suite"""
    End Function

    ''' <summary>
    ''' Keeps only letters and digits and lowercases them with invariant rules. A null name gives an
    ''' empty string, and " Ab-C 1 " gives "abc1".
    ''' </summary>
    Private Shared Function NormalizeProduct(name As String) As String
        Dim safeName = If(name, String.Empty)
        Return New String(safeName.Where(Function(character) Char.IsLetterOrDigit(character)).ToArray()).ToLowerInvariant()
    End Function

    ''' <summary>
    ''' Shared machine-wide license folder.
    ''' </summary>
    Public Shared Function GetLicenseFolder() As String
        ' Lives under CommonApplicationData, so it is shared by all users. The license, receipt,
        ' trial file and unregistered flag are all kept here.
        Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "ZenviNor", DataFolderName, "License")
    End Function

    Public Shared Function GetLicenseFile() As String
        Return Path.Combine(GetLicenseFolder(), "license.lic")
    End Function

    Private Shared Function GetTrialFile() As String
        Return Path.Combine(GetLicenseFolder(), "trial.dat")
    End Function

    Private Shared Function GetUnregisteredFlagFile() As String
        Return Path.Combine(GetLicenseFolder(), "license_unregistered.flag")
    End Function

    ''' <summary>
    ''' Reads the current license. Returns a LicenseInfo; state "Trial" means valid trial,
    ''' without a valid license or trial the Free limits apply.
    ''' Never throws.
    ''' </summary>
    Public Shared Function GetLicense(Optional ByVal startTrial As Boolean = True) As LicenseInfo
        ' Migration runs first so that a license left in the legacy folder is seen by the checks
        ' below.
        MigrateLegacyLicense()
        Dim info As New LicenseInfo
        Dim licenseFile = GetLicenseFile()
        ' A receipt with no license file and no unregistered flag means the license was removed
        ' without calling Unregister. The result is Blocked with zero limits instead of falling
        ' through to trial or Free. Activate writes both files, and Unregister writes the flag
        ' before deleting them, so only outside removal reaches this branch.
        If Not File.Exists(licenseFile) AndAlso File.Exists(Path.Combine(GetLicenseFolder(), "license.receipt")) AndAlso Not File.Exists(GetUnregisteredFlagFile()) Then
            Return New LicenseInfo With {.State = LicenseState.Blocked, .MaxProjects = 0, .MaxEplanVersions = 0, .Problem = "The installed license file was removed outside the license dialog. Restore/reissue the license; deleting it does not start Free/trial mode."}
        End If
        If File.Exists(licenseFile) Then
            Try
                ' The content is trimmed before validation. Any exception from reading or
                ' validating becomes Blocked with its message as Problem, so an unreadable license
                ' never grants trial or Free limits.
                Return ReadLifecycleLicense(File.ReadAllText(licenseFile, Encoding.UTF8).Trim())
            Catch ex As Exception
                Return New LicenseInfo With {.State = LicenseState.Blocked, .MaxProjects = 0, .MaxEplanVersions = 0, .Problem = ex.Message}
            End Try
        End If

        Dim daysLeft As Integer = 0
        ' The unregistered flag skips the trial entirely. With startTrial False and no stored
        ' start, IsTrialValid reports the full trial length without recording a start.
        If Not File.Exists(GetUnregisteredFlagFile()) AndAlso IsTrialValid(startTrial, daysLeft) Then
            info.State = LicenseState.Trial
            info.TrialDaysLeft = daysLeft
            info.MaxProjects = TrialMaxProjects
            info.MaxEplanVersions = TrialMaxEplanVersions
            Return info
        End If
        ' Both states carry the same Free limits. Only the presence of trial.dat decides
        ' whether TrialExpired or Free is reported.
        info.State = If(File.Exists(GetTrialFile()), LicenseState.TrialExpired, LicenseState.Free)
        info.MaxProjects = FreeMaxProjects
        info.MaxEplanVersions = FreeMaxEplanVersions
        Return info
    End Function

    ''' <summary>
    ''' Validates and installs a license key. On success: true. On failure: false plus a message in errorMessage.
    ''' </summary>
    Public Shared Function Activate(ByVal licenseKey As String, ByRef errorMessage As String) As Boolean
        ' Reset first so callers see an empty message on success.
        errorMessage = String.Empty
        Dim key = (If(licenseKey, String.Empty)).Trim()
        If key.Length = 0 Then
            errorMessage = "The license key is empty."
            Return False
        End If
        Try
            ' The same validation call as ReadLifecycleLicense except for the Boolean argument.
            ' Any exception rejects the key, and its message is returned to the caller.
            LicensePolicy.Validate(key, ProductName, GetType(LicenseService).Assembly.GetName().Version.ToString(3), GetMachineId(), GetLicenseFolder(), False, Nothing)
        Catch ex As Exception
            errorMessage = ex.Message
            Return False
        End Try
        Directory.CreateDirectory(GetLicenseFolder())
        ' The receipt is written before the license file. If the process stops between the two
        ' writes, only the receipt exists, and GetLicense reports Blocked.
        SignedDocuments.AtomicWrite(Path.Combine(GetLicenseFolder(), "license.receipt"), key)
        SignedDocuments.AtomicWrite(GetLicenseFile(), key)
        ' The flag is removed only after the license is in place, so trial suppression lasts until
        ' activation completes.
        If File.Exists(GetUnregisteredFlagFile()) Then File.Delete(GetUnregisteredFlagFile())
        Return True
    End Function

    ''' <summary>
    ''' Removes the current license. Reverts to trial mode (if available) or Free mode.
    ''' </summary>
    Public Shared Sub Unregister()
        ' Checked with startTrial False so the check itself records no trial start. A Blocked
        ' state refuses removal, so Unregister cannot be used to leave it.
        If GetLicense(False).State = LicenseState.Blocked Then Throw New InvalidOperationException("A blocked license cannot be removed to start Free/trial mode. Replace it with a valid reissued license or import current signed status; local help remains available.")
        Directory.CreateDirectory(GetLicenseFolder())
        ' The flag is written before any deletion. If deleting fails partway and only the receipt
        ' remains, the flag keeps GetLicense from reporting Blocked.
        File.WriteAllText(GetUnregisteredFlagFile(), DateTime.UtcNow.ToString("o"))
        If File.Exists(GetLicenseFile()) Then File.Delete(GetLicenseFile())
        If File.Exists(Path.Combine(GetLicenseFolder(), "license.receipt")) Then File.Delete(Path.Combine(GetLicenseFolder(), "license.receipt"))
    End Sub

    Private Shared Function ReadLifecycleLicense(key As String) As LicenseInfo
        ' Limits and features come from the validated entitlements, not from the trial or Free
        ' constants.
        Dim entitlements = LicensePolicy.Validate(key, ProductName, GetType(LicenseService).Assembly.GetName().Version.ToString(3), GetMachineId(), GetLicenseFolder(), True, Nothing)
        Return New LicenseInfo With {.State = LicenseState.Licensed, .LicenseId = entitlements.LicenseId, .Product = entitlements.Product, .Username = entitlements.Username, .Company = entitlements.Company, .MachineId = entitlements.MachineId, .IssuedAt = entitlements.IssuedAt, .ExpiresAt = entitlements.ExpiresAt, .GraceDays = entitlements.GraceDays, .MaxProjects = entitlements.MaxProjects, .MaxEplanVersions = entitlements.MaxEplanVersions, .Features = entitlements.Features, .LifecycleStatus = entitlements.Status}
    End Function

    Public Shared Sub CheckLifecycleUpdateRights(update As Dictionary(Of String, Object))
        ' Does nothing when no license file exists. Otherwise it revalidates as
        ' ReadLifecycleLicense does and passes the entitlements with update to CheckUpdateRights.
        ' Exceptions from either call reach the caller.
        If File.Exists(GetLicenseFile()) Then LicensePolicy.CheckUpdateRights(LicensePolicy.Validate(File.ReadAllText(GetLicenseFile()).Trim(), ProductName, GetType(LicenseService).Assembly.GetName().Version.ToString(3), GetMachineId(), GetLicenseFolder(), True, Nothing), update)
    End Sub

    ''' <summary>
    ''' Stable machine id for node-locked licenses: SHA-256 over machine name + first MAC.
    ''' </summary>
    Public Shared Function GetMachineId() As String
        Try
            Dim machine As New StringBuilder
            machine.Append(Environment.MachineName)
            ' Only the first interface with a non-empty physical address is used, so the id
            ' depends on the order in which the system lists adapters.
            For Each nic In NetworkInterface.GetAllNetworkInterfaces()
                Dim mac = nic.GetPhysicalAddress().ToString()
                If Not String.IsNullOrEmpty(mac) Then
                    machine.Append(mac)
                    Exit For
                End If
            Next
            Using sha As SHA256 = SHA256.Create()
                ' The SHA-256 hash is rendered as 64 lowercase hex characters without dashes.
                Return BitConverter.ToString(sha.ComputeHash(Encoding.UTF8.GetBytes(machine.ToString()))).Replace("-", String.Empty).ToLowerInvariant()
            End Using
        Catch
            ' Any failure gives the fixed value "unknown", so every machine that fails here shares
            ' one id.
            Return "unknown"
        End Try
    End Function

    ''' <summary>
    ''' Splits the key into payload + signature, verifies the signature with the embedded public
    ''' key and returns the payload fields. On error: null and a reason in problem.
    ''' </summary>
    Private Shared Function DecodeKey(ByVal licenseKey As String, ByRef problem As String) As Dictionary(Of String, Object)
        ' Exactly one dot is required: "abc.def" gives two parts, while "a.b.c" is rejected.
        Dim parts = licenseKey.Split("."c)
        If parts.Length <> 2 Then
            problem = "invalid license format (expected <payload>.<signature>)"
            Return Nothing
        End If
        Dim data As Byte()
        Dim signature As Byte()
        Try
            data = FromBase64Url(parts(0))
            signature = FromBase64Url(parts(1))
        Catch
            problem = "invalid license format (not base64url)"
            Return Nothing
        End Try
        ' The signature is checked over the raw payload bytes before any JSON parsing is
        ' attempted.
        If Not VerifySignature(data, signature) Then
            problem = "invalid license signature (not a ZenviNor license, or changed)"
            Return Nothing
        End If
        Try
            Using document = JsonDocument.Parse(New ReadOnlyMemory(Of Byte)(data))
                ' The root must be a JSON object. An array or scalar root yields Nothing without
                ' setting problem.
                Return TryCast(ToPlainValue(document.RootElement), Dictionary(Of String, Object))
            End Using
        Catch ex As Exception
            problem = "the license content cannot be read: " & ex.Message
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Converts JSON into plain objects: objects become dictionaries (a repeated key keeps its last
    ''' value), arrays become Object arrays, and null becomes Nothing.
    ''' </summary>
    Private Shared Function ToPlainValue(ByVal element As JsonElement) As Object
        Select Case element.ValueKind
            Case JsonValueKind.Object
                Dim result As New Dictionary(Of String, Object)
                For Each child In element.EnumerateObject()
                    result(child.Name) = ToPlainValue(child.Value)
                Next
                Return result
            Case JsonValueKind.Array
                Dim items As New List(Of Object)
                For Each child In element.EnumerateArray()
                    items.Add(ToPlainValue(child))
                Next
                Return items.ToArray()
            Case JsonValueKind.String
                Return element.GetString()
            Case JsonValueKind.Number
                Dim intValue As Integer
                ' A number that fits Int32, such as 14, becomes Integer. Others, such as
                ' 3000000000 or 1.5, become Decimal.
                If element.TryGetInt32(intValue) Then Return intValue
                Return element.GetDecimal()
            Case JsonValueKind.True
                Return True
            Case JsonValueKind.False
                Return False
            Case Else
                Return Nothing
        End Select
    End Function

    Private Shared Sub FillFromPayload(info As LicenseInfo, payload As Dictionary(Of String, Object))
        info.Product = GetText(payload, "Product")
        info.Username = GetText(payload, "Username")
        info.Company = GetText(payload, "Company")
        info.MachineId = GetText(payload, "MachineId")
        info.IssuedAt = GetDate(payload, "IssuedAt")
        info.ExpiresAt = GetDate(payload, "ExpiresAt")
        ' Negative grace days are clamped to 0. Missing or unparsable values also give 0 through
        ' GetNumber.
        info.GraceDays = Math.Max(0, GetNumber(payload, "GraceDays"))
        ' A missing or non-integer limit becomes 0.
        info.MaxProjects = GetNumber(payload, "MaxProjects")
        info.MaxEplanVersions = GetNumber(payload, "MaxEplanVersions")
        Dim rawFeatures As Object = Nothing
        ' Only Boolean feature values are copied. Strings, numbers and nested values are skipped.
        If payload.TryGetValue("Features", rawFeatures) AndAlso TypeOf rawFeatures Is Dictionary(Of String, Object) Then
            For Each feature In DirectCast(rawFeatures, Dictionary(Of String, Object))
                If TypeOf feature.Value Is Boolean Then info.Features(feature.Key) = CBool(feature.Value)
            Next
        End If
    End Sub

    Private Shared Function GetText(payload As Dictionary(Of String, Object), name As String) As String
        Dim raw As Object = Nothing
        If Not payload.TryGetValue(name, raw) OrElse raw Is Nothing Then Return String.Empty
        ' Converted with invariant culture and trimmed, so a Decimal 1.5 becomes "1.5".
        Return Convert.ToString(raw, CultureInfo.InvariantCulture).Trim()
    End Function

    Private Shared Function GetNumber(payload As Dictionary(Of String, Object), name As String) As Integer
        Dim value As Integer
        ' Parsing goes through text, so "14" gives 14 while a Decimal such as 1.5 fails the
        ' integer parse and gives 0.
        If Integer.TryParse(GetText(payload, name), NumberStyles.Integer, CultureInfo.InvariantCulture, value) Then Return value
        Return 0
    End Function

    Private Shared Function GetDate(payload As Dictionary(Of String, Object), name As String) As DateTime?
        Dim raw As Object = Nothing
        If Not payload.TryGetValue(name, raw) OrElse raw Is Nothing Then Return Nothing
        ' ToPlainValue never produces DateTime, so dates arrive as strings. A string with Z or an
        ' offset is converted to UTC exactly. One without an offset is treated as local time by
        ' ToUniversalTime.
        If TypeOf raw Is DateTime Then Return CType(raw, DateTime).ToUniversalTime()
        Dim parsed As DateTime
        If DateTime.TryParse(Convert.ToString(raw, CultureInfo.InvariantCulture), CultureInfo.InvariantCulture, DateTimeStyles.RoundtripKind, parsed) Then
            Return parsed.ToUniversalTime()
        End If
        Return Nothing
    End Function

    Private Shared Function FromBase64Url(ByVal text As String) As Byte()
        ' Turns base64url into standard base64 by swapping the two alphabet characters and
        ' restoring padding. For example, a 22-character string gets "==" to reach 24. A length of
        ' 1 mod 4 is left for FromBase64String to reject.
        Dim normalized = text.Replace("-", "+").Replace("_", "/")
        Select Case normalized.Length Mod 4
            Case 2 : normalized &= "=="
            Case 3 : normalized &= "="
        End Select
        Return Convert.FromBase64String(normalized)
    End Function

    Private Shared Function VerifySignature(ByVal data As Byte(), ByVal signature As Byte()) As Boolean
        Try
            Dim der = Convert.FromBase64String(PublicKeyBase64)
            Dim position As Integer = 0
            ' Walks the outer SEQUENCE, then skips the algorithm SEQUENCE by its length, then
            ' enters the BIT STRING and skips its unused-bits byte. It then opens the inner
            ' SEQUENCE that holds the modulus and exponent INTEGERs.
            ReadTag(der, position, &H30)
            Dim sequenceLength = ReadTag(der, position, &H30)
            position += sequenceLength
            ReadTag(der, position, &H3)
            position += 1
            ReadTag(der, position, &H30)
            Dim modulus = ReadInteger(der, position)
            Dim exponent = ReadInteger(der, position)
            Using verifier As RSA = RSA.Create()
                verifier.ImportParameters(New RSAParameters With {.Modulus = modulus, .Exponent = exponent})
                ' Uses SHA-256 with PKCS#1 v1.5 padding. Any parse or import exception returns
                ' False, the same result as a wrong signature.
                Return verifier.VerifyData(data, signature, HashAlgorithmName.SHA256, RSASignaturePadding.Pkcs1)
            End Using
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Expects a DER tag (e.g. &amp;H30/&amp;H02/&amp;H03), reads the length and returns it,
    ''' position points after the tag and length.
    ''' </summary>
    Private Shared Function ReadTag(ByVal der As Byte(), ByRef position As Integer, ByVal expectedTag As Integer) As Integer
        ' A different tag throws. VerifySignature turns that into a failed verification.
        If der(position) <> expectedTag Then
            Throw New CryptographicException("Unexpected DER tag.")
        End If
        position += 1
        Dim length As Integer = der(position) : position += 1
        ' Long-form length: the low 7 bits give the count of following length bytes. For example,
        ' 0x82 0x01 0x0A reads two bytes, giving 256 + 10 = 266.
        If (length And &H80) <> 0 Then
            Dim octets As Integer = length And &H7F
            length = 0
            For index As Integer = 1 To octets
                length = (length << 8) Or der(position) : position += 1
            Next
        End If
        Return length
    End Function

    Private Shared Function ReadInteger(ByVal der As Byte(), ByRef position As Integer) As Byte()
        Dim length As Integer = ReadTag(der, position, &H2)
        Dim start As Integer = position
        position += length
        ' Leading zero bytes are stripped, keeping at least one byte. For example, a 257-byte
        ' field starting with 00 yields a 256-byte modulus. position already points past the full
        ' encoded value.
        While length > 1 AndAlso der(start) = 0
            start += 1 : length -= 1
        End While
        Dim result(length - 1) As Byte
        Array.Copy(der, start, result, 0, length)
        Return result
    End Function

    ''' <summary>
    ''' The trial is node-locked AND registry-backed: the start date is stored in
    ''' [HKEY_CURRENT_USER\Software\ZenviNor\StartupSuite], as well as in the local data
    ''' file as an offline fallback. Uninstalling does not revive the trial.
    ''' Returns: whether the trial is valid and how many days are left.
    ''' </summary>
    Private Shared Function IsTrialValid(ByVal startTrial As Boolean, ByRef daysLeft As Integer) As Boolean
        Dim machineId = GetMachineId()
        Dim start As DateTime? = Nothing
        Dim invalidMarker As Boolean = False
        ' Each store holds "start|hash". An empty store is ignored.
        Dim sources As String() = {ReadTrialFile(), ReadTrialRegistry()}
        For Each raw As String In sources
            If String.IsNullOrEmpty(raw) Then Continue For
            Dim parts = raw.Split("|"c)
            Dim parsed As DateTime
            ' A marker is rejected if it does not have exactly two parts, if its hash does not
            ' match this machine id, or if its date does not parse. A marker copied from another
            ' machine fails the hash.
            If parts.Length <> 2 OrElse parts(1) <> ComputeTrialHash(machineId, parts(0)) OrElse
               Not DateTime.TryParse(parts(0), CultureInfo.InvariantCulture, DateTimeStyles.RoundtripKind, parsed) Then
                invalidMarker = True
                Continue For
            End If
            ' The earliest valid start wins. If the file says day 0 and the registry says day 5,
            ' the trial counts from day 0.
            If Not start.HasValue OrElse parsed.ToUniversalTime() < start.Value Then start = parsed.ToUniversalTime()
        Next
        ' Only invalid markers were found, so the trial is treated as used up and no new start is
        ' recorded.
        If invalidMarker AndAlso Not start.HasValue Then daysLeft = 0 : Return False
        If Not start.HasValue Then
            ' A query without starting reports the full trial length and writes nothing.
            If Not startTrial Then daysLeft = TrialDays : Return True
            start = DateTime.UtcNow
        End If
        Dim firstRun = start.Value.ToString("o", CultureInfo.InvariantCulture)
        ' The chosen start is written back to both stores on every call, so a missing or different
        ' store is restored. WriteTrial skips a store whose content already matches.
        WriteTrial(firstRun & "|" & ComputeTrialHash(machineId, firstRun))
        ' Whole days elapsed, rounded down. A start 3.5 days ago gives elapsed 3 and 11 days left.
        ' At exactly 14.0 days, daysLeft is 0 but validity is still True, because the return
        ' compares exact times.
        Dim elapsed As Integer = CInt(Math.Floor((DateTime.UtcNow - start.Value).TotalDays))
        daysLeft = Math.Max(0, TrialDays - elapsed)
        Return DateTime.UtcNow <= start.Value.AddDays(TrialDays)
    End Function

    Private Shared Function ReadTrialFile() As String
        Try
            ' Any read error is treated as an absent marker.
            If File.Exists(GetTrialFile()) Then Return File.ReadAllText(GetTrialFile()).Trim()
        Catch
        End Try
        Return String.Empty
    End Function

    Private Shared Function ReadTrialRegistry() As String
        Try
            Using key = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(TrialRegistryPath)
                ' A missing key or value gives an empty string.
                If key IsNot Nothing Then Return Convert.ToString(key.GetValue(TrialRegistryValueName, String.Empty), CultureInfo.InvariantCulture).Trim()
            End Using
        Catch
        End Try
        Return String.Empty
    End Function

    Private Shared Sub WriteTrial(ByVal data As String)
        Try
            ' The file and the registry are written independently. A failure in one still lets the
            ' other be attempted, and all errors are ignored.
            If ReadTrialFile() <> data Then Directory.CreateDirectory(GetLicenseFolder()) : File.WriteAllText(GetTrialFile(), data)
        Catch
        End Try
        Try
            If ReadTrialRegistry() <> data Then
                Using key = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(TrialRegistryPath)
                    key.SetValue(TrialRegistryValueName, data)
                End Using
            End If
        Catch
        End Try
    End Sub

    Private Shared Function ComputeTrialHash(ByVal machineId As String, ByVal firstRun As String) As String
        Using sha As System.Security.Cryptography.SHA256 = System.Security.Cryptography.SHA256.Create()
            ' The hash input is "machineId|firstRun|salt", rendered as lowercase hex.
            Return BitConverter.ToString(sha.ComputeHash(Encoding.UTF8.GetBytes(machineId & "|" & firstRun & "|" & TrialSalt))).Replace("-", String.Empty).ToLowerInvariant()
        End Using
    End Function

    ''' <summary>
    ''' Migrates a license from the per-user folder of older versions
    ''' to Common-AppData/ZenviNor/StartupSuite/License/license.lic.
    ''' The trial.dat is always migrated - it stays node-locked and would fail
    ''' on another machine anyway.
    ''' </summary>
    Private Shared Sub MigrateLegacyLicense()
        For Each legacyFolder In LegacyLicenseFolders
            Try
                If String.IsNullOrEmpty(legacyFolder) OrElse Not Directory.Exists(legacyFolder) Then Continue For
                ' The legacy license is copied only when the machine-wide folder has neither a
                ' license nor a flag. If no license was copied, the legacy flag is copied instead
                ' so an unregistered state carries over.
                If Not File.Exists(GetLicenseFile()) AndAlso Not File.Exists(GetUnregisteredFlagFile()) AndAlso Not CopyIfMissing(Path.Combine(legacyFolder, "license.lic"), GetLicenseFile()) Then
                    CopyIfMissing(Path.Combine(legacyFolder, "license_unregistered.flag"), GetUnregisteredFlagFile())
                End If
                ' The trial marker is copied independently of the license, and never over an
                ' existing one.
                CopyIfMissing(Path.Combine(legacyFolder, "trial.dat"), GetTrialFile())
            Catch
            End Try
        Next
    End Sub

    Private Shared Function CopyIfMissing(ByVal source As String, ByVal target As String) As Boolean
        ' Returns False without copying when the source is missing or the target exists, so
        ' existing files are never overwritten. A True result tells the caller a license was
        ' brought over.
        If Not File.Exists(source) OrElse File.Exists(target) Then Return False
        Directory.CreateDirectory(Path.GetDirectoryName(target))
        File.Copy(source, target)
        Return True
    End Function

    Private Shared Sub DeleteQuietly(ByVal filePath As String)
        ' Errors such as a locked file or a missing permission are swallowed.
        Try
            If File.Exists(filePath) Then File.Delete(filePath)
        Catch
        End Try
    End Sub
End Class
