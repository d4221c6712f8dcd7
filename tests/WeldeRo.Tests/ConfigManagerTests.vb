Imports System.Security
Imports WeldeRo.Data

Public Class ConfigManagerTests

    Private Shared Function Secret(text As String) As SecureString
        Dim result As New SecureString()
        For Each character In text
            result.AppendChar(character)
        Next
        Return result
    End Function

    <Fact>
    Public Sub SavedConfigurationsLoadBackPlainAndEncryptedAndAWrongSecretIsRefused()
        Dim configs As New List(Of AppConfig) From {New AppConfig With {.Name = "Line 1"}, New AppConfig With {.Name = "Line 3", .DelaySeconds = 7}}
        Dim plainPath = Path.GetTempFileName()
        Dim encryptedPath = Path.GetTempFileName()
        ConfigManager.SaveConfiguration(configs, 1, plainPath)
        ConfigManager.SaveConfiguration(configs, 1, encryptedPath, Secret("s3cret"))

        Dim plain = DirectCast(ConfigManager.LoadConfiguration(plainPath), ConfigurationSettings)
        Assert.Equal({"1", "Line 1", "Line 3"}, {plain.CurrentIndex.ToString()}.Concat(plain.Configurations.Select(Function(config) config.Name)))
        Assert.DoesNotContain("Line 3", File.ReadAllText(encryptedPath))
        Dim decrypted = DirectCast(ConfigManager.LoadConfiguration(encryptedPath, Secret("s3cret")), ConfigurationSettings)
        Assert.Equal(7, ConfigManager.ConvertToConfig(decrypted.Configurations(1)).DelaySeconds)
        Assert.ThrowsAny(Of Exception)(Function() ConfigManager.LoadConfiguration(encryptedPath, Secret("other")))
    End Sub

End Class
