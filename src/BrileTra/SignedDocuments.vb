' Verifies and reads signed JSON documents, then offers typed field readers and a file write that
' goes through a temporary file. Read splits the text into a base64url payload and signature,
' checks the RSA signature over the exact payload bytes with the embedded public key, and only
' then parses the JSON into plain dictionaries, arrays, strings, decimals and Booleans. Callers
' then pull fields out with Text, Number, Flag, Strings and UtcDate, each of which throws
' InvalidDataException on a missing or mistyped value. AtomicWrite, ReplaceFileWithRetry and
' CleanupFile together put new content in place with a single replace or move of a temporary
' sibling file.
Imports WeldeRo
Imports System.Globalization
Imports System.IO
Imports System.Security.Cryptography
Imports System.Text
Imports System.Text.Json
Imports System.Text.RegularExpressions
Imports System.Threading

Namespace Global.BrileTra
    ''' <summary>
    ''' Shared members only; the private constructor keeps the class from being instantiated.
    ''' </summary>
    Public NotInheritable Class SignedDocuments
        ''' <summary>
        ''' Read requires a document's KeyId field to equal this value, so the payload must both
        ''' verify against PublicKey and name this key ID.
        ''' </summary>
        Public Const KeyId As String = "zenvinor-standalone-2026"

        ''' <summary>
        ''' RSA public key in .NET XML form, loaded afresh into a new RSA instance on every Read
        ''' call.
        ''' </summary>
        Public Const PublicKey As String = "<RSAKeyValue><Modulus>yW0WlaEcmq67v5NMdiEaSXgKqTczW885DO14eo2n/B1r924WTPGQcw0064JIH1QdoUZDyNFnnn4zb83AeUIp7ebSOZNhctzJmMjjVmeZGrzLwSllOcWwAlC6LMw4lIGjM6oj02gv1V3ZJ0wbkph4XJjniJ+16StHyYmdaUodD5szTeN8FVkiz0LM8JW7t7VQt+bahJr96yuXK4HwojcL5HoElHPbXYRni1sMwCTFUu5Rg6EhXpLN9PKlL/DabSmqYcpDftLAh0zYUMwVX6zE+udWQj8lUcQfyxw53jp+Z6j8VQlV294UF4e3Lis+3kQMuU6lKaObElF/V2aTvcG38ulh77kEL1ouhq6/EvKFWPX1AEWYA3DHQpphIz+h1OAysqFeW/NO9s+D8Of7MepcoTwAq0IUNUw/rH/ixAHutGar9c13LbGH5YIdTDjqkDo4Qr556aA8Gh4FbEJsw5ll5kC+XFR6G8C4Nk10dTQDqCn1PP/rx5jRWE8p9V31O+kJ</Modulus><Exponent>AQAB</Exponent></RSAKeyValue>"

        Private Sub New()
        End Sub

        Public Shared Function Read(signedText As String, kind As String) As Dictionary(Of String, Object)
            ' 2097152 is 2 × 1024 × 1024 characters, checked before any decoding work is done.
            If signedText Is Nothing OrElse signedText.Length > 2097152 Then
                Throw New InvalidDataException("Signed document is missing or exceeds 2 MB.")
            End If
            ' Trim tolerates surrounding whitespace such as a trailing newline; "abc.def" gives
            ' two parts, while "a.b.c" or text with no dot is rejected.
            Dim parts As String() = signedText.Trim().Split("."c)
            If parts.Length <> 2 Then
                Throw New InvalidDataException("Expected a signed ZenviNor document (payload.signature).")
            End If
            Dim payload As Byte() = Decode(parts(0))
            Dim signature As Byte() = Decode(parts(1))
            Using verifier As RSA = System.Security.Cryptography.RSA.Create()
                verifier.FromXmlString(PublicKey)
                ' The signature covers the decoded payload bytes exactly as sent, and it is
                ' checked before ParseJson, so unverified bytes never reach the JSON parser.
                If Not verifier.VerifyData(payload, signature, HashAlgorithmName.SHA256, RSASignaturePadding.Pkcs1) Then
                    Throw New CryptographicException("Invalid ZenviNor signature.")
                End If
            End Using
            Dim rawData = ParseJson(payload)
            ' Old development licenses are never upgraded in memory. Schema 2 signatures
            ' are exact-byte signatures, so their issuer must reissue and sign again.
            If kind = "License" AndAlso Not rawData.ContainsKey("SchemaVersion") Then
                Throw New InvalidDataException("Legacy development license: reissue it with the current schema-2 ZenviNor License Generator.")
            End If
            Dim data As Dictionary(Of String, Object) = rawData
            If Text(data, "KeyId") <> KeyId Then Throw New InvalidDataException("Unsupported signing key ID.")
            ' Licenses must carry schema 2 and every other kind schema 1; a missing SchemaVersion
            ' on a non-license fails inside Number, and zero or a negative value is out of range.
            Dim expectedSchema As Integer = If(kind = "License", 2, 1)
            If Number(data, "SchemaVersion", 1, Integer.MaxValue) <> expectedSchema Then
                Throw New InvalidDataException("Unsupported " & kind & " schema. Reissue development licenses with the current generator.")
            End If
            ' Non-license documents must state a Kind equal to the requested one, while a license
            ' may omit Kind but, if present, it must read "License".
            If kind <> "License" AndAlso Text(data, "Kind") <> kind Then Throw New InvalidDataException("Wrong signed document kind: expected " & kind & ".")
            If kind = "License" AndAlso data.ContainsKey("Kind") AndAlso Text(data, "Kind") <> "License" Then Throw New InvalidDataException("This document is not a license.")
            Return data
        End Function

        ''' <summary>
        ''' Converts UTF-8 JSON into plain CLR values; the root must be an object, so a top-level
        ''' array, string or null is rejected.
        ''' </summary>
        Public Shared Function ParseJson(data As Byte()) As Dictionary(Of String, Object)
            Using document As JsonDocument = JsonDocument.Parse(New ReadOnlyMemory(Of Byte)(data), New JsonDocumentOptions())
                Dim object1 As Dictionary(Of String, Object) = TryCast(PlainValue(document.RootElement), Dictionary(Of String, Object))
                If object1 Is Nothing Then Throw New InvalidDataException("A JSON object is required.")
                Return object1
            End Using
        End Function

        Private Shared Function PlainValue(value As JsonElement) As Object
            Select Case value.ValueKind
                Case JsonValueKind.Object
                    ' Keys compare ordinally, so "Kind" and "kind" are separate fields; a repeated
                    ' name throws instead of letting one copy silently win.
                    Dim object1 As New Dictionary(Of String, Object)(StringComparer.Ordinal)
                    For Each prop As JsonProperty In value.EnumerateObject()
                        If object1.ContainsKey(prop.Name) Then Throw New InvalidDataException("Duplicate JSON field: " & prop.Name)
                        object1.Add(prop.Name, PlainValue(prop.Value))
                    Next
                    Return object1
                Case JsonValueKind.Array
                    Dim array1 As New List(Of Object)()
                    For Each item As JsonElement In value.EnumerateArray()
                        array1.Add(PlainValue(item))
                    Next
                    ' Arrays come back as Object(), which Strings later reads through IEnumerable.
                    Return array1.ToArray()
                Case JsonValueKind.String
                    Return value.GetString()
                Case JsonValueKind.Number
                    ' Every number becomes Decimal; GetDecimal throws FormatException for values
                    ' outside Decimal's range, such as 1e30.
                    Return value.GetDecimal()
                Case JsonValueKind.True
                    Return True
                Case JsonValueKind.False
                    Return False
                Case JsonValueKind.Null
                    Return Nothing
                Case Else
                    Throw New InvalidDataException("Unsupported JSON value.")
            End Select
        End Function

        Private Shared Function Decode(value As String) As Byte()
            ' Only the unpadded base64url alphabet is allowed, so '=', '+', '/' and whitespace are
            ' all rejected here.
            If value.Length = 0 OrElse Not Regex.IsMatch(value, "\A[A-Za-z0-9_-]+\z") Then Throw New InvalidDataException("Invalid base64url.")
            Dim s As String = value.Replace("-"c, "+"c).Replace("_"c, "/"c)
            ' Restores padding: length 10 gives (4 − 2) Mod 4 = 2 '=' characters, length 8 gives
            ' none, and length 9 gets three, which FromBase64String rejects.
            s = s.PadRight(s.Length + ((4 - (s.Length Mod 4)) Mod 4), "="c)
            Return Convert.FromBase64String(s)
        End Function

        ''' <summary>
        ''' The field must exist even when nullable; a JSON null yields an empty string only when
        ''' nullable is True, and otherwise fails the type check.
        ''' </summary>
        Public Shared Function Text(data As Dictionary(Of String, Object), name As String, Optional nullable As Boolean = False) As String
            Dim value As Object = Nothing
            If Not data.TryGetValue(name, value) Then Throw New InvalidDataException("Missing field: " & name)
            If value Is Nothing AndAlso nullable Then Return String.Empty
            If Not TypeOf value Is String Then Throw New InvalidDataException("Expected text: " & name)
            Return CStr(value)
        End Function

        Public Shared Function Number(data As Dictionary(Of String, Object), name As String, minimum As Integer, maximum As Integer) As Integer
            Dim value As Object = Nothing
            ' Booleans and strings are refused up front so that true or "5" can never pass as
            ' integers; a nested object or array fails in Convert.ToDecimal instead.
            If Not data.TryGetValue(name, value) OrElse value Is Nothing OrElse TypeOf value Is Boolean OrElse TypeOf value Is String Then Throw New InvalidDataException("Expected integer: " & name)
            Dim number1 As Decimal = Convert.ToDecimal(value, CultureInfo.InvariantCulture)
            ' Bounds are inclusive and fractions are refused: 3.0 passes as 3, while 2.5 fails.
            If number1 <> Decimal.Truncate(number1) OrElse number1 < minimum OrElse number1 > maximum Then Throw New InvalidDataException("Out-of-range integer: " & name)
            Return Decimal.ToInt32(number1)
        End Function

        Public Shared Function Flag(data As Dictionary(Of String, Object), name As String) As Boolean
            ' Only a real JSON true or false is accepted; strings such as "true" and numbers such
            ' as 1 throw.
            Dim value As Object = Nothing : If Not data.TryGetValue(name, value) OrElse Not TypeOf value Is Boolean Then Throw New InvalidDataException("Expected Boolean: " & name)
            Return CBool(value)
        End Function

        Public Shared Function Strings(data As Dictionary(Of String, Object), name As String) As List(Of String)
            Dim value As Object = Nothing
            ' String is excluded explicitly because it is itself IEnumerable of Char; a null value
            ' fails the IEnumerable test.
            If Not data.TryGetValue(name, value) OrElse TypeOf value Is String OrElse Not TypeOf value Is IEnumerable Then Throw New InvalidDataException("Expected array: " & name)
            Dim result As New List(Of String)()
            For Each item As Object In CType(value, IEnumerable)
                If Not TypeOf item Is String OrElse String.IsNullOrWhiteSpace(CStr(item)) Then Throw New InvalidDataException("Expected nonempty text in " & name)
                ' Duplicates are found with ordinal string equality in a linear scan; an empty
                ' array returns an empty list.
                If result.Contains(CStr(item)) Then Throw New InvalidDataException("Duplicate entry in " & name)
                result.Add(CStr(item))
            Next
            Return result
        End Function

        Public Shared Function UtcDate(data As Dictionary(Of String, Object), name As String, Optional nullable As Boolean = False) As Date?
            Dim s As String = Text(data, name, nullable)
            ' With nullable set, both a JSON null and an empty string return Nothing.
            If s.Length = 0 AndAlso nullable Then Return Nothing
            Dim value As DateTimeOffset
            ' The pattern only checks that the text ends in Z or +00:00, so "+01:00" fails even
            ' though it would parse; the rest of the format is left to TryParse.
            If Not Regex.IsMatch(s, "(Z|[+]00:00)\z") OrElse Not DateTimeOffset.TryParse(s, CultureInfo.InvariantCulture, DateTimeStyles.None, value) Then Throw New InvalidDataException("Expected UTC ISO date: " & name)
            Return value.UtcDateTime
        End Function

        Public Shared Function ProductVersion(value As String) As Version
            If Not Regex.IsMatch(value, "\A[0-9]+[.][0-9]+[.][0-9]+\z") Then Throw New InvalidDataException("Expected major.minor.patch: " & value)
            Return Version.Parse(value)
        End Function

        ''' <summary>
        ''' Returns 64 lowercase hex characters of SHA-256 over the trimmed UTF-8 text, so leading
        ''' or trailing whitespace does not change the hash.
        ''' </summary>
        Public Shared Function Hash(text As String) As String
            Using sha As SHA256 = System.Security.Cryptography.SHA256.Create()
                Return BitConverter.ToString(sha.ComputeHash(Encoding.UTF8.GetBytes(text.Trim()))).Replace("-", String.Empty).ToLowerInvariant()
            End Using
        End Function

        Public Shared Sub AtomicWrite(path As String, text As String)
            Directory.CreateDirectory(System.IO.Path.GetDirectoryName(path))
            ' The temporary file sits beside the target, so the later Replace or Move stays within
            ' one directory and volume.
            Dim temp As String = path & "." & Guid.NewGuid().ToString("N") & ".tmp"
            Dim operationError As Exception = Nothing
            Try
                ' Written as UTF-8 without a byte order mark.
                File.WriteAllText(temp, text, New UTF8Encoding(False))
                If File.Exists(path) Then
                    ReplaceFileWithRetry(temp, path)
                Else
                    File.Move(temp, path)
                End If
            Catch ex As Exception
                ' Kept so that the Finally cleanup can report both failures if deleting the
                ' temporary file also fails.
                operationError = ex
                Throw
            Finally
                ' Also runs on success, when the temporary file has already been moved away and
                ' nothing is deleted.
                CleanupFile(temp, operationError)
            End Try
        End Sub

        Public Shared Sub ReplaceFileWithRetry(source As String, destination As String)
            ' A short retry makes antivirus or indexer locks recoverable.
            For attempt As Integer = 1 To 20
                Try
                    ' No backup file is kept; the source file is consumed by the replace.
                    File.Replace(source, destination, Nothing)
                    Exit For
                Catch ex As IOException
                    ' Only IOExceptions whose message matches one of the two lock texts are
                    ' retried; any other exception, or the twentieth failure, propagates at once.
                    If attempt >= 20 OrElse (ex.Message.IndexOf("Unable to remove the file to be replaced", StringComparison.OrdinalIgnoreCase) < 0 AndAlso ex.Message.IndexOf("being used by another process", StringComparison.OrdinalIgnoreCase) < 0) Then Throw
                    ' Nineteen waits of 150 ms give at most about 2.85 seconds of retrying.
                    Thread.Sleep(150)
                End Try
            Next
        End Sub

        ''' <summary>
        ''' Deletes the file if it exists; a failed delete is turned into an exception that also
        ''' carries the earlier operation error, if there was one.
        ''' </summary>
        Public Shared Sub CleanupFile(path As String, operationError As Exception)
            Try
                If File.Exists(path) Then File.Delete(path)
            Catch cleanupError As Exception
                ' Only the file temporarily created by this write operation is removed.
                If operationError IsNot Nothing Then
                    ' Both the original error and the cleanup error become inner exceptions, so
                    ' neither is lost when the Finally block throws.
                    Throw New AggregateException("Operation failed: " & operationError.Message & "; cleanup also failed: " & path, operationError, cleanupError)
                Else
                    Throw New IOException("Cleanup failed: " & path, cleanupError)
                End If
            End Try
        End Sub
    End Class
End Namespace
