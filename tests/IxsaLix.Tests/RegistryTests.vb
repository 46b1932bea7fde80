''' <summary>
''' Saves settings to the current user's registry under a unique name per test and reads them back:
''' through the shared SaveSetting, GetSetting and GetSettingNum, and through a Registry instance
''' used like a dictionary. GetSettingNum turns a stored text into a number and a text that is not a
''' number into 0. A plain read of an unknown application returns "" without creating its key. Each
''' test removes what it wrote in Finally.
''' </summary>
Public Class RegistryTests

    <Fact>
    Public Sub Settings_AreSavedAndReadBackPerApplication()
        ' A fresh GUID in the name keeps runs apart from each other and from real settings.
        Dim app As String = "IxsaLixTests_" & Guid.NewGuid.ToString("N")
        Try
            Registry.SaveSetting(Registry.Classes.CURRENT_USER, app, "Theme", "dark")
            Assert.Equal("dark", Registry.GetSetting(Registry.Classes.CURRENT_USER, app, "Theme"))
            Dim reg As New Registry(Registry.Classes.HKEY_CURRENT_USER, app)
            reg("SplitW") = "320"
            Assert.Equal("320", reg("SplitW"))
            ' A value never saved reads as "".
            Assert.Equal("", reg("NeverSaved"))

            ' Without an application name the process name keys the settings.
            Registry.SaveSetting(Registry.Classes.CURRENT_USER, app & "Width", "640")
            ' Without an application name the value is stored under the process name, and
            ' GetSettingNum parses "640".
            Assert.Equal(640L, Registry.GetSettingNum(Registry.Classes.CURRENT_USER, app & "Width"))
            Registry.SaveSetting(Registry.Classes.CURRENT_USER, app & "Width", "wide")
            ' Text that is not a number reads as 0.
            Assert.Equal(0L, Registry.GetSettingNum(Registry.Classes.CURRENT_USER, app & "Width"))
        Finally
            Dim settings As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\ValteTor\Settings", True)
            ' DeleteSubKeyTree with False does not throw when the subkey is missing.
            settings.DeleteSubKeyTree(app, False)
            ' Removes the value stored under the process-name key; False again tolerates its
            ' absence.
            settings.OpenSubKey(Process.GetCurrentProcess.ProcessName, True).DeleteValue(app & "Width", False)
        End Try
    End Sub

    <Fact>
    Public Sub GetSetting_OfAnApplicationWithNoSettingsReadsEmptyAndWritesNothing()
        Dim app As String = "IxsaLixTests_" & Guid.NewGuid.ToString("N")
        Dim settingsKey As String = "Software\ValteTor\Settings\" & app
        Try
            Assert.Equal("", Registry.GetSetting(Registry.Classes.CURRENT_USER, app, "Theme"))
            ' A read needs no write access, so it leaves no key behind.
            Assert.Null(Microsoft.Win32.Registry.CurrentUser.OpenSubKey(settingsKey))
        Finally
            Dim settings As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\ValteTor\Settings", True)
            ' The settings key may not exist when nothing was ever written, hence the check for
            ' Nothing.
            If settings IsNot Nothing Then settings.DeleteSubKeyTree(app, False)
        End Try
    End Sub

End Class
