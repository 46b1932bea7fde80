' Stands in for the central message server (the maker's, absent): hosts CentralService at the
' address the client's config.ini names ([Client] Hostname, WcfPort and Port): over WCF at
' http://Hostname:WcfPort/MsgCompWCFSvc with the client's binding (WSHttpBinding without security)
' and over .NET Remoting at http://Hostname:Port/MsgCompServer. The maker's status file, which the
' client fetches through the proxy that the same section names (ProxyName, ProxyPort), is answered
' by a StatusProxy there. The image server's address, a network option of the maker's server, is
' the setting PatDownloadURL of the section [NetworkOptions]; the documents file that the data
' requests are answered from, its setting DocumentsFile (a path relative to the config.ini); the
' user names that are super admins, its setting SuperAdmins (a comma list, none when empty).
Imports System.ServiceModel
Imports System.Runtime.Remoting
Imports System.Runtime.Remoting.Channels

Public Class Server

    Private meHost As ServiceHost
    Private meChannel As Http.HttpChannel
    Private meRemObj As RemotingService
    Private meProxy As StatusProxy
    Private meAddress As String

    Public ReadOnly Property Address() As String
        Get
            Return meAddress
        End Get
    End Property

    Public ReadOnly Property ProxyAddress() As String
        Get
            If meProxy Is Nothing Then Return ""
            Return meProxy.Address
        End Get
    End Property

    Public Shared Function Start(ByVal hostname As String, ByVal wcfPort As Integer, ByVal remotingPort As Integer, Optional ByVal proxyName As String = "", Optional ByVal proxyPort As Integer = 0, Optional ByVal patDownloadURL As String = "", Optional ByVal documentsFile As String = "", Optional ByVal superAdmins As String = "") As Server
        Dim svr As New Server()
        Dim service As New CentralService()
        service.Procedures.PatDownloadURL = patDownloadURL
        For Each name As String In superAdmins.Split(","c).Where(Function(n) n.Trim.Length > 0)
            service.Procedures.SuperAdmins.Add(Procedures.UserId(name))
        Next
        If documentsFile <> "" Then service.Procedures.Documents = New IxsaLix.Data.XML.Manager(IO.File.ReadAllText(documentsFile))
        svr.meAddress = "http://" & hostname & ":" & wcfPort.ToString & "/MsgCompWCFSvc"
        svr.meHost = New ServiceHost(service, New Uri(svr.meAddress))
        svr.meHost.AddServiceEndpoint(GetType(ISecureSyncService), CreateBinding(), "")
        svr.meHost.Open()

        If remotingPort > 0 Then
            Dim props As New Hashtable()
            props("name") = "CentralServer" & remotingPort.ToString
            props("port") = remotingPort
            props("bindTo") = hostname
            svr.meChannel = New Http.HttpChannel(props, Nothing, Nothing)
            ChannelServices.RegisterChannel(svr.meChannel, False)
            svr.meRemObj = New RemotingService(service)
            RemotingServices.Marshal(svr.meRemObj, "MsgCompServer")
        End If
        If proxyName.Trim.Length > 0 AndAlso proxyPort > 0 Then svr.meProxy = StatusProxy.Start(proxyName, proxyPort)
        Return svr
    End Function

    ''' <summary>
    ''' Hostname, WcfPort, Port, ProxyName and ProxyPort from the [Client] section of a config.ini,
    ''' PatDownloadURL, DocumentsFile and SuperAdmins from its [NetworkOptions].
    ''' </summary>
    Public Shared Function Start(ByVal configIni As String) As Server
        Dim iniFile As IxsaLix.IniFile = IxsaLix.IniFile.Open(configIni)
        Dim ini As IxsaLix.IniSection = iniFile.CreateSection("Client")
        Return Start(ini.ValStr("Hostname"), CInt(IniNumber(ini, "WcfPort")), CInt(IniNumber(ini, "Port")), ini.ValStr("ProxyName"), CInt(IniNumber(ini, "ProxyPort")), iniFile.CreateSection("NetworkOptions").ValStr("PatDownloadURL"), DocumentsPath(configIni, iniFile.CreateSection("NetworkOptions").ValStr("DocumentsFile")), iniFile.CreateSection("NetworkOptions").ValStr("SuperAdmins"))
    End Function

    Private Shared Function DocumentsPath(ByVal configIni As String, ByVal documentsFile As String) As String
        If documentsFile.Trim.Length = 0 Then Return ""
        Return IO.Path.Combine(IO.Path.GetDirectoryName(IO.Path.GetFullPath(configIni)), documentsFile)
    End Function

    Private Shared Function IniNumber(ByVal ini As IxsaLix.IniSection, ByVal keyword As String) As String
        Dim val As String = ini.ValStr(keyword)
        Dim numVal As IxsaLix.IniValueLong = Nothing
        If ini.TryGetValObj(keyword, numVal) Then val = numVal.Value.ToString
        If val.Trim.Length = 0 Then val = "0"
        Return val
    End Function

    Private Shared Function CreateBinding() As WSHttpBinding
        Dim binding As New WSHttpBinding()
        binding.TransactionFlow = False
        binding.Security.Mode = SecurityMode.None
        binding.ReaderQuotas.MaxStringContentLength = Integer.MaxValue
        binding.MaxReceivedMessageSize = 2147483647
        Return binding
    End Function

    Public Sub [Stop]()
        meHost.Close()
        If meChannel IsNot Nothing Then
            RemotingServices.Disconnect(meRemObj)
            meChannel.StopListening(Nothing)
            ChannelServices.UnregisterChannel(meChannel)
        End If
        If meProxy IsNot Nothing Then meProxy.Stop()
    End Sub

End Class
