Imports System.ServiceModel
Imports MsgCompWCFSvc

''' <summary>
''' Distinct negative codes, kept apart from valid non-negative results.
''' </summary>
Public Enum CNNERR As Integer
    ' len should not be greater than 8 because of remoted interface
    USER_CANCEL = -10000001 ' cannot connect due to user cancel 
    REMOBJ_NOT_SET = -10000002 ' cannot connect due to error
    UNKNOWN = -10000003 ' unknown error occured
    WCFOBJ_NOT_SET = -10000004 ' cannot send msg because remobj not set
End Enum

Public Class WcfManager

    ''' <summary>
    ''' Shared, so every WcfManager instance reuses the same cached channels until a forced refresh
    ''' replaces the external one.
    ''' </summary>
    Private Shared proxy As Itf
    Private Shared proxyIntern As Itf

    ' returns null if an error happens
    Public Function GetProxyObj(Optional ByVal forceNewProxyObj As Boolean = False, Optional ByVal getInternProxyObj As Boolean = False) As Object
        SyncLock Me
            Try

                Dim pm As ProxyManager
                Dim doIniProxy As Boolean
                ' The intern channel is created once and then returned as is; forceNewProxyObj and
                ' ProxyManager play no part on this path.
                If getInternProxyObj Then
                    If proxyIntern Is Nothing Then
                        Log.SvrLog.Wrte("getting intern wcf object!", False)
                        proxyIntern = GetNewProxyObj(True)
                        Return proxyIntern
                    Else
                        Return proxyIntern
                    End If
                End If

                ' get proxyObj
                pm = New ProxyManager

                ' doIniProxy is True when a refresh is forced or nothing is cached yet; it is
                ' passed to SetProxy.
                If forceNewProxyObj Then
                    doIniProxy = True
                Else
                    doIniProxy = False
                End If
                If proxy Is Nothing Then
                    doIniProxy = True
                End If
                ' If SetProxy fails, Nothing is returned and the cached channel stays unchanged.
                If Not pm.SetProxy(doIniProxy) Then
                    Return Nothing
                End If
                If forceNewProxyObj Then
                    ' CreateChannel channels also implement ICommunicationObject, so this cast
                    ' normally succeeds. Close errors are ignored, because the old channel is
                    ' discarded either way.
                    Dim oldChannel As ICommunicationObject = TryCast(proxy, ICommunicationObject)
                    If oldChannel IsNot Nothing Then
                        Try
                            oldChannel.BeginClose(Nothing, Nothing)
                        Catch ex As Exception
                        End Try
                    End If
                    ' Clearing the field makes the next check build a fresh channel.
                    proxy = Nothing
                End If
                If proxy Is Nothing Then
                    ' getInternProxyObj is always False here, because the True case returned
                    ' earlier, so this targets the external server.
                    proxy = GetNewProxyObj(getInternProxyObj)
                    Return proxy
                Else
                    Return proxy
                End If

            Catch ex As Exception
                ' Any failure is logged and yields Nothing. If creation failed, proxy holds
                ' Nothing, so the next call retries.
                Log.SvrLog.Wrte("unable to get wcf object: " & ex.Message, False)
                Return Nothing
            End Try
        End SyncLock
    End Function

    Private Function GetNewProxyObj(intern As Boolean) As Object

        Dim hostname As String
        Dim iniDef As New IniDefaultValues
        Try
            Log.SvrLog.Wrte("-- using WCF --", False)
            If intern Then
                Log.SvrLog.Wrte("-- using intern Server --", False)
                ' The intern server has an empty host default and falls back to port 443, but the
                ' URI is still plain http.
                hostname = GetSvrUri("HostnameIntern", "PortIntern", "", 443, intern)
            Else
                hostname = GetSvrUri("Hostname", "WcfPort", iniDef.GetWCFSvrAdr, iniDef.GetWCFPortNmbr, intern)
            End If
            Log.SvrLog.Wrte("connecting to: " & hostname, False)
            ' May return Nothing, because CreateProxyObject swallows its own errors.
            Return CreateProxyObject(hostname)
        Catch ex As Exception
            Log.SvrLog.Wrte("unable to get ProxyObject (wcf): " & ex.Message, False)
            Return Nothing
        End Try
    End Function

    ' returns null if an error happens
    Public Function CreateProxyObject(ByVal endPointAdrS As String) As Object

        Try

            Dim wsHTTPBndg As WSHttpBinding
            wsHTTPBndg = New WSHttpBinding
            wsHTTPBndg.TransactionFlow = False
            wsHTTPBndg.Security.Transport.ClientCredentialType = HttpClientCredentialType.Windows
            ' With SecurityMode.None, the Windows transport credential setting above has no
            ' effect.
            wsHTTPBndg.Security.Mode = SecurityMode.None
            ' Both limits are raised to the maximum so large string payloads are not rejected by
            ' default quotas.
            wsHTTPBndg.ReaderQuotas.MaxStringContentLength = Integer.MaxValue
            wsHTTPBndg.MaxReceivedMessageSize = 2147483647

            ' all increase time out
            wsHTTPBndg.OpenTimeout = TimeSpan.MaxValue
            ' Opening and receiving never time out, while a send is abandoned after five minutes.
            wsHTTPBndg.ReceiveTimeout = TimeSpan.MaxValue
            wsHTTPBndg.SendTimeout = TimeSpan.FromMinutes(5)

            Dim endpointAdr As EndpointAddress
            endpointAdr = New EndpointAddress(endPointAdrS)

            Return ChannelFactory(Of Itf).CreateChannel(wsHTTPBndg, endpointAdr)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Private Function GetSvrUri(keyWordSvrAdr As String, keyWordPort As String, defValAdr As String,
                               defValPort As String, intern As Boolean) As String

        Dim svrAdr As String
        Dim port As Integer
        svrAdr = ""
        port = 0
        Dim tools As New Tools
        Dim confPath As String = tools.GetConfigPath()
        svrAdr = tools.GetIniVal("config.ini", "Client", keyWordSvrAdr, defValAdr, confPath)
        port = CInt(tools.GetIniVal("config.ini", "Client", keyWordPort, defValPort, confPath))
        Return "http://" & svrAdr & ":" & CStr(port) & "/MsgCompWCFSvc"
    End Function

End Class
