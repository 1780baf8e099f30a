''' <summary>
''' The program's settings in SynoLio.exe.config.
''' </summary>
Public Class SettingsTests

    <Fact>
    Public Sub WrittenSettingIsReadBackFromTheFile()
        ' The old value is restored in Finally, so the shared config file is left as it was found.
        Dim strOld As String = clsAppConfigSettings.ReadSetting("PollingTime")
        Try
            clsAppConfigSettings.WriteSetting("PollingTime", "250")
            Assert.Equal("250", clsAppConfigSettings.ReadSetting("PollingTime"))
            ' The config file sits beside the assembly as "<assembly path>.config", so the value
            ' must be written to the file, not just held in memory.
            Dim strFile As String = IO.File.ReadAllText(GetType(clsAppConfigSettings).Assembly.Location & ".config")
            Assert.Contains("key=""PollingTime"" value=""250""", strFile)
            ' An unknown key reads back as Nothing, not as an empty string.
            Assert.Null(clsAppConfigSettings.ReadSetting("NoSuchSetting"))
        Finally
            clsAppConfigSettings.WriteSetting("PollingTime", strOld)
        End Try
    End Sub

End Class
