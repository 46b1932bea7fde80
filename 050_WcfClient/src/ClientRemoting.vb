Imports System.Runtime.Remoting
Imports System.Runtime.Remoting.Channels.Http
Imports MsgCompRemObj

<System.Runtime.InteropServices.ComVisible(False)> _
Public Class ClientRemoting

    ''' <summary>
    ''' The channel and the two cached proxies (one for Hostname/Port, one for
    ''' HostnameIntern/PortIntern) are shared by every instance.
    ''' </summary>
    Public Shared chnl As System.Runtime.Remoting.Channels.Http.HttpClientChannel
    Public Shared remObj As MsgCompRemObj.Itf
    Public Shared remObjIntern As MsgCompRemObj.Itf

    ''' <summary>
    ''' Returns the cached proxy unless getNewRemObj is set. Otherwise it sets the proxy, registers
    ''' the channel and builds a fresh proxy, which it caches. SyncLock Me serialises calls on this
    ''' instance only.
    ''' </summary>
    Public Function GetRemObj(Optional ByVal getNewRemObj As Boolean = False, Optional ByVal getInternRemObj As Boolean = False) As MsgCompRemObj.Itf
        SyncLock Me
            Dim iniDef As New IniDefaultValues
            Dim proxM As ProxyManager

            Dim remObj As MsgCompRemObj.Itf
            Dim createNewRemObj As Boolean
            Dim svrUri As String

            If getNewRemObj Then
                createNewRemObj = True
            Else
                createNewRemObj = False
            End If

            ' The internal address has empty defaults, so a missing PortIntern makes CInt("")
            ' throw. That error is logged and Nothing is returned.
            If getInternRemObj Then
                remObj = remObjIntern
                Try
                    svrUri = GetSvrUri("HostnameIntern", "PortIntern", "", "")
                Catch exc As Exception
                    Log.SvrLog.Wrte("unable to read server address: " & exc.Message)
                    Return Nothing
                End Try
            Else
                remObj = ClientRemoting.remObj
                ' No Try surrounds this line, so a config error here propagates to the caller.
                svrUri = GetSvrUri("Hostname", "Port", iniDef.GetSvrAdr, iniDef.GetPortNmbr)
            End If

            If getNewRemObj Then remObj = Nothing

            If remObj Is Nothing Then
                createNewRemObj = True
            Else
                Return remObj
            End If

            Log.SvrLog.Wrte("-- using .Net Remoting --")
            proxM = New ProxyManager
            Log.SvrLog.Init()
            ' createNewRemObj is always True at this point, and the connection is abandoned if
            ' SetProxy fails.
            If Not proxM.SetProxy(createNewRemObj) Then
                Return Nothing
            End If
            Log.SvrLog.Wrte("connecting to: " & svrUri)
            Call RegisterChannel()
            Try
                Log.SvrLog.Wrte("getting remote object...")
                ' Activator.GetObject only builds a proxy without contacting the server, so
                ' network errors surface on the first remote call instead.
                remObj = DirectCast( _
    Activator.GetObject(GetType(MsgCompRemObj.Itf), svrUri), _
    MsgCompRemObj.Itf)
                Log.SvrLog.Wrte("ready!")
                If remObj Is Nothing Then
                    MsgBox("connection failed! unable to get remote object: " & svrUri)
                End If
                ' The result is cached even when it is Nothing.
                If getInternRemObj Then
                    ClientRemoting.remObjIntern = remObj
                Else
                    ClientRemoting.remObj = remObj
                End If
                Return remObj
            Catch exc As Exception
                Log.SvrLog.Wrte("unable to get remote object: " & exc.Message)
                MsgBox("unable to get remote object: " & exc.Message)
                Return Nothing
            End Try
        End SyncLock
    End Function

    Private Function GetSvrUri(ByVal keyWordSvrAdr As String, ByVal keyWordPort As String, ByVal defValAdr As String, ByVal defValPort As String) As String
        Dim cnfPath As String
        Dim svrPort As Integer
        Dim svrAdr As String = ""
        svrPort = 0
        Dim tool As New Tools
        cnfPath = tool.GetConfigPath
        svrAdr = tool.GetIniVal("config.ini", "Client", keyWordSvrAdr, defValAdr, cnfPath)
        svrPort = CInt(tool.GetIniVal("config.ini", "Client", keyWordPort, defValPort, cnfPath))
        Return "http://" & svrAdr & ":" & svrPort & "/MsgCompServer"
    End Function

    ''' <summary>
    ''' The first call creates the channel. Later calls unregister it and register it again only if
    ''' no channels remain. Every exception is only logged, and one thrown by UnregisterChannel also
    ''' skips the re-registration.
    ''' </summary>
    Private Sub RegisterChannel()
        Try
            Log.SvrLog.Wrte("register channel...")

            If chnl Is Nothing Then
                chnl = New System.Runtime.Remoting.Channels.Http.HttpClientChannel
            Else
                System.Runtime.Remoting.Channels.ChannelServices.UnregisterChannel(chnl)
            End If
            If System.Runtime.Remoting.Channels.ChannelServices.RegisteredChannels.Length = 0 Then
                System.Runtime.Remoting.Channels.ChannelServices.RegisterChannel( _
                    chnl, False)
            End If
        Catch exc As Exception
            Log.SvrLog.Wrte("RegisterChannel failed: " & exc.Message)
        End Try
    End Sub

End Class
