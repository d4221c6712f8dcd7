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
    Public Sub LoadConfigurationReadsPlainAndEncryptedFilesAndRefusesAWrongSecret()
        Dim xml = "<?xml version=""1.0""?><AppConfigDto><Name>Line 3</Name><DelaySeconds>7</DelaySeconds></AppConfigDto>"
        Dim plainPath = Path.GetTempFileName()
        Dim encryptedPath = Path.GetTempFileName()
        File.WriteAllText(plainPath, xml)
        File.WriteAllBytes(encryptedPath, ConfigManager.EncryptedHelper.EncryptData(xml, Secret("s3cret")))

        Assert.Equal("Line 3", DirectCast(ConfigManager.LoadConfiguration(plainPath), AppConfigDto).Name)
        Assert.DoesNotContain("Line 3", File.ReadAllText(encryptedPath))
        Dim decrypted = DirectCast(ConfigManager.LoadConfiguration(encryptedPath, Secret("s3cret")), AppConfigDto)
        Assert.Equal(7, decrypted.DelaySeconds)
        Assert.ThrowsAny(Of Exception)(Function() ConfigManager.LoadConfiguration(encryptedPath, Secret("other")))
    End Sub

End Class
