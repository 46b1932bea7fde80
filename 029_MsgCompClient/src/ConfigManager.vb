' Carries the user's client settings over into a newer config.ini. A copy of the last config seen
' is kept as configSve.ini under the per-user application data folder. Check4ConfigChanges creates
' config.ini if it is absent. When a copy exists and config.ini has a higher Portable version, it
' copies eleven Client values from the copy into config.ini. It then overwrites the copy with the
' current config.ini, so the next run compares against this one.
Imports System.IO
Imports System.Windows.Forms

Public Class ConfigManager
    Private tool As Tools
    Private pathConfig As String
    Private pathConfigBackup As String

    Public Sub New()
        tool = New Tools()
        pathConfig = tool.GetConfigPath()
        pathConfigBackup = GetConfigBackupPath()
    End Sub

    ''' <summary>
    ''' Creates the MsgComp folder on demand so the later File.Copy has a target directory; only the
    ''' folder is created here, never the file.
    ''' </summary>
    Private Function GetConfigBackupPath() As String
        Dim backupConfigFile As String = Windows.Forms.Application.UserAppDataPath & "\MsgComp"
        If Not IO.Directory.Exists(backupConfigFile) Then
            IO.Directory.CreateDirectory(backupConfigFile)
        End If
        Return backupConfigFile & "\configSve.ini"
    End Function

    Public Sub Check4ConfigChanges()
        If Not IO.File.Exists(pathConfig) Then
            tool.CreateIniFile(pathConfig)
        End If

        ' With no copy yet, as on a first run, nothing is carried over; the copy made below
        ' becomes the baseline.
        If IO.File.Exists(pathConfigBackup) Then
            If IsNewConfig() Then
                ApplyChangedConfigValues(pathConfig, pathConfigBackup)
            End If
        End If

        ' Runs on every call, after any merge, so the copy matches the merged config.ini; True
        ' lets it overwrite an existing copy.
        IO.File.Copy(pathConfig, pathConfigBackup, True)
    End Sub

    ''' <summary>
    ''' Versions are compared as integers after removing the dots, so 1.2.3 becomes 123 and 1.3
    ''' becomes 13, which makes 1.2.3 count as newer. Equal versions return False. A missing key
    ''' reads as 0.
    ''' </summary>
    Private Function IsNewConfig() As Boolean
        ' Text that is not numeric after the dots are removed makes Convert.ToInt32 throw a
        ' FormatException.
        Dim configVer = Convert.ToInt32(tool.GetIniVal("config.ini", "Portable", "version", "0", pathConfig).Replace(".", "").Trim())
        Dim configSveVer = Convert.ToInt32(tool.GetIniVal("configSve.ini", "Portable", "version", "0", pathConfigBackup).Replace(".", "").Trim())

        If (configVer > configSveVer) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Reads every old value first, falling back to IniDefaultValues or literal defaults for absent
    ''' keys, then writes them all into config.ini. These eleven keys keep the old values, while all
    ''' other keys take the new file's values.
    ''' </summary>
    Private Sub ApplyChangedConfigValues(ByVal pathConfig As String, ByVal pathConfigBackup As String)
        Dim iniVals As IniDefaultValues = New IniDefaultValues()
        ' An upper bound of 10 gives eleven slots, indexes 0 to 10, one for each carried-over key.
        Dim changedVals(10) As String

        'sich ALTE konfig ansehen
        changedVals(0) = tool.GetIniVal("configSve.ini", "Client", "resetConnection", iniVals.GetResetConnection(), pathConfigBackup)
        changedVals(1) = tool.GetIniVal("configSve.ini", "Client", "resetConnectionSek", iniVals.GetResetConnectionTime(), pathConfigBackup)
        changedVals(2) = tool.GetIniVal("configSve.ini", "Client", "log", "n", pathConfigBackup)
        changedVals(3) = tool.GetIniVal("configSve.ini", "Client", "ProxyName", "", pathConfigBackup)
        changedVals(4) = tool.GetIniVal("configSve.ini", "Client", "ProxyPort", "", pathConfigBackup)
        changedVals(5) = tool.GetIniVal("configSve.ini", "Client", "username", "", pathConfigBackup)
        changedVals(6) = tool.GetIniVal("configSve.ini", "Client", "password", "", pathConfigBackup)
        changedVals(7) = tool.GetIniVal("configSve.ini", "Client", "forceUsingRemoting", "n", pathConfigBackup)
        changedVals(8) = tool.GetIniVal("configSve.ini", "Client", "TestConTimeout", "60", pathConfigBackup)
        changedVals(9) = tool.GetIniVal("configSve.ini", "Client", "useLocalSvrObjHatl", "n", pathConfigBackup)
        changedVals(10) = tool.GetIniVal("configSve.ini", "Client", "LocalSvrObjHatlTimeout", "60", pathConfigBackup)
        'neue konfiguration berschreiben
        tool.SetIniVal("config.ini", "Client", "resetConnection", changedVals(0), pathConfig)
        ' Each index of changedVals pairs with the same key in both the read block and the write
        ' block.
        tool.SetIniVal("config.ini", "Client", "resetConnectionSek", changedVals(1), pathConfig)
        tool.SetIniVal("config.ini", "Client", "log", changedVals(2), pathConfig)
        tool.SetIniVal("config.ini", "Client", "ProxyName", changedVals(3), pathConfig)
        tool.SetIniVal("config.ini", "Client", "ProxyPort", changedVals(4), pathConfig)
        tool.SetIniVal("config.ini", "Client", "username", changedVals(5), pathConfig)
        tool.SetIniVal("config.ini", "Client", "password", changedVals(6), pathConfig)
        tool.SetIniVal("config.ini", "Client", "forceUsingRemoting", changedVals(7), pathConfig)
        tool.SetIniVal("config.ini", "Client", "TestConTimeout", changedVals(8), pathConfig)
        tool.SetIniVal("config.ini", "Client", "useLocalSvrObjHatl", changedVals(9), pathConfig)
        tool.SetIniVal("config.ini", "Client", "LocalSvrObjHatlTimeout", changedVals(10), pathConfig)
    End Sub
End Class
