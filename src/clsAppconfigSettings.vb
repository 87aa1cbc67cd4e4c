Imports System.Configuration

''' <summary>
''' Reads and writes the appSettings of the running program's config file, the file that
''' ConfigurationManager reads and that clsUtility.BackUpConfig copies.
''' </summary>
Public Class clsAppconfigSettings

    Public Shared Function getConfigFilePath() As String
        Return AppDomain.CurrentDomain.SetupInformation.ConfigurationFile
    End Function

    ''' <summary>
    ''' Adds the key when it is missing. The program reads the new value when it next starts.
    ''' </summary>
    Public Shared Sub WriteSetting(ByVal key As String, ByVal value As String)
        Dim fileMap As New ExeConfigurationFileMap
        fileMap.ExeConfigFilename = getConfigFilePath()
        Dim config As Configuration = ConfigurationManager.OpenMappedExeConfiguration(fileMap, ConfigurationUserLevel.None)

        If config.AppSettings.Settings.Item(key) Is Nothing Then
            config.AppSettings.Settings.Add(key, value)
        Else
            config.AppSettings.Settings.Item(key).Value = value
        End If

        config.Save(ConfigurationSaveMode.Modified)
    End Sub

End Class
