Imports System.Net
Imports System.Net.Sockets
Imports System.IO

<System.Runtime.InteropServices.ComVisible(False)> _
Public Class ProxyManager

    ''' <summary>
    ''' These fields are shared across all instances. Once proxyIsSet is True, SetProxy skips all
    ''' configuration until it is called with setNew, even if the reachability check failed.
    ''' </summary>
    Public Shared proxyIsSet As Boolean
    Public Shared proxy As IWebProxy
    ''' <summary>
    ''' Holds the proxy user name and password for the process. SetProxy turns Nothing into empty
    ''' strings, and CheckTxtFile clears them to force a new prompt.
    ''' </summary>
    Public Shared proxyUsrNme As String
    Public Shared proxyPwd As String


    ''' <summary>
    ''' Configures the proxy once and returns whether the status check succeeded; later calls return
    ''' True without checking. Proxy values from config win. Otherwise the existing or system
    ''' default proxy is used with default or stored credentials.
    ''' </summary>
    Public Function SetProxy(Optional ByVal setNew As Boolean = False) As Boolean
        SyncLock (Me)
            Dim proxyName As String = ""
            Dim proxyPort As Integer = 0
            If proxyUsrNme Is Nothing Then proxyUsrNme = ""
            If proxyPwd Is Nothing Then proxyPwd = ""
            If setNew Then proxyIsSet = False
            If Not proxyIsSet Then
                ' Turns off the Expect: 100-continue handshake, so later request bodies are sent
                ' without waiting for an interim reply.
                Net.ServicePointManager.Expect100Continue = False
                ' The shared user name and password are passed ByRef. Config credentials therefore
                ' replace them only when no user name is stored yet.
                If GetProxyFromConfig(proxyName, proxyPort, proxyUsrNme, proxyPwd) Then
                    Log.SvrLog.Wrte("Proxy-Information found", False)
                    Log.SvrLog.Wrte("proxy Name: " + proxyName, False)
                    Log.SvrLog.Wrte("proxy Port: " + CStr(proxyPort), False)
                    Log.SvrLog.Wrte("proxy username: " + proxyUsrNme, False)
                    Log.SvrLog.Wrte("proxy password: " + If(proxyPwd = "", "", "********"), False)
                    proxy = New WebProxy(proxyName, proxyPort)
                    ' With no user name from config or from earlier entry, the process's default
                    ' credentials are used.
                    If proxyUsrNme = "" Then
                        proxy.Credentials = GetDefaultNetwrkCredentials()
                    Else
                        Dim nc As New NetworkCredential(proxyUsrNme, proxyPwd)
                        proxy.Credentials = nc
                    End If
                    ' Making it the default proxy lets requests that set no proxy of their own use
                    ' it.
                    Net.WebRequest.DefaultWebProxy = proxy
                Else
                    Log.SvrLog.Wrte("No Proxy-Information found; set default proxy", False)
                    ' An existing default proxy is kept; the system proxy is asked for only when
                    ' none is set.
                    If Net.WebRequest.DefaultWebProxy Is Nothing Then Net.WebRequest.DefaultWebProxy = Net.WebRequest.GetSystemWebProxy()
                    Dim networkCred As System.Net.NetworkCredential
                    networkCred = GetDefaultNetwrkCredentials()
                    ' Stored credentials are used only when both stored values are non-empty and
                    ' the default credentials carry neither a user name nor a password. For
                    ' example, a stored user with an empty password keeps the default credentials.
                    If proxyUsrNme <> "" And proxyPwd <> "" And networkCred.UserName = "" And networkCred.Password = "" Then
                        networkCred = New System.Net.NetworkCredential(proxyUsrNme, proxyPwd)
                        Net.WebRequest.DefaultWebProxy.Credentials = networkCred
                    Else
                        Net.WebRequest.DefaultWebProxy.Credentials = networkCred
                    End If
                    proxy = Net.WebRequest.DefaultWebProxy
                End If
                ' The proxy is marked as set before validation, so a failed check is not repeated
                ' on the next call unless setNew is passed.
                proxyIsSet = True
                ' IsValidProxy may show a message box, so the lock stays held while the user
                ' answers.
                Return IsValidProxy(proxy)
            End If
            Return True
        End SyncLock
    End Function

    ''' <summary>
    ''' Tries the process credentials first and takes the network credentials when those carry no
    ''' user name. An exception during the check leaves the first value in place.
    ''' </summary>
    Private Function GetDefaultNetwrkCredentials() As System.Net.NetworkCredential
        Dim networkCred As System.Net.NetworkCredential = CredentialCache.DefaultCredentials
        Try
            If networkCred.UserName = "" Then networkCred = CredentialCache.DefaultNetworkCredentials
        Catch ex As Exception
        End Try
        Return networkCred
    End Function

    ''' <summary>
    ''' The proxy counts as valid when either status file can be read through it. Otherwise the user
    ''' decides whether to go on, and Yes counts as valid.
    ''' </summary>
    Private Function IsValidProxy(ByVal proxy As IWebProxy) As Boolean
        If proxy Is Nothing Then Return False
        If Not CheckTxtFile("http://www.status-one.example/download/inav/downMsg.txt", proxy) AndAlso Not CheckTxtFile("http://www.status-two.example/download/inav/downMsg.txt", proxy) Then
            Dim res As MsgBoxResult = MsgBox("unable to reach:" & Environment.NewLine & "http://www.status-one.example/download/inav/downMsg.txt" & Environment.NewLine & "http://www.status-two.example/download/inav/downMsg.txt" & Environment.NewLine & "continue anyway?", MsgBoxStyle.YesNo)
            If res = MsgBoxResult.Yes Then Return True
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Counts proxy authentication retries. It is only ever increased, so one instance makes at
    ''' most three such retries in total.
    ''' </summary>
    Private timeoutCnt As Integer
    ''' <summary>
    ''' Downloads a status file through the proxy. A reply of exactly "msg:" after trimming means
    ''' reachable. An IP address also means reachable and may switch the configured server host. Any
    ''' other text is shown to the user and counts as failure.
    ''' </summary>
    Private Function CheckTxtFile(ByVal webAdr As String, ByVal proxy As IWebProxy) As Boolean
        Dim webCll As New WebCall
        Dim result As String = ""
        If webCll.DownloadStringData(webAdr, proxy, GetTimeout(), result) Then
            If result.Trim = "msg:" Then : Return True
            Else
                Dim iniTools As New Tools
                If iniTools.IsIpAdr(result) Then
                    ' The user is asked only when the address differs from the Hostname stored
                    ' under Client in config.ini.
                    If iniTools.GetIniVal("config.ini", "Client", "Hostname", "", iniTools.GetConfigPath) <> result Then
                        If MsgBox("switch server address to:  " & result & " ?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                            iniTools.SetIniVal("config.ini", "Client", "Hostname", result, iniTools.GetConfigPath)
                            MsgBox("server address switched to:  " & result)
                        End If
                    End If
                    Return True
                Else : MsgBox(result) : Return False
                End If
            End If
        Else
            ' A failed download returns its error text in result, so "(407)" there marks a proxy
            ' authentication demand. The first retry reuses the stored credentials; later retries
            ' clear them so SetNewNetwrkCredentials prompts the user. Counts 0, 1 and 2 allow
            ' three retries, and the next failure returns False.
            If result.Contains("(407)") And timeoutCnt < 3 Then
                If timeoutCnt > 0 Then proxyUsrNme = "" : proxyPwd = ""
                timeoutCnt += 1
                SetNewNetwrkCredentials()
                ' Retries with the same proxy object, whose credentials SetNewNetwrkCredentials
                ' has just replaced.
                Return CheckTxtFile(webAdr, proxy)
            End If
        End If
        Return False
    End Function


    ''' <summary>
    ''' Fills the ByRef arguments from config and returns True once a proxy name is found. The first
    ''' read is skipped for portable licences. The second read uses whatever path GetConfigPath
    ''' returns at that point. Any exception yields False.
    ''' </summary>
    Public Function GetProxyFromConfig(ByRef proxyNme As String, ByRef proxyPort As Integer, ByRef proxyUsr As String, ByRef proxyPw As String) As Boolean
        Dim iniTools As New Tools
        Dim path As String = iniTools.GetConfigPath
        Try
            If Not LicenceInfo.LicenceInfo.IsPortable Then GetProxyInfoFromConfig(path, proxyNme, proxyPort, proxyUsr, proxyPw)
            If proxyNme <> "" Then Return True
            path = iniTools.GetConfigPath
            GetProxyInfoFromConfig(path, proxyNme, proxyPort, proxyUsr, proxyPw)
            If proxyNme <> "" Then Return True
            Return False
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Reads the proxy name and port from the Client section. The stored user name and password are
    ''' decrypted and handed out only when the shared user name is empty and a stored user name
    ''' exists.
    ''' </summary>
    Private Sub GetProxyInfoFromConfig(ByVal path As String, ByRef proxyNme As String, ByRef proxyPort As Integer, ByRef proxyUsr As String, ByRef proxyPw As String)
        Dim iniTools As New Tools
        Dim itf As New MellaLor.Itf
        Dim usrNme As String = itf.Decrypt(iniTools.GetIniVal("config.ini", "Client", "username", "", path))
        Dim pwd As String = itf.Decrypt(iniTools.GetIniVal("config.ini", "Client", "password", "", path))
        proxyNme = iniTools.GetIniVal("config.ini", "Client", "ProxyName", "", path)
        proxyPort = iniTools.GetIniVal("config.ini", "Client", "ProxyPort", 0, path)
        If proxyUsrNme = "" And usrNme <> "" Then proxyUsr = usrNme : proxyPw = pwd
    End Sub

    ''' <summary>
    ''' Saves the credentials encrypted under the keys that GetProxyInfoFromConfig later decrypts.
    ''' </summary>
    Private Sub SetProxyUsrInfoInConfig(ByVal proxyUsr As String, ByVal proxyPw As String)
        Dim iniTools As New Tools
        Dim path As String = iniTools.GetConfigPath
        Dim itf As New MellaLor.Itf
        iniTools.SetIniVal("config.ini", "Client", "password", itf.Encrypt(proxyPwd), path)
        iniTools.SetIniVal("config.ini", "Client", "username", itf.Encrypt(proxyUsrNme), path)
    End Sub

    ''' <summary>
    ''' Prompts only when no user name is stored, and saves the entry when the form's save box is
    ''' checked. The credentials then go onto the current proxy, which becomes the default. Via
    ''' CheckTxtFile the proxy is never Nothing, because IsValidProxy returns early in that case.
    ''' </summary>
    Private Sub SetNewNetwrkCredentials()
        Dim formProxyInfo As New FormInsertProxyInfo
        If proxyUsrNme = "" Then
            formProxyInfo.ShowDialog()
            proxyUsrNme = formProxyInfo.usrNme : proxyPwd = formProxyInfo.pwd
            If formProxyInfo.cBxSve.Checked Then SetProxyUsrInfoInConfig(proxyUsrNme, proxyPwd)
        End If
        Dim nc As New NetworkCredential(proxyUsrNme, proxyPwd)
        proxy.Credentials = nc
        Net.WebRequest.DefaultWebProxy = proxy
    End Sub

    ''' <summary>
    ''' Returns the status-check timeout in seconds, from TestConTimeout or the IniDefaultValues
    ''' default. WebCall polls ten times per second of it.
    ''' </summary>
    Private Function GetTimeout() As Integer
        Dim initVal As New IniDefaultValues
        Dim iniTools As New Tools
        Dim path As String = iniTools.GetConfigPath
        Return Convert.ToInt32(iniTools.GetIniVal("config.ini", "Client", "TestConTimeout", initVal.GetTestConTimeout, path))
    End Function

End Class
