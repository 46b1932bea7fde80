Imports MsgCompRemObj

''' <summary>
''' The three identifiers in this attribute are the same strings as the ClassId, InterfaceId and
''' EventsId constants below, so a change to one must be made to the other as well.
''' </summary>
<ComClass("859CF3C8-8849-4d2a-92DF-777777777777", "D147E40B-5294-45c5-ACF3-777777777777", "22D6E2C0-1965-4c04-AAFF-000000000000")> _
Public Class ClientInterface


    Public Const ClassId As String = "859CF3C8-8849-4d2a-92DF-777777777777"
    Public Const InterfaceId As String = "D147E40B-5294-45c5-ACF3-777777777777"
    Public Const EventsId As String = "22D6E2C0-1965-4c04-AAFF-000000000000"

    ''' <summary>
    ''' Owner window that ShowRetryMessage passes to ServerErrorDialog; it stays Nothing unless the
    ''' constructor is given one.
    ''' </summary>
    Private meParentForm As System.Windows.Forms.IWin32Window = Nothing
    ''' <summary>
    ''' ShowRetryMessage reads this flag, and several failure paths in SendSyncEncRequest set it
    ''' back to True, so the retry dialog appears after those failures even if a caller had switched
    ''' it off.
    ''' </summary>
    Public ShowErrorWindow As Boolean = True

    Private crypt As New Cryption
    Private sessn As New Session
    Private remtng As New ClientRemoting

    ''' <summary>
    ''' Shared by every instance, so the first instance that connects fills it and later instances
    ''' reuse that connection until a GetRemObj(True) call replaces it.
    ''' </summary>
    Private Shared remObj As MsgCompRemObj.Itf
    ''' <summary>
    ''' Shared count of SyncEncRequest calls across all instances. It starts at 0 and 0 Mod n is 0,
    ''' so the first request in the process already forces a reconnect whenever resetConnection is
    ''' above 0.
    ''' </summary>
    Private Shared cnt As Integer
    ''' <summary>
    ''' Written on every SendSyncEncRequest call; savexmlOutStr receives the decoded reply of the
    ''' last successful call.
    ''' </summary>
    Private saveProcNo As Integer, savexmlInStr As String
    Private savexmlOutStr As String

    Public Sub New(ByVal inParForm As System.Windows.Forms.IWin32Window)
        meParentForm = inParForm
    End Sub


    ''' <summary>
    ''' The return value is either the decoded reply or an error text. On each early failure path
    ''' retCode is set to -1, while on success it holds whatever the server put into it. The request
    ''' is compressed and then encrypted, and the reply is decrypted and then decompressed.
    ''' </summary>
    Public Function SendSyncEncRequest(ByVal typStr As String, ByVal xmlInStr As String, ByVal procNo As Integer, ByRef retCode As Integer, ByRef snStr As String, Optional ByVal tmeout As Integer = 0, Optional ByRef retErrMsg As String = "", Optional ByVal firstReq As Boolean = False) As String

        ' The config-change check runs only on a request the caller marks as first, and only in
        ' portable mode.
        If firstReq And LicenceInfo.LicenceInfo.IsPortable Then
            'check for config changes when first Request is made
            Dim confMng As New ConfigManager
            confMng.Check4ConfigChanges()
        End If

        ' Connects lazily. GetRemObj(False) hands back the cached shared proxy when one exists.
        If remObj Is Nothing Then
            remObj = remtng.GetRemObj(False)
        End If
        If remObj Is Nothing Then
            retCode = -1
            Return ("unable to get remote object, no internet connection?")
        End If

        Dim xmlRetStr As String
        Dim xmlEncStr As String
        Dim tool As New Tools
        Dim isOK As Boolean
        Dim errMsg As String
        Dim cntNot0 As Integer
        Dim reVal As Integer
        Dim iniDef As New IniDefaultValues
        Dim cnfPath As String

        xmlEncStr = xmlInStr
        xmlRetStr = ""
        isOK = False
        cntNot0 = 0
        reVal = 0
        errMsg = ""
        saveProcNo = procNo
        savexmlInStr = xmlInStr
        ' The order matters: compression comes before encryption, and the reply is undone in the
        ' reverse order after the loop.
        xmlEncStr = tool.ComprssStrng(xmlEncStr)
        xmlEncStr = crypt.Encrypt(xmlEncStr, sessn, remObj, errMsg)
        ' Encrypt reports a failed initialisation with the literal "-1". That value is checked
        ' before errMsg is.
        If xmlEncStr = "-1" Then
            retCode = -1
            Return "Init failed"
        End If
        ' Unlike the other failure paths, this one shows a message box and returns Nothing.
        If errMsg <> ("") Then
            ShowErrorMessage(errMsg)
            retCode = -1
            Return Nothing
        End If

        Try
            'config.ini
            Static tries As Integer, timeWait As Integer, resetConEveryXReq As Integer
            If tries = 0 Then
                cnfPath = tool.GetConfigPath
                tries = CInt(tool.GetIniVal("config.ini", "Client", "Message request tries", iniDef.GetTries2getMessage, cnfPath))
                timeWait = CInt(tool.GetIniVal("config.ini", "Client", "Message request waiting time(sec.)", iniDef.GetTime2getMessage, cnfPath))
                resetConEveryXReq = CInt(tool.GetIniVal("config.ini", "Client", "resetConnection", iniDef.GetResetConnection, cnfPath))
                ' The reset timer is started only when the configured interval is positive. The
                ' loop then polls its needsReset flag.
                ConObjectResetTimer.conObj.timeItv = CInt(tool.GetIniVal("config.ini", "Client", "resetConnectionSek", iniDef.GetResetConnectionTime, cnfPath))
                If ConObjectResetTimer.conObj.timeItv > 0 Then
                    ConObjectResetTimer.conObj.Start()
                End If
            End If

            ' The loop ends on a reply of 1 or after tries counted failures. For example, with
            ' tries = 3 and the server answering 0 each time, cntNot0 goes 1, 2, 3, and the wait
            ' happens only after the first two attempts.
            Do Until reVal = 1 Or cntNot0 >= tries
                ' For example, with resetConnection = 10, the proxy is rebuilt when cnt is 0, 10,
                ' 20 and so on.
                If resetConEveryXReq > 0 AndAlso (cnt Mod resetConEveryXReq = 0) Then  ' reset if configured and every xxres request     # Config ini
                    remObj = remtng.GetRemObj(True)
                End If
                If ConObjectResetTimer.conObj.needsReset Then
                    remObj = remtng.GetRemObj(True)
                    ' The timer is restarted only if the flag is still set after reconnecting.
                    If ConObjectResetTimer.conObj.needsReset Then
                        ConObjectResetTimer.conObj.Start()
                    End If
                End If
                Log.SvrLog.Wrte("SEND   procNo: " & procNo.ToString & " xml: " & xmlInStr)
                ' calling Remoting Final
                reVal = remObj.SyncEncRequest(typStr, xmlEncStr, procNo, retCode, crypt.pubKeySvrTme, errMsg, sessn.snStr, "")
                cnt += 1
                Log.SvrLog.Wrte("RETURN procNo: " & procNo.ToString & " retCode: " & reVal & " xml(crypted): " & xmlEncStr)
                ' For -1 and -4, the cached server key is dropped (and, for -4, the session string
                ' as well) and the payload is re-encrypted, so the next attempt starts key
                ' exchange afresh. Each such attempt counts as a try.
                If reVal = -1 Or reVal = -4 Then
                    cntNot0 += 1
                    If reVal = -4 Then
                        sessn.EmptySnStr()
                    End If
                    crypt.EmptyPubKeySvr()
                    xmlEncStr = xmlInStr
                    xmlEncStr = tool.ComprssStrng(xmlEncStr)
                    xmlEncStr = crypt.Encrypt(xmlEncStr, sessn, remObj, errMsg)
                    If xmlEncStr = "-1" Then
                        retCode = -1
                        Return ("unable to get PubKey from Server")
                    End If
                Else
                    ' A 0 result means the request should be tried again after timeWait seconds.
                    ' The wait and the re-encryption are skipped on the last allowed try.
                    If reVal = 0 Then
                        cntNot0 += 1
                        If tries > cntNot0 Then
                            Threading.Thread.Sleep(timeWait * 1000)
                            xmlEncStr = xmlInStr
                            xmlEncStr = tool.ComprssStrng(xmlEncStr)
                            xmlEncStr = crypt.Encrypt(xmlEncStr, sessn, remObj, errMsg)
                        End If
                    Else
                        ' These results abort at once. Because a non-empty errMsg is tested before
                        ' -5, a -5 that arrives with an error text returns that text.
                        If reVal = -2 Then
                            retCode = -1
                            Return ("procNo not found!")
                        ElseIf reVal = -3 Then
                            retCode = -1
                            Return ("Server request timeout. Request canceled.")
                        ElseIf errMsg <> ("") Then
                            retCode = -1
                            Return (errMsg)
                        ElseIf reVal = -5 Then
                            retCode = -1
                            Return ("Server currently not available!")
                        Else
                            ' Any other result code counts as a failed try, with no wait and no
                            ' re-encryption.
                            cntNot0 += 1
                        End If
                    End If
                End If
            Loop
            If reVal <> 1 Then
                retCode = -1
                ' The failure text includes the current encrypted payload, not the plain input.
                Return "communication with server failed after " & tries & " tries returning: '" & xmlEncStr & "'"
            Else
                xmlRetStr = xmlEncStr
                ' VB compares Nothing as an empty string here, so an empty reply also takes the
                ' Else branch, which clears the stored settings and returns "-1".
                If xmlRetStr <> Nothing Then
                    ' decrypt if set
                    xmlRetStr = crypt.Decrypt(xmlRetStr, sessn, remObj, errMsg)
                    'decompress if set in Tools 
                    xmlRetStr = tool.DecomprssStrng(xmlRetStr)
                Else
                    ' clear ini settings
                    Dim mySett As New MySettings
                    mySett.ClearSettings()
                    retCode = -1
                    Return "-1"
                End If
            End If

            Log.SvrLog.Wrte("RETURN procNo: " & procNo.ToString & " retCode: " & reVal & " xml: " & xmlRetStr)
            savexmlOutStr = xmlRetStr
            Return xmlRetStr
        Catch ex2 As Threading.ThreadAbortException
            ' retCode is not set on this path.
            Log.SvrLog.Wrte("syncEncRequest Thread aborted")
            Return ("-1")             ' hope you know what You do, if the remote Side don´t noticed You closed this socket!!!
        Catch ex As Exception

            Log.SvrLog.Wrte(ex.Message)
            retErrMsg = ex.Message
            Dim proxM As ProxyManager

            ' A message containing 407 (the HTTP status for proxy authentication required) leads
            ' to setting the proxy, reconnecting and returning "-1".
            If ex.Message.Contains("407") Then
                proxM = New ProxyManager
                proxM.SetProxy(True)
                ShowErrorWindow = True
                retErrMsg = "communication failed: " & ex.Message
                retCode = -1
                remObj = remtng.GetRemObj(True)
                Return ("-1")
            End If

            Dim wCall As New WebCall
            Dim ipAdr As String = ""
            ' An HTML error body is written to HtmlErrMsg.html and opened in Internet Explorer.
            ' Any failure to open it is only logged.
            If ex.Message.Trim.Contains("<HTML>") Or ex.Message.Trim.Contains("<html>") Then
                Try
                    Log.SvrLog.Wrte("html exception detected! trying to open with internet explorer")
                    Log.SvrLog.WrteHtmlFile(ex.Message.ToString)
                    Dim procStartInf As New ProcessStartInfo("iexplore")
                    procStartInf.Arguments = Environment.CurrentDirectory & "\HtmlErrMsg.html"
                    Process.Start(procStartInf)
                Catch ex2 As Exception
                    Log.SvrLog.Wrte("failed to open html file: " & ex2.Message)
                End Try
            End If

            If Not ProxyManager.proxyIsSet Then
                proxM = New ProxyManager
                proxM.SetProxy(True)
            End If


            cnfPath = tool.GetConfigPath
            ' Connectivity test: the mirror is tried only if the primary download fails (AndAlso),
            ' so the connection is reported as failed only when both fail. ipAdr receives the
            ' downloaded content.
            If Not wCall.DownloadStringData("http://www.msg-primary.example/download/inav/downMsg.txt", ProxyManager.proxy, Convert.ToInt32(tool.GetIniVal("config.ini", "Client", "TestConTimeout", iniDef.GetTestConTimeout, cnfPath)), ipAdr) AndAlso Not wCall.DownloadStringData("http://www.msg-mirror.example/download/inav/downMsg.txt", ProxyManager.proxy, Convert.ToInt32(tool.GetIniVal("config.ini", "Client", "TestConTimeout", iniDef.GetTestConTimeout, cnfPath)), ipAdr) Then
                ShowErrorWindow = True
                retErrMsg = "Internet connection failed: " & ipAdr
                Threading.Thread.Sleep(500)
                remObj = remtng.GetRemObj(True)
                retCode = -1
                Return ("-1")  ' connection failed no internet
            Else
                ' If the downloaded text is an IP address, the user may switch the configured
                ' Hostname to it and reconnect. The method then falls through and returns
                ' retErrMsg.
                If tool.IsIpAdr(ipAdr) Then
                    If MsgBox("switch server address to:  " & ipAdr & " ?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        tool.SetIniVal("config.ini", "Client", "Hostname", ipAdr, cnfPath)
                        remObj = remtng.GetRemObj(True)
                        retErrMsg = "server adress switched to:  " & ipAdr
                    End If
                ElseIf ipAdr.Trim.Length = 0 Then
                    If remObj Is Nothing Then   ' no connection could be established
                        retErrMsg = CInt(CNNERR.REMOBJ_NOT_SET).ToString & ": Connection could not be established"
                    Else
                        retErrMsg = CInt(CNNERR.UNKNOWN).ToString & ": " & ex.Message
                    End If
                    ShowErrorWindow = True
                    Threading.Thread.Sleep(7000)
                    remObj = remtng.GetRemObj(True)
                    retCode = -1
                    Return ("-1")
                ElseIf ipAdr.Trim <> "msg:" Then
                    retErrMsg = ipAdr
                    MsgBox(retErrMsg)
                End If
            End If
            ' On this path retErrMsg may still be the raw exception message set at the top of the
            ' handler.
            retCode = -1
            Return retErrMsg
        End Try
    End Function


    Private Sub ShowErrorMessage(ByVal errMsg As String)
        MsgBox(errMsg)
    End Sub

    ''' <summary>
    ''' Returns the dialog's answer, or False when ShowErrorWindow is off.
    ''' </summary>
    Public Function ShowRetryMessage(ByVal msg As String) As Boolean

        If ShowErrorWindow Then
            Dim srvErrDlg As New ServerErrorDialog(meParentForm)
            Return srvErrDlg.ShowErrorDialog(msg)
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Sends without compression or encryption, and it needs a session string first. Only 0 results
    ''' are retried, and i counts every attempt. The return value is xmlRetStr, which starts as the
    ''' request text.
    ''' </summary>
    Function SendSyncRequest(ByVal typStr As String, ByVal xmlInStr As String, ByVal procNo As Long, ByRef retCode As Long, ByRef snStr As String) As String

        If remObj Is Nothing Then
            remObj = remtng.GetRemObj(False)                    ' nur 1 x verbinden
        End If
        If remObj Is Nothing Then
            retCode = -1
            Return ("unable to get remote object, no internet connection?")
        End If

        Dim xmlRetStr As String
        Dim tool As New Tools
        Dim isOK As Boolean
        Dim cntNot0 As Integer
        Dim reVal As Integer
        Dim errMsg As String
        Dim iniDef As New IniDefaultValues
        Dim cnfPath As String
        Dim i As Integer
        Dim tries As Integer
        Dim timeWait As Integer

        xmlRetStr = xmlInStr
        isOK = False
        cntNot0 = 0
        reVal = 0

        cnfPath = tool.GetConfigPath
        tries = CInt(tool.GetIniVal("config.ini", "Client", "Message request tries", iniDef.GetTries2getMessage, cnfPath))
        timeWait = CInt(tool.GetIniVal("config.ini", "Client", "Message request waiting time(sec.)", iniDef.GetTime2getMessage, cnfPath))
        errMsg = ""

        ' The session string is handed back to the caller through the ByRef snStr. A new one is
        ' requested only when the cached one is empty.
        snStr = sessn.snStr
        If snStr = "" Then
            snStr = sessn.GetSnStr(remObj, "0", errMsg)
        End If
        If snStr = "" Then
            retCode = -1
            Return ("unable to get SessionString: " & errMsg)
        End If
        ' i is never assigned before this point and relies on VB's default value of 0.
        Do Until reVal = 1 Or i >= tries
            reVal = remObj.SyncRequest(typStr, xmlRetStr, procNo, retCode, errMsg, snStr)
            If reVal = 0 Then
                ' Unlike SendSyncEncRequest, this sleeps even after the final attempt.
                Threading.Thread.Sleep(timeWait * 1000)
            ElseIf reVal = -2 Then
                retCode = -1
                Return ("procNo not found!")
            ElseIf reVal = -3 Then
                retCode = -1
                Return ("Server request timeout. Request canceled.")
            ElseIf reVal = -5 Then
                retCode = -1
                Return ("Server currently not available!")
            End If
            i += 1
        Loop
        If reVal <> 1 Then
            retCode = -1
            Return ("SyncRequest failed!")


        End If
        Return xmlRetStr

    End Function
End Class
