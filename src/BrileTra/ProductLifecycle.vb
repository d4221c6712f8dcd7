' Shows a themed help dialog and runs a user-started update check. The check reads a signed
' deployment file next to the executable and downloads a signed release document over HTTPS. It
' validates that document against product, version, channel, runtime and time window, then
' downloads the package to a temporary file, checks its size and SHA-256 against the signed
' values, and moves it into place. ShowUpdates drives the flow and must call ValidateUpdate before
' DownloadPackage, because the download rereads PackageUrl, PackageBytes and PackageSha256 from
' the same dictionary. Blocking network work runs through Task.Run, and failures inside the check
' are reported in a message box.
Imports WeldeRo
Imports System.IO
Imports System.Net
Imports System.Security.Cryptography
Imports System.Text
Imports System.Text.RegularExpressions

Namespace Global.BrileTra
''' <summary>Provides shared help presentation and authenticated Zip update download logic for products.</summary>
Public NotInheritable Class ProductLifecycle
    ''' <summary>
    ''' The private constructor prevents instances, since every member is Shared.
    ''' </summary>
    Private Sub New()
    End Sub

    ''' <summary>Displays the localized product help using the product's UI theme.</summary>
    Public Shared Sub ShowHelp(owner As IWin32Window, productId As String, version As String, helpText As String)
        Using dialog As New Form()
            Dim themeType As Type = Nothing
            ' The theme is found by simple type name in the executing assembly, so the first type
            ' called ZenvinorUiTheme in any namespace is used. If there is none, the dialog is
            ' never shown.
            For Each candidate As Type In System.Reflection.Assembly.GetExecutingAssembly().GetTypes()
                If candidate.Name = "ZenvinorUiTheme" Then
                    themeType = candidate
                    Exit For
                End If
            Next
            If themeType Is Nothing Then Throw New InvalidOperationException("The ZenviNor UI theme is missing from this product.")

            ' Methods are looked up by name only, so an overloaded ApplyDialogBase would make
            ' GetMethod throw AmbiguousMatchException.
            themeType.GetMethod("ApplyDialogBase").Invoke(Nothing, New Object() {dialog, productId & " - Help", 850, 600})
            Dim help As New TextBox With {
                .Dock = DockStyle.Fill,
                .Multiline = True,
                .ReadOnly = True,
                .ScrollBars = ScrollBars.Vertical,
                .WordWrap = True,
                .Text = productId & " v" & version & Environment.NewLine & Environment.NewLine & helpText
            }
            help.BackColor = Color.FromArgb(30, 30, 30)
            help.ForeColor = Color.Gainsboro
            help.BorderStyle = BorderStyle.None
            help.Font = New Font("Segoe UI", 10.0F)
            ' The 20-pixel padding keeps the text off the dialog edges.
            Dim content As New Panel With {.Dock = DockStyle.Fill, .Padding = New Padding(20)}
            content.Controls.Add(help)
            dialog.Controls.Add(content)
            ' The reflected result is cast to Button, so a theme returning any other type fails
            ' here with InvalidCastException.
            Dim closeButton = CType(themeType.GetMethod("CreateButton").Invoke(Nothing, New Object() {"Close", False}), Button)
            ' Together with CancelButton below, both the Close button and Escape end ShowDialog.
            closeButton.DialogResult = DialogResult.Cancel
            Dim footer = CType(themeType.GetMethod("CreateFooter").Invoke(Nothing, New Object() {New Button() {closeButton}}), Control)
            dialog.Controls.Add(footer)
            dialog.CancelButton = closeButton
            dialog.ActiveControl = closeButton
            ' The dialog is modal, and the Using block disposes the form once it closes.
            dialog.ShowDialog(owner)
        End Using
    End Sub

    ''' <summary>Verifies that an authenticated release document is valid for one exact product, current installation and local time.</summary>
    Public Shared Function ValidateUpdate(signedText As String, productId As String, currentVersion As String, now As DateTime) As Dictionary(Of String, Object)
        ' Every field goes through a SignedDocuments accessor, and any failed check throws, so the
        ' dictionary is returned only after all checks pass.
        Dim update = SignedDocuments.Read(signedText, "Update")
        If SignedDocuments.Text(update, "Product", False) <> productId Then Throw New InvalidDataException("Update belongs to a different product.")
        ' ProductVersion is called here only for its checks. Both return values are discarded.
        SignedDocuments.ProductVersion(currentVersion)
        SignedDocuments.ProductVersion(SignedDocuments.Text(update, "Version", False))
        If SignedDocuments.Text(update, "Channel", False) <> "stable" OrElse SignedDocuments.Text(update, "Format", False) <> "Zip" Then Throw New InvalidDataException("Unsupported update channel or package format.")
        If SignedDocuments.Text(update, "Runtime", False) <> "net8.0-windows" Then Throw New InvalidDataException("This update does not support the running runtime.")
        ' The valid window is ReleasedAt <= now < ExpiresAt. An ExpiresAt exactly equal to now is
        ' already rejected. The caller passes UtcNow.
        If SignedDocuments.UtcDate(update, "ReleasedAt", False).Value > now OrElse SignedDocuments.UtcDate(update, "ExpiresAt", False).Value <= now Then Throw New InvalidDataException("Update metadata is not currently valid.")
        SecureUri(SignedDocuments.Text(update, "PackageUrl", False))
        ' The size must lie between 1 and Integer.MaxValue because it later becomes the byte limit
        ' for CopyBounded.
        SignedDocuments.Number(update, "PackageBytes", 1, Integer.MaxValue)
        ' \A and \z anchor the whole string, so a trailing newline or uppercase hex is rejected.
        ' This lowercase form matches the formatting in VerifyPackage.
        If Not Regex.IsMatch(SignedDocuments.Text(update, "PackageSha256", False), "\A[a-f0-9]{64}\z") Then Throw New InvalidDataException("Invalid package hash.")
        ' Notes is read only to require it here. ShowUpdates displays it later.
        SignedDocuments.Text(update, "Notes", False)
        Return update
    End Function
    ''' <summary>Creates an HTTPS update endpoint without embedded credentials.</summary>
    Public Shared Function SecureUri(value As String) As Uri
        Dim url As Uri = Nothing
        If Not Uri.TryCreate(value, UriKind.Absolute, url) OrElse url.Scheme <> Uri.UriSchemeHttps OrElse url.UserInfo.Length > 0 OrElse url.Fragment.Length > 0 Then
            Throw New InvalidDataException("An HTTPS URL without credentials or fragment is required.")
        End If
        Return url
    End Function

    Private Shared Function Request(url As Uri) As HttpWebRequest
        Dim httpRequest = CType(WebRequest.Create(url), HttpWebRequest)
        ' Redirects are not followed. A 3xx answer reaches the status check and is rejected, so
        ' the checked URL is the only one contacted.
        httpRequest.AllowAutoRedirect = False
        ' Timeout bounds getting the response and ReadWriteTimeout bounds each read. CopyBounded
        ' adds an overall limit.
        httpRequest.Timeout = 15000
        httpRequest.ReadWriteTimeout = 15000
        Return httpRequest
    End Function

    ''' <summary>Downloads a bounded UTF-8 update document.</summary>
    Public Shared Function DownloadText(url As Uri) As String
        ' Error statuses of 400 and above make GetResponse throw WebException. Other non-200 codes
        ' are rejected on the next line.
        Using response = CType(Request(url).GetResponse(), HttpWebResponse)
            If response.StatusCode <> HttpStatusCode.OK Then Throw New IOException("Unexpected HTTP status: " & response.StatusCode.ToString())
            Using stream = response.GetResponseStream(), buffer As New MemoryStream()
                ' The cap is 2 * 1024 * 1024 = 2,097,152 bytes, and the overall limit is 30
                ' seconds.
                CopyBounded(stream, buffer, 2 * 1024 * 1024, TimeSpan.FromSeconds(30))
                ' With throwOnInvalid set to True, malformed UTF-8 throws instead of being
                ' replaced.
                Return New UTF8Encoding(False, True).GetString(buffer.ToArray())
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Data is copied in chunks of 65,536 bytes, because the array bound 65535 is inclusive.
    ''' </summary>
    Private Shared Sub CopyBounded(input As Stream, output As Stream, limit As Integer, duration As TimeSpan)
        Dim buffer(65535) As Byte
        Dim total As Long = 0
        Dim watch = Stopwatch.StartNew()
        Do
            ' Elapsed time is checked only between reads, so a single blocked Read is bounded by
            ' the request's ReadWriteTimeout.
            If watch.Elapsed > duration Then Throw New TimeoutException("Download exceeded its overall time limit.")
            Dim count = input.Read(buffer, 0, buffer.Length)
            If count = 0 Then Exit Do
            total += count
            ' The check runs before writing, so the output never exceeds limit, while a stream of
            ' exactly limit bytes passes. With limit 100 and reads of 60 then 50, the total
            ' reaches 110 and the call throws with only 60 bytes written.
            If total > limit Then Throw New InvalidDataException("Download exceeds the signed/configured size limit.")
            output.Write(buffer, 0, count)
        Loop
    End Sub

    ''' <summary>Downloads and verifies a Zip update in a temporary file before moving it to the destination.</summary>
    Public Shared Sub DownloadPackage(update As Dictionary(Of String, Object), destination As String)
        ' The signed size is used both as the download cap and as the exact length VerifyPackage
        ' expects.
        Dim packageBytes = SignedDocuments.Number(update, "PackageBytes", 1, Integer.MaxValue)
        ' The temporary file sits beside the destination, for example "a.zip.partial". Because
        ' FileMode.CreateNew is used, a leftover file with that name makes the download fail
        ' instead of being overwritten.
        Dim temporaryPath = destination & ".partial"
        Dim failure As Exception = Nothing
        Try
            Using response = CType(Request(SecureUri(SignedDocuments.Text(update, "PackageUrl", False))).GetResponse(), HttpWebResponse)
                If response.StatusCode <> HttpStatusCode.OK Then Throw New IOException("Unexpected HTTP status: " & response.StatusCode.ToString())
                Using input = response.GetResponseStream(), output As New FileStream(temporaryPath, FileMode.CreateNew, FileAccess.Write, FileShare.None)
                    CopyBounded(input, output, packageBytes, TimeSpan.FromMinutes(5))
                End Using
            End Using
            ' Verification runs after the output Using block has closed the file, so every byte is
            ' written before it is reopened for hashing.
            VerifyPackage(update, temporaryPath)
            File.Move(temporaryPath, destination)
        Catch ex As Exception
            ' The exception is kept so the Finally block can pass it to CleanupFile, and Throw
            ' rethrows it with its stack intact.
            failure = ex
            Throw
        Finally
            SignedDocuments.CleanupFile(temporaryPath, failure)
        End Try
    End Sub
    ''' <summary>Verifies the size and SHA-256 hash of a downloaded product package.</summary>
    Public Shared Sub VerifyPackage(update As Dictionary(Of String, Object), path As String)
        ' The cheap length comparison runs before hashing.
        If New FileInfo(path).Length <> SignedDocuments.Number(update, "PackageBytes", 1, Integer.MaxValue) Then Throw New InvalidDataException("Update download is incomplete.")
        Using sha As SHA256 = SHA256.Create(), stream = File.OpenRead(path)
            ' The hash is formatted as lowercase hex without dashes so it can be compared directly
            ' with the signed value.
            If BitConverter.ToString(sha.ComputeHash(stream)).Replace("-", String.Empty).ToLowerInvariant() <> SignedDocuments.Text(update, "PackageSha256", False) Then Throw New CryptographicException("Update package hash mismatch.")
        End Using
    End Sub

    ''' <summary>Checks the signed online release feed if configured and downloads a verified Zip package for explicit user installation.</summary>
    Public Shared Async Sub ShowUpdates(owner As IWin32Window, productId As String, version As String)
        ' Without lifecycle.config in the application folder, online updates are off and only an
        ' information message appears.
        Dim deploymentPath = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "lifecycle.config")
        If Not File.Exists(deploymentPath) Then
            MessageBox.Show(owner, "Online updates are not configured. No update server is active for this installation." & Environment.NewLine & "Installed: " & productId & " v" & version & Environment.NewLine & "You can still install ZenviNor ZIP packages manually through the Dashboard.", "Updates", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If

        Try
            Dim deployment = SignedDocuments.Read(File.ReadAllText(deploymentPath), "Deployment")
            ' The strict > still accepts a deployment whose ExpiresAt equals now, unlike the
            ' update check, which rejects that case.
            If DateTime.UtcNow > SignedDocuments.UtcDate(deployment, "ExpiresAt", False).Value Then Throw New InvalidDataException("The deployment configuration has expired.")
            If SignedDocuments.Text(deployment, "Product", False) <> productId Then Throw New InvalidDataException("Deployment configuration is for another product.")
            Dim updateUri = SecureUri(SignedDocuments.Text(deployment, "UpdateUrl", False))
            ' Task.Run keeps the blocking download off the UI thread.
            Dim updateText = Await Task.Run(Function() DownloadText(updateUri))
            Dim update = ValidateUpdate(updateText, productId, version, DateTime.UtcNow)
            Dim newVersion = SignedDocuments.Text(update, "Version", False)
            ' An equal or lower signed version counts as no update.
            If SignedDocuments.ProductVersion(newVersion) <= SignedDocuments.ProductVersion(version) Then
                MessageBox.Show(owner, "No newer version is available." & Environment.NewLine & productId & " v" & version, "Updates", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If

            ' The loop does not exit early, so every type named LicenseService that has a public
            ' static CheckLifecycleUpdateRights is invoked. An exception from it is caught below
            ' and aborts the download.
            For Each candidate As Type In System.Reflection.Assembly.GetExecutingAssembly().GetTypes()
                If candidate.Name = "LicenseService" Then
                    Dim rightsCheck = candidate.GetMethod("CheckLifecycleUpdateRights", System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.Static)
                    If rightsCheck IsNot Nothing Then rightsCheck.Invoke(Nothing, New Object() {update})
                End If
            Next

            ' Button2 (No) is the default, so pressing Enter declines.
            Dim answer = MessageBox.Show(owner, productId & " v" & newVersion & " is available." & Environment.NewLine & Environment.NewLine & SignedDocuments.Text(update, "Notes", False) & Environment.NewLine & Environment.NewLine & "Download the authenticated package? Installation is a separate confirmation in the Dashboard. Close the old program before installing; active jobs will not be stopped.", "Updates", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
            If answer <> DialogResult.Yes Then Return
            ' A fresh GUID folder in "N" format (32 hex digits) gives each download its own
            ' directory, so the CreateNew temporary file cannot clash with earlier runs.
            Dim downloadDirectory = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "ZenviNor", "Downloads", Guid.NewGuid().ToString("N"))
            Directory.CreateDirectory(downloadDirectory)
            Dim packagePath = Path.Combine(downloadDirectory, productId & "_" & newVersion & ".zip")
            Await Task.Run(Sub() DownloadPackage(update, packagePath))
            MessageBox.Show(owner, "Verified update package downloaded:" & Environment.NewLine & packagePath & Environment.NewLine & Environment.NewLine & "Install this ZIP with the ZenviNor Dashboard after closing the old program. The Dashboard asks for confirmation and refuses an installation that is in use. Your data is not changed by downloading.", "Updates", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Process.Start(New ProcessStartInfo("explorer.exe", downloadDirectory) With {.UseShellExecute = True})
        Catch ex As Exception
            ' The full ex.ToString(), including the stack trace, is shown to the user.
            MessageBox.Show(owner, "Update check/download failed; nothing was installed." & Environment.NewLine & ex.ToString(), "Updates", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
End Namespace
