' Saves and loads the list of application configurations as one XML file, optionally encrypted
' with a secret. Saving turns each AppConfig into an AppConfigDto and wraps them with the active
' index in ConfigurationSettings. It then serializes to memory and writes either the XML bytes or,
' for a non-empty secret, a 16-byte IV followed by AES output. Loading reads the whole file,
' decrypts only when a non-empty secret is passed, and deserializes a ConfigurationSettings, so a
' file must be loaded with the same secret it was saved with. Ids are not stored, so every loaded
' configuration gets a new one.
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Security
Imports System.Security.Cryptography
Imports System.Text

Namespace Data

    ''' <summary>
    ''' Handles configuration file management and serialization
    ''' </summary>
    Public Class ConfigManager

        ''' <summary>
        ''' 32 bytes is the 256-bit key length that DeriveKey asks PBKDF2 for.
        ''' </summary>
        Private Const Aes256KeySizeBytes As Integer = 32

        ''' <summary>
        ''' Saves the application configuration to XML file
        ''' </summary>
        ''' <param name="configs">List of configurations to save</param>
        ''' <param name="currentIndex">Current active configuration index</param>
        ''' <param name="configPath">Path to configuration file</param>
        Public Shared Sub SaveConfiguration(configs As List(Of AppConfig),
                                           currentIndex As Integer,
                                           configPath As String,
                                           Optional secret As SecureString = Nothing)
            ' ConvertToDto runs EnsureWifiDefaults on each passed config, so saving can change the
            ' caller's objects when a WifiRequirement is -1.
            Dim settings = New ConfigurationSettings With {
                .CurrentIndex = currentIndex,
                .Configurations = configs.Select(AddressOf ConvertToDto).ToList()
            }

            Using ms As New MemoryStream()
                Dim serializer As New XmlSerializer(settings.GetType())
                serializer.Serialize(ms, settings)

                Dim content = ms.ToArray()

                ' With secret Nothing, secret?.Length is Nothing and the comparison gives Nothing,
                ' which If treats as False; so both a Nothing and an empty secret write plain XML.
                If secret?.Length > 0 Then
                    Dim encryptedContent = EncryptContent(content, secret)
                    ' WriteAllBytes replaces the whole file; the stored layout is the IV, then the
                    ' ciphertext, as EncryptData builds it.
                    File.WriteAllBytes(configPath, encryptedContent)
                Else
                    File.WriteAllBytes(configPath, content)
                End If
            End Using
        End Sub

        ''' <summary>
        ''' Loads the application configuration from XML file
        ''' </summary>
        ''' <param name="configPath">Path to configuration file</param>
        ''' <returns>Loaded configuration settings or Nothing</returns>
        Public Shared Function LoadConfiguration(configPath As String,
                                                Optional secret As SecureString = Nothing) As Object
            ' A missing file returns Nothing instead of throwing, so callers must check for
            ' Nothing before casting.
            If Not My.Computer.FileSystem.FileExists(configPath) Then
                Return Nothing
            End If

            ' The presence of a secret must match how the file was written: plain XML read with a
            ' secret fails in DecryptData, and an encrypted file read without one fails in
            ' Deserialize.
            Using ms = EncryptedHelper.LoadFromFileToStream(configPath, secret)
                ' The root is read as the ConfigurationSettings that SaveConfiguration writes and
                ' returned as Object, so callers cast the result.
                Dim serializer = New XmlSerializer(GetType(ConfigurationSettings))
                Dim obj = serializer.Deserialize(ms)
                Return obj
            End Using
        End Function

        ''' <summary>
        ''' Converts DTO to AppConfig configuration
        ''' </summary>
        ''' <param name="dto">AppConfig DTO Object</param>
        ''' <returns>AppConfig configuration</returns>
        Public Shared Function ConvertToConfig(dto As AppConfigDto) As AppConfig
            ' Id is not in the DTO, so each call gives a new Guid; the list is copied so the
            ' config does not share the DTO's list, and a Nothing WgxFileNames makes the List
            ' constructor throw.
            Dim cfg = New AppConfig() With {
                .Id = Guid.NewGuid(),
                .Name = dto.Name,
                .ApplicationPath = dto.ApplicationPath,
                .ApplicationCommandLine = dto.ApplicationCommandLine,
                .ScriptPath = dto.ScriptPath,
                .DelaySeconds = dto.DelaySeconds,
                .IsElcadProject = dto.IsElcadProject,
                .IsProDProject = dto.IsProDProject,
                .InitialTimeout = dto.InitialTimeout,
                .CloseAppTimeout = dto.CloseAppTimeout,
                .SkipScriptAttach = dto.SkipScriptAttach,
                .WgxFileNames = New List(Of String)(dto.WgxFileNames),
                .AutoStartApp = dto.AutoStartApp,
                .CloseApp = dto.CloseApp,
                .StartScript = dto.StartScript,
                .AttachScript = dto.AttachScript,
                .WifiRequirement = dto.WifiRequirement
            }
            cfg.EnsureWifiDefaults()
            Return cfg
        End Function

        ''' <summary>
        ''' Converts AppConfig to DTO configuration
        ''' </summary>
        ''' <param name="config">AppConfig configuration</param>
        ''' <returns>AppConfig DTO object</returns>
        Public Shared Function ConvertToDto(config As AppConfig) As AppConfigDto
            ' Runs before the copy so the DTO never carries -1; this changes the passed config in
            ' place.
            config.EnsureWifiDefaults()
            Dim dto = New AppConfigDto() With {
                .Name = config.Name,
                .ApplicationPath = config.ApplicationPath,
                .ApplicationCommandLine = config.ApplicationCommandLine,
                .ScriptPath = config.ScriptPath,
                .DelaySeconds = config.DelaySeconds,
                .IsElcadProject = config.IsElcadProject,
                .IsProDProject = config.IsProDProject,
                .InitialTimeout = config.InitialTimeout,
                .CloseAppTimeout = config.CloseAppTimeout,
                .SkipScriptAttach = config.SkipScriptAttach,
                .WgxFileNames = New List(Of String)(config.WgxFileNames),
                .AutoStartApp = config.AutoStartApp,
                .CloseApp = config.CloseApp,
                .StartScript = config.StartScript,
                .AttachScript = config.AttachScript,
                .WifiRequirement = config.WifiRequirement
            }
            Return dto
        End Function

        ''' <summary>
        ''' The XML bytes become a string here, and EncryptData encodes that string again as UTF-8
        ''' before encrypting it.
        ''' </summary>
        Private Shared Function EncryptContent(content As Byte(), secret As SecureString) As Byte()

            Return EncryptedHelper.EncryptData(Encoding.UTF8.GetString(content), secret)
        End Function

        ''' <summary>
        ''' Friend so that EncryptedHelper.LoadFromFileToStream can route decryption through here
        ''' and back to DecryptData.
        ''' </summary>
        Friend Shared Function DecryptContent(ms As MemoryStream, secret As SecureString) As MemoryStream

            Return EncryptedHelper.DecryptData(ms, secret)
        End Function

        ''' <summary>
        ''' AES-256 for the configuration file. The key is derived from the secret; the random IV,
        ''' which also salts the key, is stored in front of the encrypted data.
        ''' </summary>
        Friend NotInheritable Class EncryptedHelper

            ''' <summary>
            ''' 16 bytes is the AES block size and IV length; DecryptData reads exactly this many
            ''' bytes from the front of the file.
            ''' </summary>
            Private Const IvSizeBytes As Integer = 16
            ''' <summary>
            ''' Changing this or IvSizeBytes makes files saved earlier unreadable, since the derived
            ''' key or the IV split would no longer match.
            ''' </summary>
            Private Const KeyIterations As Integer = 100000

            Private Sub New()
            End Sub

            Public Shared Function EncryptData(text As String, secret As SecureString) As Byte()
                Using aes As Aes = Aes.Create()
                    aes.GenerateIV()
                    ' The key is set after GenerateIV because the IV is its salt, so each save
                    ' with the same secret gives a different key and ciphertext.
                    aes.Key = DeriveKey(secret, aes.IV)
                    Using output As New MemoryStream()
                        ' The IV is written first, unencrypted, so DecryptData can read it back.
                        output.Write(aes.IV, 0, IvSizeBytes)
                        Using crypto As New CryptoStream(output, aes.CreateEncryptor(), CryptoStreamMode.Write)
                            Dim plain = Encoding.UTF8.GetBytes(text)
                            crypto.Write(plain, 0, plain.Length)
                        End Using
                        ' The CryptoStream was disposed just above, which writes its final padded
                        ' block; calling ToArray before that would miss it.
                        Return output.ToArray()
                    End Using
                End Using
            End Function

            ''' <summary>A wrong secret throws CryptographicException.</summary>
            Public Shared Function DecryptData(ms As MemoryStream, secret As SecureString) As MemoryStream
                Dim iv(IvSizeBytes - 1) As Byte
                ms.Position = 0
                ' Fewer than 16 bytes cannot hold an IV, so the data is rejected before any key is
                ' derived.
                If ms.Read(iv, 0, IvSizeBytes) <> IvSizeBytes Then Throw New CryptographicException("The encrypted configuration is too short.")
                Using aes As Aes = Aes.Create()
                    aes.IV = iv
                    aes.Key = DeriveKey(secret, iv)
                    Dim result As New MemoryStream()
                    ' The CryptoStream reads on from the position just after the IV; disposing it
                    ' also closes ms.
                    Using crypto As New CryptoStream(ms, aes.CreateDecryptor(), CryptoStreamMode.Read)
                        crypto.CopyTo(result)
                    End Using
                    ' Rewound so the XmlSerializer starts at the first decrypted byte.
                    result.Position = 0
                    Return result
                End Using
            End Function

            ''' <summary>Reads the file as it is when no secret is given, decrypted otherwise.</summary>
            Public Shared Function LoadFromFileToStream(path As String, secret As SecureString) As MemoryStream
                Dim content As New MemoryStream(File.ReadAllBytes(path))
                ' This is the same test as in SaveConfiguration: a Nothing or empty secret returns
                ' the raw file bytes at position 0.
                If secret?.Length > 0 Then Return DecryptContent(content, secret)
                Return content
            End Function

            ''' <summary>
            ''' Rfc2898DeriveBytes (PBKDF2), with the IV as salt and KeyIterations rounds, turns the
            ''' secret into 32 key bytes. The unmanaged copy of the secret is zeroed and freed in
            ''' Finally, even when derivation throws.
            ''' </summary>
            Private Shared Function DeriveKey(secret As SecureString, salt As Byte()) As Byte()
                Dim buffer = Marshal.SecureStringToGlobalAllocUnicode(secret)
                Try
                    Using derive As New Rfc2898DeriveBytes(Marshal.PtrToStringUni(buffer), salt, KeyIterations)
                        Return derive.GetBytes(Aes256KeySizeBytes)
                    End Using
                Finally
                    Marshal.ZeroFreeGlobalAllocUnicode(buffer)
                End Try
            End Function

        End Class

    End Class

    ''' <summary>
    ''' The configuration file's root: the active index and the configurations as DTOs.
    ''' </summary>
    Public Class ConfigurationSettings
        ''' <summary>
        ''' The active index as passed to SaveConfiguration; nothing here checks it against the
        ''' Configurations count.
        ''' </summary>
        Public Property CurrentIndex As Integer
        Public Property Configurations As List(Of AppConfigDto)
    End Class

End Namespace
