Imports System.ServiceModel
Imports System.IO
Imports System.Threading
Imports System.Security.Cryptography
Imports MellaLor.Encryption
Imports System.Text.Encoding
Imports WcfCommon.Init
Imports WcfCommon.Tools
Imports IxsaLix.Data.Csv
Imports IxsaLix.Data.XML

''' <summary>
''' Clientinterface for symmetric key encrypted WCF communication
''' </summary>
Public Class SymmetricClientInterface

    ''' <summary>
    ''' Set by both DoLogin and DoEncRequest before anything is sent, together with m_SavexmlInStr.
    ''' On success m_SavexmlOutStr receives the decrypted reply, so the three fields always describe
    ''' the most recent request on this instance.
    ''' </summary>
    Dim m_SaveProcNo As Integer
    Dim m_SavexmlInStr As String

    Dim m_SavexmlOutStr As String
    ''' <summary>
    ''' Service proxy used for every send. DoLogin and DoEncRequest replace it with
    ''' m_WcfMngr.GetProxyObj(True, False) when the reset counter or the reset timer calls for a new
    ''' connection, and on several error paths.
    ''' </summary>
    Dim m_ProxyObj As Itf
    Dim m_WcfMngr As WcfManager
    ''' <summary>
    ''' Client key pair, read from user settings in DoLogin. If either half is empty, a new pair is
    ''' created and saved.
    ''' </summary>
    Dim m_PubKeyClient As String = ""
    Dim m_PvtKeyClient As String = ""
    ''' <summary>
    ''' Session key taken from the login reply after decrypting it with the client private key.
    ''' DoEncRequest reloads it from settings instead of relying on this field.
    ''' </summary>
    Dim m_SymmKey As String = ""
    ''' <summary>
    ''' Session string from the last login. DoEncRequest reloads it from settings and sends it with
    ''' every encrypted request.
    ''' </summary>
    Dim m_SnStr As String = ""
    ''' <summary>
    ''' Server public key. It encrypts both the login payload and the client public key before they
    ''' are sent.
    ''' </summary>
    Dim m_PubKeySvr As String = "xo0EUjKyHgMEAKMKAltXS9s9Gs+91dM/uycz4hrweg6/wOFiwEYYtbhi2gERpuGp6NEdgvOHPrxYh2uSjOC3ZtbEWLSrXnvm9uR926J0Y717IXiIz/gQmX2me79TSehebCMtR7D6z5gU1f6KzDvDUIFK9uVGTL/Jhq9hrT1b3eC3oczni11vAIQnABEBAAHNCHVzZXJuYW1lwp8EEAMCABMCmQEFAlIysh8JEJocfPGRfUD5AAAAHAQAiuT9mng1P0OfFCijZ201aGiZfiMxucRgzDMc4dtLRdLKloTFzbezLLPG8ORV0oV092H4WdQTXmNBxbHbrvUw3Jg24yPfJxa83y6TzPmV6PomGDr7Cjb/gIF9f5mRTxediHzGomhWeHtDReQGBd0uGgUxqRFJZIF4QntLO4nF4mLOwE0EUjKyHxAEAJKKQ91rx+Bg2zKInBbpxRuBeLovRCEbeJ7V6w4lBaWDu1gTSndgZaJZf+issibfdywGwtL+YREFexeAC8Y8BM+an06zgIltBNU5LFV2tfv8s9N5tae3gCfLUbRpOi3cW0vmx8PX+/CGCX6Wu29TCGEdtII624v52RXmAt//M3P3AAMFA/4hW1PouXg6eZNofcYl8rGd//zOwYn6Pn7ekWvvyfLBYuBk/W2lJfnXm1UoKAEdAZ17osyvHQaisiVmmn9gyYf346fE9AJ8N3ZbU0sduAJQl1kr6PyFZrSTaizQ1cuX5onBjDcn0Na9Nm9P+vszMfolXyULZfrfJIg9sMATaS3X5cKcBBgDAgAQBQJSMrIfCRCaHHzxkX1A+QAANH8EAITjHPlbDA2K4+ktCfyEgLbN+aGaz1hjFIU+0y5o/B/HUu8419Vvqyp9g6FJ1fuwy+DE/AUEtKkNpK4nU4cvEjG159GISZAheyMPyxXHAN+yHd1Vuzs/Q5fIIZLjkX8ptZmnES/GSi9kTPOwzXcgBASqo2OO6guSAXuVhXCwmRKE"



    ''' <summary>
    ''' Shared by every instance, and each constructor overwrites it. It grows by one per send that
    ''' does not end the call early, and drives the periodic reconnect in the send loops.
    ''' </summary>
    Private Shared m_cnt As Integer = 0

    ''' <summary>
    ''' The manager is kept so the proxy can be rebuilt later. Passing cnt resets the shared counter
    ''' for all instances.
    ''' </summary>
    Sub New(ByVal proxyObj As Itf, ByVal cnt As Integer, ByVal wcfMng As WcfManager)
        m_ProxyObj = proxyObj
        m_cnt = cnt
        m_WcfMngr = wcfMng
    End Sub

    ''' <summary>
    ''' Symmetric synchronious bkwrdmsg request
    ''' </summary>
    Function SendSyncEncRequest(ByVal typStr As String, ByVal xmlInStr As String, ByVal procNo As Integer,
                                ByRef retCode As Integer, ByRef snStr As String, ByRef showerrorwindow As Boolean, Optional ByRef retErrMsg As String = "", Optional ByVal firstReq As Boolean = False) As String

        ' Process numbers 131 and 9 go through the asymmetric login. Every other number uses the
        ' session key from an earlier login. Only the login path writes snStr; otherwise the
        ' caller's value is left unchanged.
        If procNo = 131 Or procNo = 9 Then
            Dim loginStr As String = DoLogin(typStr, xmlInStr, procNo, retCode, showerrorwindow, retErrMsg, firstReq)
            snStr = m_SnStr
            Return loginStr
        Else
            Return DoEncRequest(typStr, xmlInStr, procNo, retCode, showerrorwindow, retErrMsg, firstReq)
        End If

    End Function

    ''' <summary>
    ''' Sends a login. It makes sure a client key pair exists, then compresses and encrypts the
    ''' payload and the client public key with the server public key. It sends them with retries and
    ''' decrypts the reply and the session key with the client private key. Finally it saves the
    ''' session key and session string for later DoEncRequest calls.
    ''' </summary>
    Private Function DoLogin(ByVal typStr As String, ByVal xmlInStr As String, ByVal procNo As Integer,
                                ByRef retCode As Integer, ByRef showerrorwindow As Boolean, Optional ByRef retErrMsg As String = "", Optional ByVal firstReq As Boolean = False) As String

        Dim retStr As String = ""
        Dim xmlStr As String = xmlInStr
        Dim tries As Integer = 0
        Dim tryCnt As Integer = 0
        Dim snStr As String = ""
        ' pause starts at 0, so the settings block inside the Try runs on every call.
        Dim pause As Integer = 0
        Dim resetConnection As Integer = 0
        Dim ini As New IniDefaultValues
        Dim retVal As Integer
        Dim symmkeyStr As String = ""
        Dim pubKeyClientCrypt As String = ""

        Dim toolBox As New Tools
        Dim pubKeyClientCompressed As String = ""

        Dim localSettings As New My.MySettings
        'get client key pair
        m_PubKeyClient = localSettings.symmPubKeyClient
        m_PvtKeyClient = localSettings.symmPvtKeyClient
        ' With Or, a missing half of the pair is enough to regenerate and save both halves.
        If m_PubKeyClient = "" Or m_PvtKeyClient = "" Then
            'create new key pair
            Dim cryClient As New Cryption
            cryClient.CrteKeyPair(m_PubKeyClient, m_PvtKeyClient)
            localSettings.symmPubKeyClient = m_PubKeyClient
            localSettings.symmPvtKeyClient = m_PvtKeyClient
            localSettings.Save()
        End If
        m_SaveProcNo = procNo
        m_SavexmlInStr = xmlInStr

        'crypt xml data
        xmlStr = toolBox.ComprssStrng(xmlStr)
        Dim crypt As New Cryption
        xmlStr = crypt.EncryptByKey(xmlStr, m_PubKeySvr)
        'encrypt public client key with server public key
        pubKeyClientCompressed = toolBox.ComprssStrng(m_PubKeyClient)
        pubKeyClientCrypt = crypt.EncryptByKey(pubKeyClientCompressed, m_PubKeySvr)

        Try
            If pause = 0 Then
                Dim pathStr As String = toolBox.GetConfigPath()
                ' Each value comes from config.ini, falling back to IniDefaultValues. If tries is
                ' 0 or less, the loop below sends nothing.
                tries = toolBox.GetIniVal("config.ini", "Client", "Message request tries", ini.GetTries2getMessage, pathStr)
                pause = toolBox.GetIniVal("config.ini", "Client", "Message request waiting time(sec.)", ini.GetTime2getMessage, pathStr)
                resetConnection = toolBox.GetIniVal("config.ini", "Client", "resetConnection", ini.GetResetConnection, pathStr)
                ' The timer interval is shared by all callers. The timer starts only for a
                ' positive interval.
                ConObjectResetTimer.conObj.timeItv = toolBox.GetIniVal("config.ini", "Client", "resetConnectionSek", ini.GetResetConnectionTime, pathStr)
                If ConObjectResetTimer.conObj.timeItv > 0 Then
                    ConObjectResetTimer.conObj.Start()
                End If
            End If
            ' Sends until the server returns 1 or the tries run out. Example: tries 3 and pause 2
            ' give up to three sends with two 2-second sleeps, because no sleep follows the last
            ' try.
            Do Until retVal = 1 Or tryCnt >= tries
                ' AndAlso keeps Mod from running with a zero divisor. Example: resetConnection 50
                ' reconnects whenever the shared counter is 0, 50, 100 and so on.
                If resetConnection > 0 AndAlso m_cnt Mod resetConnection = 0 Then
                    m_ProxyObj = Me.m_WcfMngr.GetProxyObj(True, False)
                End If
                'if oberver condition is set to reset connection
                If ConObjectResetTimer.conObj.needsReset Then
                    m_ProxyObj = Me.m_WcfMngr.GetProxyObj(True, False)
                    If ConObjectResetTimer.conObj.needsReset Then
                        ConObjectResetTimer.conObj.Start()
                    End If
                End If

                Log.SvrLog.Wrte("SEND   procNo: " & procNo.ToString, False)
                Dim t1 As DateTime = DateTime.Now
                ' The reply is read from xmlStr and symmkeyStr after the loop. Return 1 means
                ' success, 0 means retry, and negative values are mapped to fixed messages below
                ' with retCode -1.
                retVal = m_ProxyObj.SymmSyncEncLogin(typStr, pubKeyClientCrypt, xmlStr, procNo, retCode, retStr, snStr, symmkeyStr)
                If retVal <> 1 Then
                    ' xmlStr is rebuilt from xmlInStr because the reply is read from the same
                    ' variable, so it may no longer hold the request.
                    If retVal = 0 Then 'wait and try again
                        tryCnt += 1
                        If tryCnt < tries Then
                            System.Threading.Thread.Sleep(pause * 1000)
                            xmlStr = xmlInStr
                            xmlStr = toolBox.ComprssStrng(xmlStr)
                            xmlStr = crypt.EncryptByKey(xmlStr, m_PubKeySvr)
                        End If
                    ElseIf retVal = -1 Then
                        ' For -1 the text the server put in retStr becomes the return value.
                        retCode = -1
                        Return retStr
                    ElseIf retVal = -2 Then
                        retCode = -1
                        Return "procNo not found!"
                    ElseIf retVal = -3 Then
                        retCode = -1
                        Return "Server request timeout. Request canceled."
                    ElseIf retVal = -4 Then
                        retCode = -1
                        Return "Encryption failure"
                    ElseIf retVal = -5 Then
                        retCode = -1
                        Return "Server currently not available!"
                    ElseIf retVal = -6 Then
                        retCode = -1
                        Return "Invalid Login"
                    ElseIf retVal = -7 Then
                        retCode = -1
                        Return "Not allowed to login. Too many floating Users active"
                    ElseIf retVal = -8 Then
                        retCode = -1
                        Return "Login encryption failure"
                    ElseIf retVal = -10 Then
                        retCode = -1
                        Return "Your Session was terminated. Please login again."
                    Else
                        ' Any code not listed above returns "-1".
                        retCode = -1
                        Return "-1"
                    End If
                End If
                m_cnt += 1
                Log.SvrLog.Wrte("RETURN procNo: " & procNo.ToString & " retCode: " & retVal & " xml(crypted): " & xmlStr, False)
            Loop
            ' For strings, <> Nothing also treats an empty string as equal to Nothing, so an empty
            ' reply is a failure here, just like a null one.
            Dim decrStr As String = xmlStr
            m_SnStr = snStr
            If decrStr <> Nothing Then
                ' A Nothing result from DecryptByKey is treated as a failed decryption.
                decrStr = crypt.DecryptByKey(decrStr, m_PvtKeyClient)
                If decrStr IsNot Nothing Then
                    decrStr = toolBox.DecomprssStrng(decrStr)
                Else
                    retCode = -1
                    Return "-1"
                End If
            Else
                retCode = -1
                Return "-1"
            End If
            ' The session key goes through the same decrypt-then-decompress path. It is written
            ' both to m_SymmKey and to settings, because DoEncRequest reads it from settings.
            If symmkeyStr <> Nothing Then
                symmkeyStr = crypt.DecryptByKey(symmkeyStr, m_PvtKeyClient)
                If symmkeyStr IsNot Nothing Then
                    symmkeyStr = toolBox.DecomprssStrng(symmkeyStr)
                    m_SymmKey = symmkeyStr
                    localSettings.symmKey = symmkeyStr
                    localSettings.Save()
                Else
                    retCode = -1
                    Return "-1"
                End If
            Else
                retCode = -1
                Return "-1"
            End If

            ' The session string is stored only after both decryptions succeed, so a failed login
            ' leaves the previous session settings in place.
            localSettings.symmSnStr = snStr
            localSettings.Save()

            Log.SvrLog.Wrte("RETURN procNo: " & procNo.ToString & " retCode: " & retVal & " xml: " & decrStr, False)
            Me.m_SavexmlOutStr = decrStr
            Return decrStr
        Catch ex As ThreadAbortException
            ' retCode is not set on this path and keeps whatever value it had.
            Log.SvrLog.Wrte("syncEncRequest Thread aborted", False)
            Return "-1"
        Catch ex As Exception
            ' The raw exception text is kept in retErrMsg unless a branch below replaces it.
            ' SyncLock Me stops two threads on the same instance from running this recovery,
            ' including the proxy rebuild, at the same time.
            Log.SvrLog.Wrte(ex.Message, False)
            retErrMsg = ex.Message()
            SyncLock Me
                ' A message containing "407" triggers a web proxy reconfiguration and a new
                ' service proxy before the call fails.
                If ex.Message.Contains("407") Then
                    Dim pm As New ProxyManager
                    pm.SetProxy(True)
                    showerrorwindow = True
                    retErrMsg = "communication failed: " & ex.Message()
                    retCode = -1
                    m_ProxyObj = Me.m_WcfMngr.GetProxyObj(True, False)
                    Return "-1"
                ElseIf ex.Message.ToLower.Contains("no action header was found") Then
                    retErrMsg = "communication failed: " & ex.Message()
                    retCode = -1
                    Return "-1"
                Else

                    '******** TEST CONNECTION and check for message from server
                    Dim downLdData As New WebCall
                    Dim msgStr As String = ""


                    ' An HTML error body is written to a file and opened in a browser. A failure
                    ' to open it is only logged.
                    If ex.Message.Trim.Contains("<HTML>") Or ex.Message.Trim.Contains("<html>") Then
                        '***** try to open html error msg page*****
                        Try
                            Log.SvrLog.Wrte("html exception detected! trying to open with internet explorer", False)
                            Log.SvrLog.WrteHtmlFile(ex.Message.ToString())
                            Dim psi As New ProcessStartInfo("iexplore")
                            psi.Arguments = Environment.CurrentDirectory & "\" & "HtmlErrMsg.html"
                            System.Diagnostics.Process.Start(psi)
                        Catch exh As Exception
                            Log.SvrLog.Wrte("failed to open html file: " & exh.Message(), False)
                        End Try
                    End If

                    'get proxy object
                    If Not ProxyManager.proxyIsSet Then
                        Dim pm As New ProxyManager
                        pm.SetProxy(True)
                    End If


                    Dim pathStr As String = toolBox.GetConfigPath()
                    ' Connectivity test. Two message sources are tried in order, each with the
                    ' TestConTimeout value from config.ini. If both fail, the call pauses briefly,
                    ' rebuilds the service proxy and returns "-1". On success msgStr holds the
                    ' downloaded text.
                    If Not downLdData.DownloadStringData("http://www.msgserver-one.example/download/inav/downMsg.txt", ProxyManager.proxy, System.Convert.ToInt32(toolBox.GetIniVal("config.ini", "Client", "TestConTimeout", ini.GetTestConTimeout, pathStr)), msgStr) Then
                        If Not downLdData.DownloadStringData("http://www.msgserver-two.example/download/inav/downMsg.txt", ProxyManager.proxy, System.Convert.ToInt32(toolBox.GetIniVal("config.ini", "Client", "TestConTimeout", ini.GetTestConTimeout, pathStr)), msgStr) Then
                            'test connection failed
                            showerrorwindow = True
                            retErrMsg = "Internet connection failed: " & msgStr
                            'sleep and try again
                            System.Threading.Thread.Sleep(500)
                            m_ProxyObj = Me.m_WcfMngr.GetProxyObj(True, False)
                            retCode = -1
                            Return "-1"
                        End If
                    End If
                    'check if reply is ipAdress
                    If toolBox.IsIpAdr(msgStr) Then
                        If MsgBox("switch server address to:  " & msgStr & " ?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                            'save new server address to ini
                            toolBox.SetIniVal("config.ini", "Client", "Hostname", msgStr, pathStr)
                            'resolve server new adress transmitted from server
                            m_ProxyObj = Me.m_WcfMngr.GetProxyObj(True, False)
                            retErrMsg = "server adress switched to:  " & msgStr
                        End If
                    Else
                        If msgStr.Trim.Length = 0 Then
                            Dim stngStr As String = toolBox.GetIniVal("config.ini", "Client", "useRemotingIfWcfFails", "y", pathStr)
                            ' "change" asks the caller to switch to the remoting transport. It is
                            ' returned only on the first request and only when
                            ' useRemotingIfWcfFails is "y", which is also its default.
                            If stngStr = "y" And firstReq Then
                                Log.SvrLog.Wrte("--change to Remoting Communication--", False)
                                Return "change"
                            Else
                                showerrorwindow = True
                                System.Threading.Thread.Sleep(7000)
                                m_ProxyObj = Me.m_WcfMngr.GetProxyObj(True, False)
                                retCode = -1
                                Return "-1"
                            End If
                        ElseIf msgStr.Trim <> "msg:" Then
                            retErrMsg = msgStr

                            MsgBox(retErrMsg)
                        End If
                    End If
                    ' Reached after an address offer or a displayed message. It returns retErrMsg,
                    ' which is either the raw exception text, the address-switch notice or the
                    ' downloaded message.
                    retCode = -1
                    Return retErrMsg

                End If
            End SyncLock

        End Try

    End Function

    ''' <summary>
    ''' Sends an ordinary request under the session from the last login. The retry loop and error
    ''' recovery match DoLogin. Here the payload is encrypted with the stored session key instead of
    ''' the server public key, the session string goes with it, and the reply is decrypted with the
    ''' same key. No settings are written.
    ''' </summary>
    Private Function DoEncRequest(ByVal typStr As String, ByVal xmlInStr As String, ByVal procNo As Integer,
                              ByRef retCode As Integer, ByRef showerrorwindow As Boolean, Optional ByRef retErrMsg As String = "", Optional ByVal firstReq As Boolean = False) As String

        Dim retStr As String = ""
        Dim xmlStr As String = xmlInStr
        Dim tries As Integer = 0
        Dim tryCnt As Integer = 0
        Dim pause As Integer = 0
        Dim resetConnection As Integer = 0
        Dim ini As New IniDefaultValues
        Dim retVal As Integer
        Dim toolBox As New Tools
        Dim decXml As String

        Dim localSettings As New My.MySettings
        'get symmetric key
        m_SaveProcNo = procNo
        m_SavexmlInStr = xmlInStr
        ' The key and session string come from settings, so this works only after a DoLogin has
        ' saved them, even from an earlier run of the program.
        m_SymmKey = localSettings.symmKey
        m_SnStr = localSettings.symmSnStr

        xmlStr = toolBox.ComprssStrng(xmlStr)
        Dim crypt As New Cryption
        xmlStr = SymmetricCryption.AES_Encrypt(xmlStr, m_SymmKey)

        Try
            If pause = 0 Then
                Dim pathStr As String = toolBox.GetConfigPath()
                tries = toolBox.GetIniVal("config.ini", "Client", "Message request tries", ini.GetTries2getMessage, pathStr)
                pause = toolBox.GetIniVal("config.ini", "Client", "Message request waiting time(sec.)", ini.GetTime2getMessage, pathStr)
                resetConnection = toolBox.GetIniVal("config.ini", "Client", "resetConnection", ini.GetResetConnection, pathStr)
                ConObjectResetTimer.conObj.timeItv = toolBox.GetIniVal("config.ini", "Client", "resetConnectionSek", ini.GetResetConnectionTime, pathStr)
                If ConObjectResetTimer.conObj.timeItv > 0 Then
                    ConObjectResetTimer.conObj.Start()
                End If
            End If
            Do Until retVal = 1 Or tryCnt >= tries
                If resetConnection > 0 AndAlso m_cnt Mod resetConnection = 0 Then
                    m_ProxyObj = Me.m_WcfMngr.GetProxyObj(True, False)
                End If
                'if oberver condition is set to reset connection
                If ConObjectResetTimer.conObj.needsReset Then
                    m_ProxyObj = Me.m_WcfMngr.GetProxyObj(True, False)
                    If ConObjectResetTimer.conObj.needsReset Then
                        ConObjectResetTimer.conObj.Start()
                    End If
                End If

                Log.SvrLog.Wrte("SEND   procNo: " & procNo.ToString & " xml: " & xmlInStr, False)
                Dim t1 As DateTime = DateTime.Now

                retVal = m_ProxyObj.SymmSyncEncRequest(typStr, xmlStr, procNo, retCode, retStr, m_SnStr)

                If retVal <> 1 Then
                    If retVal = 0 Then 'wait and try again
                        tryCnt += 1
                        If tryCnt < tries Then
                            System.Threading.Thread.Sleep(pause * 1000)
                            ' The request is re-encrypted from xmlInStr because the reply is read
                            ' from xmlStr.
                            xmlStr = xmlInStr
                            xmlStr = toolBox.ComprssStrng(xmlStr)
                            xmlStr = SymmetricCryption.AES_Encrypt(xmlStr, m_SymmKey)
                        End If
                    ElseIf retVal = -1 Then
                        retCode = -1
                        Return retStr
                    ElseIf retVal = -2 Then
                        retCode = -1
                        Return "procNo not found!"
                    ElseIf retVal = -3 Then
                        retCode = -1
                        Return "Server request timeout. Request canceled."
                    ElseIf retVal = -4 Then
                        retCode = -1
                        Return "Encryption failure"
                    ElseIf retVal = -5 Then
                        retCode = -1
                        Return "Server currently not available!"
                    ElseIf retVal = -6 Then
                        retCode = -1
                        Return "Invalid Login"
                    ElseIf retVal = -7 Then
                        retCode = -1
                        Return "Not allowed to login. Too many floating Users active"
                    ElseIf retVal = -8 Then
                        retCode = -1
                        Return "Login encryption failure"
                    ElseIf retVal = -10 Then
                        retCode = -1
                        Return "Your Session was terminated. Please login again."
                    Else
                        retCode = -1
                        Return "-1"
                    End If
                End If
                m_cnt += 1
                Log.SvrLog.Wrte("RETURN procNo: " & procNo.ToString & " retCode: " & retVal & " xml(crypted): " & xmlStr, False)
            Loop
            decXml = xmlStr
            ' An empty reply is treated as failure just as in DoLogin.
            If decXml <> Nothing Then
                ' AES_Decrypt writes the plaintext back into decXml through its ByRef argument. A
                ' False result means an exception occurred, and the call fails with "-1".
                If SymmetricCryption.AES_Decrypt(decXml, m_SymmKey, decXml) Then
                    decXml = toolBox.DecomprssStrng(decXml)
                Else
                    retCode = -1
                    Return "-1"
                End If
            Else
                retCode = -1
                Return "-1"
            End If

            Log.SvrLog.Wrte("RETURN procNo: " & procNo.ToString & " retCode: " & retVal & " xml: " & decXml, False)
            Me.m_SavexmlOutStr = decXml
            Return decXml
        Catch ex As ThreadAbortException
            Log.SvrLog.Wrte("syncEncRequest Thread aborted", False)
            Return "-1"
        Catch ex As Exception
            ' The recovery steps here repeat those in DoLogin, with the same return values.
            Log.SvrLog.Wrte(ex.Message, False)
            retErrMsg = ex.Message()
            SyncLock Me
                If ex.Message.Contains("407") Then
                    Dim pm As New ProxyManager
                    pm.SetProxy(True)
                    showerrorwindow = True
                    retErrMsg = "communication failed: " & ex.Message()
                    retCode = -1
                    m_ProxyObj = Me.m_WcfMngr.GetProxyObj(True, False)
                    Return "-1"
                ElseIf ex.Message.ToLower.Contains("no action header was found") Then
                    retErrMsg = "communication failed: " & ex.Message()
                    retCode = -1
                    Return "-1"
                Else

                    '******** TEST CONNECTION and check for message from server
                    Dim downLdData As New WebCall
                    Dim msgStr As String = ""

                    If ex.Message.Trim.Contains("<HTML>") Or ex.Message.Trim.Contains("<html>") Then
                        '***** try to open html error msg page*****
                        Try
                            Log.SvrLog.Wrte("html exception detected! trying to open with internet explorer", False)
                            Log.SvrLog.WrteHtmlFile(ex.Message.ToString())
                            Dim psi As New ProcessStartInfo("iexplore")
                            psi.Arguments = Environment.CurrentDirectory & "\" & "HtmlErrMsg.html"
                            System.Diagnostics.Process.Start(psi)
                        Catch exh As Exception
                            Log.SvrLog.Wrte("failed to open html file: " & exh.Message(), False)
                        End Try
                    End If

                    'get proxy object
                    If Not ProxyManager.proxyIsSet Then
                        Dim pm As New ProxyManager
                        pm.SetProxy(True)
                    End If


                    Dim pathStr As String = toolBox.GetConfigPath()
                    If Not downLdData.DownloadStringData("http://www.msgserver-one.example/download/inav/downMsg.txt", ProxyManager.proxy, System.Convert.ToInt32(toolBox.GetIniVal("config.ini", "Client", "TestConTimeout", ini.GetTestConTimeout, pathStr)), msgStr) Then
                        If Not downLdData.DownloadStringData("http://www.msgserver-two.example/download/inav/downMsg.txt", ProxyManager.proxy, System.Convert.ToInt32(toolBox.GetIniVal("config.ini", "Client", "TestConTimeout", ini.GetTestConTimeout, pathStr)), msgStr) Then
                            'test connection failed
                            showerrorwindow = True
                            retErrMsg = "Internet connection failed: " & msgStr
                            'sleep and try again
                            System.Threading.Thread.Sleep(500)
                            m_ProxyObj = Me.m_WcfMngr.GetProxyObj(True, False)
                            retCode = -1
                            Return "-1"
                        End If
                    End If
                    'check if reply is ipAdress
                    If toolBox.IsIpAdr(msgStr) Then
                        If MsgBox("switch server address to:  " & msgStr & " ?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                            'save new server address to ini
                            toolBox.SetIniVal("config.ini", "Client", "Hostname", msgStr, pathStr)
                            'resolve server new adress transmitted from server
                            m_ProxyObj = Me.m_WcfMngr.GetProxyObj(True, False)
                            retErrMsg = "server adress switched to:  " & msgStr
                        End If
                    Else
                        If msgStr.Trim.Length = 0 Then
                            Dim stngStr As String = toolBox.GetIniVal("config.ini", "Client", "useRemotingIfWcfFails", "y", pathStr)
                            If stngStr = "y" And firstReq Then
                                Log.SvrLog.Wrte("--change to Remoting Communication--", False)
                                Return "change"
                            Else
                                showerrorwindow = True
                                System.Threading.Thread.Sleep(7000)
                                m_ProxyObj = Me.m_WcfMngr.GetProxyObj(True, False)
                                retCode = -1
                                Return "-1"
                            End If
                        ElseIf msgStr.Trim <> "msg:" Then
                            retErrMsg = msgStr

                            MsgBox(retErrMsg)
                        End If
                    End If
                    retCode = -1
                    Return retErrMsg

                End If
            End SyncLock

        End Try

    End Function


    ''' <summary>
    ''' Builds a one-row table with user name, password, version, a program type fixed at 1 and its
    ''' name. It returns the serialized source text. The method is Shared and touches no instance
    ''' state.
    ''' </summary>
    Public Shared Function CreateLoginXML(ByVal inName As String, ByVal inPw As String, ByVal ver As Integer) As String

        Dim man As New IxsaLix.Data.XML.Manager()
        man.AddTable("info")
        man.AddField("usrnme")
        man.AddField("pw")
        man.AddField("inavvsn")
        man.AddField("progType")
        man.AddField("progTypeName")

        man.AddNew()
        man.ValStr("usrnme") = inName
        man.ValStr("pw") = inPw
        man.ValNum("inavvsn") = ver
        man.ValNum("progType") = 1
        man.ValStr("progTypeName") = "INavPortable"


        Return man.Source

    End Function
End Class
