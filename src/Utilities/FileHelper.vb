Imports System.IO

Namespace Utilities

    ''' <summary>
    ''' Utility helper for file and path operations
    ''' </summary>
    Public Class FileHelper

        ''' <summary>
        ''' Gets the ZenviNor configuration directory path
        ''' </summary>
        ''' <returns>Full path to ZenviNor AppData folder</returns>
        Public Shared Function GetConfigDirectory() As String
            ' A per-user folder under roaming AppData.
            Dim zenvinorPath = Path.Combine(
                Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData),
                "ZenviNor"
            )

            ' Any call to get the config path creates this folder as a side effect, even
            ' ConfigFileExists.
            If Not Directory.Exists(zenvinorPath) Then
                Directory.CreateDirectory(zenvinorPath)
            End If

            Return zenvinorPath
        End Function

        ''' <summary>
        ''' Gets the configuration file full path
        ''' </summary>
        ''' <returns>Full path to ApplicationConfig.xml</returns>
        Public Shared Function GetConfigFilePath() As String
            Return Path.Combine(GetConfigDirectory(), "ApplicationConfig.xml")
        End Function

        ''' <summary>
        ''' Checks if configuration file exists
        ''' </summary>
        ''' <returns>True if config file exists</returns>
        Public Shared Function ConfigFileExists() As Boolean
            Return File.Exists(GetConfigFilePath())
        End Function

        ''' <summary>
        ''' Truncates file path for display in UI
        ''' </summary>
        ''' <param name="fullPath">Full path to truncate</param>
        ''' <param name="maxLength">Maximum display length</param>
        ''' <returns>Truncated path string</returns>
        Public Shared Function TruncatePathForDisplay(fullPath As String,
                                                      maxLength As Integer) As String
            ' Nothing and empty strings come back unchanged.
            If String.IsNullOrEmpty(fullPath) Then Return fullPath
            If fullPath.Length <= maxLength Then Return fullPath

            Dim fileName = Path.GetFileName(fullPath)
            Dim directoryName = Path.GetDirectoryName(fullPath)

            ' Four characters are reserved for "...\". With maxLength 30 and file name
            ' "Project.elk" (11), the directory is cut to 15, giving 15 + 4 + 11 = 30.
            Dim directoryLimit = maxLength - fileName.Length - 4

            ' When the file name alone does not fit, only the name is returned, and it can still
            ' be longer than maxLength.
            If directoryLimit <= 0 Then
                Return fileName
            End If

            Dim truncatedDirectory = directoryName.Substring(0,
                Math.Min(directoryLimit,
                         directoryName.Length))

            Return truncatedDirectory + "...\" + fileName
        End Function

    End Class
End Namespace
