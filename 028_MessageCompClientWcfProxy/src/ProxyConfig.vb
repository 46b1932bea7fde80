Imports System.Net

Namespace Global.MessageCompClient

    ''' <summary>
    ''' A proxy setting (address, port, user, password) as the options show and save it. Default is
    ''' the one in the message client's config.ini ([Client] ProxyName, ProxyPort, username and
    ''' password, the last two MellaLor-encrypted), read through WcfClient.ProxyManager.
    ''' SetGlobalProxy makes a proxy the one that the clients and WCF use.
    ''' </summary>
    Public Class ProxyConfig

        Public Property Adress As String = ""
        Public Property Port As Integer = 0
        Public Property UserName As String = ""
        Public Property Password As String = ""
        Public Property UseProxy As Boolean = False

        Public Shared ReadOnly Property [Default]() As ProxyConfig
            Get
                Dim config As New ProxyConfig
                Dim pm As New WcfClient.ProxyManager
                pm.GetProxyFromConfig(config.Adress, config.Port, config.UserName, config.Password)
                config.UseProxy = (config.Adress <> "")
                Return config
            End Get
        End Property

        ''' <summary>
        ''' The proxy at Adress:Port, with UserName and Password or else the default credentials;
        ''' Nothing (a direct connection) when UseProxy is off.
        ''' </summary>
        Public Function GetProxy() As IWebProxy
            If Not UseProxy Then Return Nothing
            Dim proxy As New WebProxy(Adress, Port)
            If UserName = "" Then
                proxy.Credentials = CredentialCache.DefaultCredentials
            Else
                proxy.Credentials = New NetworkCredential(UserName, Password)
            End If
            Return proxy
        End Function

        ''' <summary>
        ''' True when url can be read through proxy within config.ini's TestConTimeout. A proxy that
        ''' asks for credentials (HTTP 407) throws, so that the callers can ask for them.
        ''' </summary>
        Public Shared Function TestProxy(ByVal url As String, ByVal proxy As IWebProxy) As Boolean
            Dim tool As New MsgCompClient.Tools
            Dim iniDef As New MsgCompClient.IniDefaultValues
            Dim ret As String = ""
            Dim tmeout As Integer = CInt(tool.GetIniVal("config.ini", "Client", "TestConTimeout", iniDef.GetTestConTimeout, tool.GetConfigPath))

            If New WcfClient.WebCall().DownloadStringData(url, proxy, tmeout, ret) Then Return True
            If ret.Contains("407") Then Throw New WebException(ret)
            Return False
        End Function

        Public Shared Sub SetGlobalProxy(ByVal proxy As IWebProxy)
            WcfClient.ProxyManager.proxy = proxy
            WcfClient.ProxyManager.proxyIsSet = True
            WebRequest.DefaultWebProxy = proxy
        End Sub

        Public Shared Sub SetGlobalProxy(ByVal config As ProxyConfig)
            SetGlobalProxy(config.GetProxy())
        End Sub

    End Class

End Namespace
