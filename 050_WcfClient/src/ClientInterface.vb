Imports SecureBlackbox_base

''' <summary>
''' The ComClass attribute exposes this class to COM, using the three constants below as its class,
''' interface and events identifiers.
''' </summary>
<ComClass(ClientInterface.ClassId, ClientInterface.InterfaceId, ClientInterface.EventsId)> _
Public Class ClientInterface

    '''''''''''''''''''''''''''''''''''''
    ' class interface needet to access the Proxy object from other projects
    ' the Itf interface implements most function for sending and receiving 
    ''''''''''''''''''''''''''''''''''''' 

    Public Const ClassId As String = "859CF3C8-8849-4d2a-92DF-777777777777"
    Public Const InterfaceId As String = "D147E40B-5294-45c5-ACF3-777777777777"
    Public Const EventsId As String = "22D6E2C0-1965-4c04-AAFF-000000000000"

    ''' <summary>
    ''' Gates ShowRetryMessage. Several failure paths in SendSyncEncRequest set it back to True, so
    ''' the dialog reappears after connection problems even if a caller switched it off.
    ''' </summary>
    Public ShowErrorWindow As Boolean = True

    Private Shared internProcNoList As Int32()
    ''' <summary>
    ''' Shared by every instance. It counts each proxy SyncEncRequest call. The counter drives the
    ''' periodic proxy reset through resetConn and is also handed to SymmetricClientInterface in
    ''' portable mode.
    ''' </summary>
    Private Shared cnt As Int32

    ''' <summary>
    ''' Replaced by a fresh, re-initialised Cryption when a reply cannot be decrypted, so later
    ''' calls start with new key state.
    ''' </summary>
    Private crypt As Cryption = New Cryption
    Private sessn As Session = New Session
    Private wcfMngr As New WcfManager

    ''' <summary>
    ''' These record the last procNo and input of SendSyncEncRequest. savexmlOutStr is set only
    ''' after a successful decrypt and decompress.
    ''' </summary>
    Private saveProcNo As Int32
    Private savexmlInStr As String
    Private savexmlOutStr As String
    ''' <summary>
    ''' Owner window passed to ServerErrorDialog in ShowRetryMessage.
    ''' </summary>
    Private meParentForm As System.Windows.Forms.IWin32Window = Nothing

    Sub New(inParForm As System.Windows.Forms.IWin32Window)
        meParentForm = inParForm
    End Sub


    ''''''''''''''''''''''''''''''''''
    ' functions for internal request
    ''''''''''''''''''''''''''''''''''
    Private mInternServerServices As Int32() = New Int32() {}
    ''' <summary>
    ''' Routing mode. Value 2 sends internal requests through SendSyncRequest, and 3 sends them
    ''' through mInternServerObj. The default of 1 makes UseInternProxy return False for every
    ''' procNo.
    ''' </summary>
    Private mInternServerOpt As Int32 = 1
    ''' <summary>
    ''' Used as the server address for the internal proxy, and passed through to the internal
    ''' object's SendRequest in mode 3.
    ''' </summary>
    Private mInternServerStrOpt As String = ""
    ''' <summary>
    ''' Called late-bound in SendInternRequest. Mode 3 falls back to an empty result while it is
    ''' Nothing.
    ''' </summary>
    Private mInternServerObj As Object = Nothing
    Private mUserInfo As Object = Nothing

    ''' <summary>
    ''' Starts empty, so until this is set only procNo -1002 is routed internally.
    ''' </summary>
    Public Sub SetInternServerServices(procNo As Int32())
        mInternServerServices = procNo
    End Sub
    Public Sub SetInternServerObject(obj As Object)
        mInternServerObj = obj
    End Sub

    Public Sub SetInternServerOptions(inOpt As Int32, strOpt As String)
        mInternServerOpt = inOpt
        mInternServerStrOpt = strOpt
    End Sub
    Public Sub SetUserInfo(inUsr As Object)
        mUserInfo = inUsr
    End Sub

    ''' <summary>
    ''' Routes a request by checking in order: local server object, internal routing, portable
    ''' symmetric client, then the encrypted WCF path. The WCF path compresses and encrypts the
    ''' input, retries the proxy call, then decrypts and decompresses the reply. The reply is
    ''' returned on success. On failure retCode is -1 and the return value is an error text, "-1",
    ''' "change" or Nothing.
    ''' </summary>
    Public Function SendSyncEncRequest(ByVal typStr As String, ByVal xmlInStr As String, ByVal procNo As Int32, _
                                       ByRef retCode As Int32, ByRef snStr As String, _
                                       Optional tmeout As Int32 = 0, _
                                       Optional ByRef retErrMsg As String = "", _
                                       Optional ByVal firstReq As Boolean = False) As String


        'Portable Version
        If firstReq And LicenceInfo.LicenceInfo.IsPortable Then
            ' The configuration check runs only on the first request of a portable installation.
            ' Any failure is logged and the request continues.
            Try
                Dim confM As New ConfigManager
                confM.Check4ConfigChanges()
            Catch ex As Exception
                Log.SvrLog.Wrte("ConfigManager failed: " + ex.Message, False)
            End Try
        End If


        ' check if local request is dessired
        If IsLocalReq() Then
            ' A local request takes priority over every other route. The config file is read again
            ' on each call.
            Return SendLocalRequest(typStr, xmlInStr, procNo, retCode)
        End If

        If UseInternProxy(procNo) Then
            Return SendInternRequest(procNo, xmlInStr, retCode, typStr, snStr)
        End If

        Dim initRetries As Int32 = 0
        Dim confPath As String
        ' Static locals keep their values across calls, so the config values are loaded once. If
        ' the configured tries value is 0, they are reloaded on every call, the loop never runs,
        ' and the "after 0 tries" message is returned.
        Static maxInitRetries As Int32
        Static maxInitWaitTime As Int32
        Static resetConn As Int32

        Dim tls As New Tools
        Dim proxyObj As Itf = Nothing

        If UseInternProxy(procNo) Then 'Portable Version
            proxyObj = wcfMngr.CreateProxyObject("http://" & mInternServerStrOpt & ":80/MsgCompWCFSvc")
        Else
            proxyObj = wcfMngr.GetProxyObj(False, False)
        End If

        ' GetProxyObj can return Nothing, which is reported without attempting any request.
        If proxyObj Is Nothing Then
            retCode = -1
            Return "unable to get WCF object, no internet connection?"
        End If

        Dim dVal As New IniDefaultValues

        Dim xmlOut As String = xmlInStr
        Dim xmlInCryp As String = ""

        Dim PGPused As Boolean = False
        Dim result As Int32 = 0
        Dim errMsg As String = ""

        'Portable Version
        If LicenceInfo.LicenceInfo.IsPortable Then
            ' Portable installations hand the whole request to SymmetricClientInterface, so the
            ' compression, encryption and retry logic below is not used for them.
            Dim symmClient As New SymmetricClientInterface(proxyObj, cnt, wcfMngr)
            Return symmClient.SendSyncEncRequest(typStr, xmlInStr, procNo, retCode, snStr, ShowErrorWindow, retErrMsg, firstReq)
        End If

        saveProcNo = procNo
        savexmlInStr = xmlInStr

        ' init codes are now implemented on the wcfSvrObj 
        ' compress stream 
        xmlOut = tls.ComprssStrng(xmlOut)

        ' encrypt stream 
        xmlOut = crypt.Encrypt(xmlOut, sessn, proxyObj, errMsg)
        ' Encrypt signals an initialisation failure by returning "-1". A non-empty errMsg instead
        ' shows a message box and returns Nothing.
        If xmlOut = "-1" Then
            retCode = -1
            Return "Init failed"
        End If
        If errMsg <> "" Then
            ShowErrorMessage(errMsg)
            retCode = -1
            Return Nothing
        End If

        Try
            ' get initial retries from config
            If maxInitRetries = 0 Then
                confPath = tls.GetConfigPath
                maxInitRetries = CInt(tls.GetIniVal("config.ini", "Client", "Message request tries", dVal.GetTries2getMessage, confPath))
                maxInitWaitTime = CInt(tls.GetIniVal("config.ini", "Client", "Message request waiting time(sec.)", dVal.GetTime2getMessage, confPath))
                resetConn = CInt(tls.GetIniVal("config.ini", "Client", "resetConnection", dVal.GetResetConnection, confPath))
                ConObjectResetTimer.conObj.timeItv = CInt(tls.GetIniVal("config.ini", "Client", "resetConnectionSek", dVal.GetResetConnectionTime, confPath))

                ' The reset timer is started only for a positive interval; zero or negative
                ' disables timed proxy resets.
                If ConObjectResetTimer.conObj.timeItv > 0 Then ConObjectResetTimer.conObj.Start()

            End If

            ' Each pass sends once. The loop stops on result 1, on an explicit error return, or
            ' when initRetries reaches maxInitRetries.
            While result <> 1 And initRetries < maxInitRetries
                ' Forces a new proxy every resetConn calls, counted across all instances. Example:
                ' resetConn 10 refreshes before the calls where cnt is 0, 10, 20 and so on.
                If resetConn > 0 AndAlso cnt Mod resetConn = 0 Then proxyObj = wcfMngr.GetProxyObj(True, False)

                ' The timer can raise needsReset between calls. After getting a new proxy, the
                ' timer is restarted if the flag is still set.
                If ConObjectResetTimer.conObj.needsReset Then
                    proxyObj = wcfMngr.GetProxyObj(True, False)
                    If ConObjectResetTimer.conObj.needsReset Then ConObjectResetTimer.conObj.Start()
                End If

                Log.SvrLog.Wrte("SEND   procNo: " + procNo.ToString + " xml: " + xmlInStr, False)
                ' After this call, xmlOut is treated as the encrypted reply. That is why every
                ' retry branch rebuilds xmlOut from xmlInStr before sending again.
                result = proxyObj.SyncEncRequest(typStr, xmlOut, procNo, retCode, crypt.pubKeySvrTme, errMsg, Session.snStr, "")
                cnt += 1
                Log.SvrLog.Wrte("RETURN procNo: " & procNo.ToString & " retCode: " & result & " xml(crypted): " & xmlOut, False)

                ' -1 and -4 discard the cached server public key, and -4 also clears the session
                ' string. The original input is then re-encrypted so the next attempt negotiates
                ' fresh keys.
                If result = -1 Or result = -4 Then
                    initRetries = initRetries + 1
                    If result = -4 Then
                        sessn.EmptySnStr()
                    End If
                    crypt.EmptyPubKeySvr()
                    xmlOut = xmlInStr
                    ' compress stream 
                    xmlOut = tls.ComprssStrng(xmlOut)

                    ' encrypt stream 
                    xmlOut = crypt.Encrypt(xmlOut, sessn, proxyObj, errMsg)
                    If xmlOut = "-1" Then
                        retCode = -1
                        Return "unable to get PubKey from Server"
                    End If
                ElseIf result = 0 Then
                    ' 0 means no result yet. The code waits and re-encrypts only if another
                    ' attempt remains. Example: 3 tries with a 5 s wait sleeps after attempts 1
                    ' and 2 but not after attempt 3.
                    initRetries = initRetries + 1
                    'Only if Retries are used
                    If maxInitRetries > initRetries Then
                        'Wait before checking result message
                        System.Threading.Thread.Sleep(maxInitWaitTime * 1000)
                        xmlOut = xmlInStr
                        ' compress stream 
                        xmlOut = tls.ComprssStrng(xmlOut)

                        ' encrypt stream 
                        xmlOut = crypt.Encrypt(xmlOut, sessn, proxyObj, errMsg)
                    End If

                ElseIf result = -2 Then
                    retCode = -1
                    Return "procNo not found!"
                ElseIf result = -3 Then
                    retCode = -1
                    Return "Server request timeout. Request canceled."
                ElseIf errMsg <> "" Then
                    retCode = -1
                    Return errMsg
                ElseIf result = -5 Then
                    retCode = -1
                    Return "Server currently not available!"
                Else
                    ' Any other non-success code uses up an attempt but resends the same xmlOut
                    ' without re-encrypting.
                    initRetries = initRetries + 1
                End If
            End While

            ' At this point xmlOut holds whatever the last call left in it, and that value is
            ' embedded in the error text.
            If result <> 1 Then
                retCode = -1
                Return "communication with server failed after " & maxInitRetries & " tries returning: '" & xmlOut & "'"
            End If

            xmlInCryp = xmlOut
            ' decrypt stream 
            If xmlInCryp <> Nothing Then
                xmlInCryp = crypt.Decrypt(xmlInCryp, sessn, proxyObj, errMsg)

                If xmlInCryp IsNot Nothing Then
                    'decompress stream
                    xmlInCryp = tls.DecomprssStrng(xmlInCryp)

                Else
                    ' A reply that fails to decrypt clears stored settings and rebuilds the crypto
                    ' object before returning "-1", so the next request starts without stale keys.
                    Dim mySet As New MySettings
                    mySet.ClearSettings()
                    crypt = New Cryption
                    crypt.Init(proxyObj, errMsg)
                    retCode = -1
                    Return "-1"
                End If
            Else
                Dim mySet As New MySettings
                mySet.ClearSettings()
                crypt = New Cryption
                crypt.Init(proxyObj, errMsg)
                retCode = -1
                Return "-1"
            End If

            Log.SvrLog.Wrte("RETURN procNo: " & procNo.ToString & " retCode: " & result & " xml: " & xmlInCryp, False)

            savexmlOutStr = xmlInCryp
            Return xmlInCryp


        Catch ex0 As Threading.ThreadAbortException
            Log.SvrLog.Wrte("syncEncRequest Thread aborted", False)
            Return "-1"
        Catch ex As Exception

            ' The exception message becomes the default retErrMsg. SyncLock Me serialises the
            ' recovery steps below for threads sharing this instance.
            Log.SvrLog.Wrte(ex.Message, False)
            retErrMsg = ex.Message

            ' refresh connection and TryAgain 
            SyncLock Me
                ' remove proxy if client credentials are wrong (is automatically set without asking)
                If ex.Message.Contains("407") Then
                    Dim prxMngr As New ProxyManager
                    prxMngr.SetProxy(True)
                    ShowErrorWindow = True
                    retErrMsg = "communication failed: " & ex.Message
                    retCode = -1
                    proxyObj = wcfMngr.GetProxyObj(True, False)
                    Return "-1"
                ElseIf ex.Message.ToLower.Contains("no action header was found") Then
                    retErrMsg = "communication failed: " & ex.Message
                    retCode = -1
                    Return "-1"

                End If

                Dim webCll As New WebCall
                Dim testConError As String = ""


                ' When the exception text is an HTML page, it is written to HtmlErrMsg.html and
                ' opened with Internet Explorer from the current directory. Failures here are only
                ' logged.
                If ex.Message.Trim.Contains("<HTML>") Or ex.Message.Trim.Contains("<html>") Then
                    Try
                        Log.SvrLog.Wrte("html exception detected! trying to open with internet explorer", False)
                        Log.SvrLog.WrteHtmlFile(ex.Message.ToString)
                        Dim sInfo As New System.Diagnostics.ProcessStartInfo("iexplore")
                        sInfo.Arguments = System.Environment.CurrentDirectory + "\HtmlErrMsg.html"
                        System.Diagnostics.Process.Start(sInfo)
                    Catch ex2 As Exception
                        Log.SvrLog.Wrte("failed to open html file: " + ex2.Message, False)
                    End Try

                End If

                ' Proxy settings are initialised before the connectivity test if no proxy has been
                ' set yet.
                If ProxyManager.proxyIsSet = False Then
                    Dim prxMngr As New ProxyManager
                    prxMngr.SetProxy(True)
                End If

                ' The connectivity test downloads from the first test address and tries the second
                ' only if that fails. Only when both fail is the failure treated as an internet
                ' outage. testConError receives the detail text from the test.
                Dim confPath2 As String = tls.GetConfigPath
                ' no answer from first test con, retry with second internet Adr
                If Not webCll.DownloadStringData("http://www.conntest-one.example/download/inav/downMsg.txt", ProxyManager.proxy, Convert.ToInt32(tls.GetIniVal("config.ini", "Client", "TestConTimeout", dVal.GetTestConTimeout, confPath2)), testConError) AndAlso _
                        Not webCll.DownloadStringData("http://www.conntest-two.example/download/inav/downMsg.txt", ProxyManager.proxy, Convert.ToInt32(tls.GetIniVal("config.ini", "Client", "TestConTimeout", dVal.GetTestConTimeout, confPath2)), testConError) Then


                    ' No internet connection: pauses briefly, rebuilds the proxy and returns "-1"
                    ' with the test error in retErrMsg.
                    ShowErrorWindow = True
                    retErrMsg = "Internet connection failed: " & testConError
                    System.Threading.Thread.Sleep(500)
                    proxyObj = wcfMngr.GetProxyObj(True, False)
                    retCode = -1
                    Return "-1"
                End If
                ' The test download's text is reused as data. If it is an IP address, the user may
                ' switch the configured Hostname to it, and a new proxy is built.
                If tls.IsIpAdr(testConError) Then
                    If MsgBox("switch server address to:  " & testConError & " ?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        tls.SetIniVal("config.ini", "Client", "Hostname", testConError, confPath2)
                        proxyObj = wcfMngr.GetProxyObj(True, False)
                        retErrMsg = "server adress switched to:  " & testConError
                    End If
                ElseIf testConError.Trim.Length = 0 Then
                    ' check if remoting should be tried as a prefered alternative to WCF
                    If tls.GetIniVal("config.ini", "Client", "useRemotingIfWcfFails", "y", confPath2) = "y" And _
                        firstReq Then ' start again with first attempt
                        ' On a first request with useRemotingIfWcfFails left at its default "y",
                        ' the caller receives "change" as a signal to use Remoting instead.
                        Log.SvrLog.Wrte("--change to Remoting Communication--", False)
                        Return "change"
                    Else
                        ' Connectivity is fine but WCF failed. The 7 s pause slows down repeated
                        ' requests before a new proxy is built.
                        ShowErrorWindow = True
                        ' connection test is ok, slower down request repeats
                        System.Threading.Thread.Sleep(7000)
                        proxyObj = wcfMngr.GetProxyObj(True, False)
                        retCode = -1
                        Return "-1"
                    End If

                ElseIf testConError.Trim <> "msg:" Then
                    ' Any other test text except "msg:" is shown to the user and becomes the
                    ' returned error.
                    retErrMsg = testConError
                    ' show the message of the test connection
                    MsgBox(retErrMsg)

                End If

                ' communication failed because of uncatchabel errors (final message)
                retCode = -1
                ' Reached after the IP switch or the message display. It returns the exception
                ' message unless one of those branches replaced it.
                Return retErrMsg
            End SyncLock
        End Try

    End Function

    ''' <summary>
    ''' Mode 2 forwards to the unencrypted SendSyncRequest, and mode 3 forwards to the late-bound
    ''' internal object. Any other case returns an empty string and leaves retCode unchanged.
    ''' </summary>
    Private Function SendInternRequest(ByVal procNo As Int32, ByVal xml As String, ByRef retCode As Int32, ByVal typStr As String, ByVal snStr As String) As String
        If mInternServerOpt = 2 Then
            Return SendSyncRequest(typStr, xml, procNo, retCode, snStr)

        ElseIf Me.mInternServerOpt = 3 AndAlso Me.mInternServerObj IsNot Nothing Then
            Dim resObj As Object = _
            mInternServerObj.SendRequest(procNo, xml, retCode, mInternServerStrOpt, mUserInfo)

            Return CStr(resObj)
        End If
        Return ""
    End Function

    Public Function UseInternProxy(ByVal procNo As Int32) As Boolean
        ' Example: with services {5, 7} and mode 3, procNo 7 or -1002 returns True. The same
        ' procNos in mode 1 return False.
        Return (mInternServerServices.Contains(procNo) Or procNo = -1002) AndAlso (mInternServerOpt = 2 Or mInternServerOpt = 3)
    End Function

    ' function for accessing a local application server object
    Private Function SendLocalRequest(ByVal typStr As String, _
                                      ByVal xml As String, _
                                      ByVal procNo As Int32, _
                                      ByRef retCode As Int32) As String
        Dim resStr As String
        Try

            ' The request is sent as type 99 with the configured local timeout. retCode is 0 only
            ' when SyncRequest returns 1. The string returned is the xml variable after the call,
            ' or the exception text if the call throws.
            Dim conObj As New SvrObjConnection
            Dim tmpRetCode As Int32 = conObj.SyncRequest(99, procNo, xml, GetLocalTimeout)
            If tmpRetCode = 1 Then retCode = 0 Else retCode = -1
            resStr = xml
        Catch ex As Exception
            Log.SvrLog.Wrte("SendLocalRequest failed: " + ex.Message, False)
            retCode = -1
            resStr = ex.Message
        End Try
        Return resStr
    End Function

    ' check if local processing should be executed
    Private Function IsLocalReq() As Boolean
        Dim tls As New Tools
        Dim confPath As String = tls.GetConfigPath
        ' Only the exact value "y" enables local processing; a missing key defaults to "n".
        If tls.GetIniVal("config.ini", "Client", "useLocalSvrObjHatl", "n", confPath) = "y" Then
            Return True
        End If
        Return False
    End Function

    Private Function GetLocalTimeout() As Int32
        Dim tls As New Tools
        ' Defaults to 60 when the key is missing. A non-numeric value throws from Convert.ToInt32.
        Return Convert.ToInt32(tls.GetIniVal("config.ini", "Client", "LocalSvrObjHatlTimeout", "60", tls.GetConfigPath))
    End Function
    ''''''''''''''''''''''''''''''''''


    ' function to show the result message
    Private Sub ShowErrorMessage(errMsg As String)
        MsgBox(errMsg)
    End Sub

    ''' <summary>
    ''' Returns False without showing anything when ShowErrorWindow is off. Otherwise it returns the
    ''' dialog's answer.
    ''' </summary>
    Public Function ShowRetryMessage(msg As String) As Boolean
        If ShowErrorWindow Then
            Dim dlg As New ServerErrorDialog(meParentForm)
            Return dlg.ShowErrorDialog(msg)
        End If
        Return False
    End Function


    ' function for sync. communication with the server 
    ' only used to test connection and from components which do not have eny connection established
    Public Function SendSyncRequest(ByVal typStr As String, ByVal xmlInStr As String, ByVal procNo As Int64, ByRef retCode As Int64, ByRef snStr As String) As String
        Dim proxyObj As Itf = Nothing
        If UseInternProxy(procNo) Then 'Portable Version
            proxyObj = wcfMngr.CreateProxyObject(mInternServerStrOpt)
        Else
            proxyObj = wcfMngr.GetProxyObj(False, False)
        End If

        If proxyObj Is Nothing Then
            retCode = -1
            Return "unable to get WCF object, no internet connection?"
        End If
        'init default values
        Dim tls As Tools = New Tools

        Dim xmlOut As String = xmlInStr
        Dim dVal As New IniDefaultValues
        Dim PGPused As Boolean = False
        Dim result As Integer = 0
        Dim initRetries As Integer = 0
        Dim confPath As String
        Dim maxInitRetries As Int32
        Dim maxInitWaitTime As Int32
        ' get initial retries from config
        confPath = tls.GetConfigPath
        maxInitRetries = CInt(tls.GetIniVal("config.ini", "Client", "Message request tries", dVal.GetTries2getMessage, confPath))
        maxInitWaitTime = CInt(tls.GetIniVal("config.ini", "Client", "Message request waiting time(sec.)", dVal.GetTime2getMessage, confPath))

        Dim errMsg As String = ""

        ' init if first start 
        snStr = Session.snStr
        ' The shared Session.snStr is reused when present. Otherwise a new session string is
        ' requested with "0"; an empty result aborts the request.
        If snStr = "" Then
            snStr = sessn.GetSnStr(proxyObj, "0", errMsg)
        End If

        If snStr = "" Then
            retCode = -1
            Return "unable to get SessionString: " + errMsg
        End If

        While result <> 1 And initRetries < maxInitRetries
            Dim cronoStart As DateTime = Date.Now 'take Starttime to log server processing time
            result = proxyObj.SyncRequest(typStr, xmlOut, procNo, retCode, errMsg, snStr)
            ' A negative result with a non-empty xmlOut leaves the loop at once, so the -2, -3 and
            ' -5 messages below are returned only when xmlOut is empty.
            If result < 0 And xmlOut.Length > 0 Then
                Exit While
            End If
            ' Result 0 sleeps even on the last attempt before the loop ends.
            If result = 0 Then
                'Wait before checking result message
                System.Threading.Thread.Sleep(maxInitWaitTime * 1000)
            Else
                If result = -2 Then
                    retCode = -1
                    Return "procNo not found!"
                End If
                If result = -3 Then
                    retCode = -1
                    Return "Server request timeout. Request canceled."
                End If
                If result = -5 Then
                    retCode = -1
                    Return "Server currently not available!"
                End If

            End If
            initRetries += 1
        End While

        ' Example: result 1 gives retCode 0, -4 gives -4, and 0 gives -1. xmlOut is returned in
        ' every case.
        If result < 0 Then retCode = result Else retCode = 0
        If result = 0 Then retCode = -1
        Return xmlOut

    End Function

End Class
