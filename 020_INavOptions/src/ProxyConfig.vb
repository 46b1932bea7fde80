Imports Microsoft.VisualBasic.FileIO
Imports MessageCompClient
Imports IxsaLix
Imports MellaLor
Imports LicenceInfo

Public Class ProxyConfig

    ''' <summary>
    ''' Loads the config file, sets the proxy host, port and credentials in the Client section, and
    ''' saves it; throws when the file cannot be loaded. User name and password are written
    ''' encrypted with MellaLor.Itf, matching the Decrypt calls in GetProxyOptions.
    ''' </summary>
    Public Shared Sub SaveProxyConfig(proxyoptions As MessageCompClient.ProxyConfig)
        Dim configFile As String
        ' Portable installs keep config.ini next to the executable; other installs ask the options
        ' COM interface for the data folder.
        If LicenceInfo.LicenceInfo.IsPortable Then
            configFile = Application.StartupPath + "\config.ini"
        Else
            configFile = GetInavDataPath()
        End If
        Dim conf = New IniFile()
        If Not conf.TryLoad(configFile) Then
            Throw New Exception("could not read " & configFile)
        End If
        conf.ValStr("Client", "ProxyName") = proxyoptions.Adress
        conf.ValStr("Client", "ProxyPort") = proxyoptions.Port.ToString()
        Dim ef As New MellaLor.Itf()
        conf.ValStr("Client", "username") = ef.Encrypt(proxyoptions.UserName)
        conf.ValStr("Client", "password") = ef.Encrypt(proxyoptions.Password)

        conf.Save()
    End Sub

    Public Shared Function GetProxyOptions(Optional ByRef hostname As String = "", Optional ByRef port As Integer = 0) As MessageCompClient.ProxyConfig
        Dim configFile As String
        If LicenceInfo.LicenceInfo.IsPortable Then
            configFile = Application.StartupPath + "\config.ini"
        Else
            configFile = GetInavDataPath()
        End If
        Dim conf = New IniFile()
        If Not conf.TryLoad(configFile) Then
            Throw New Exception("could not read " & configFile)
        End If

        Dim ef As New MellaLor.Itf()
        Dim retVal As New MessageCompClient.ProxyConfig()
        retVal.Adress = conf.GetValue("Client", "ProxyName", "")
        retVal.Port = CInt(conf.ValInt64("Client", "ProxyPort"))
        retVal.UserName = ef.Decrypt(conf.GetValue("Client", "username", ""))
        retVal.Password = ef.Decrypt(conf.GetValue("Client", "password", ""))
        ' Proxy use is switched on only by a non-empty host name; port and credentials are read
        ' either way.
        retVal.UseProxy = (Not String.IsNullOrEmpty(retVal.Adress))

        ' Host name and port are returned through the optional ByRef arguments, with port
        ' defaulting to 443 when WcfPort is absent; Integer.Parse throws on a non-numeric value.
        hostname = conf.GetValue("Client", "Hostname", "www.messageserver.example")
        port = Integer.Parse(conf.GetValue("Client", "WcfPort", "443"))

        Return retVal
    End Function

    ''' <summary>
    ''' The late-bound COM call fills inavPath; any error returns an empty string instead of
    ''' throwing.
    ''' </summary>
    Private Shared Function GetInavDataPath() As String
        Try
            Dim inavPath As String = ""
            Dim inavObj = CreateObject("iNavOptions.Interface")
            inavObj.GetDataPath(inavPath)
            Return inavPath + "\MsgComp\config.ini"
        Catch ex As Exception
            Return ""
        End Try
    End Function

End Class
