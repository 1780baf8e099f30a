''' <summary>
''' Reads and writes the appSettings of the program's own .config file (SynoLio.exe.config beside
''' the program). Each call opens the file, so a written value is read back in the same run.
''' </summary>
Public Class clsAppConfigSettings

    ''' <summary>
    ''' Returns the value stored under strKey, or Nothing when the key is missing.
    ''' </summary>
    Public Shared Function ReadSetting(ByVal strKey As String) As String
        Dim objSetting As Configuration.KeyValueConfigurationElement = OpenConfig().AppSettings.Settings(strKey)
        If objSetting Is Nothing Then
            Return Nothing
        End If
        Return objSetting.Value
    End Function

    ''' <summary>
    ''' Stores strValue under strKey, adding the key when it is missing, and saves the file.
    ''' </summary>
    Public Shared Sub WriteSetting(ByVal strKey As String, ByVal strValue As String)
        Dim objConfig As Configuration.Configuration = OpenConfig()
        If objConfig.AppSettings.Settings(strKey) Is Nothing Then
            objConfig.AppSettings.Settings.Add(strKey, strValue)
        Else
            objConfig.AppSettings.Settings(strKey).Value = strValue
        End If
        objConfig.Save(Configuration.ConfigurationSaveMode.Modified)
    End Sub

    Private Shared Function OpenConfig() As Configuration.Configuration
        Return Configuration.ConfigurationManager.OpenExeConfiguration(GetType(clsAppConfigSettings).Assembly.Location)
    End Function

End Class
