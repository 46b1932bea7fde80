' Sends a numbered server process with an XML request through a shared IMessageComp client and
' hands back the reply string and result id. Every public entry point funnels into
' ExecuteServerProcess, which builds the client on first use after SetProxy has set the global
' proxy. Process numbers registered with SetInternServerServices go to the object given to
' SetInternServerObject instead, so that object must be set before such a process runs. A 407
' error opens the proxy dialog and retries. Any other failure switches the shared client to the
' other transport for the next call and rethrows.
Imports System.Collections.Generic

Imports MessageCompClient
Imports IxsaLix.Diagnostics
Public Class SimpleInterface
    ''' <summary>
    ''' Created lazily by the first ExecuteServerProcess call and replaced there after a failed
    ''' call. Shared by every caller in the process.
    ''' </summary>
    Private Shared msgCmp As IMessageComp
    Private Shared internMsgCmp As IMessageComp
    ''' <summary>
    ''' Used as a set: only the keys (process numbers) matter, and every value is Nothing.
    ''' </summary>
    Private Shared g_UseInternProxy As Dictionary(Of Integer, Object)

    ''' <summary>
    ''' Each call replaces the whole set. A duplicate number makes Dictionary.Add throw
    ''' ArgumentException, leaving the set holding only the numbers before it.
    ''' </summary>
    Public Shared Sub SetInternServerServices(ByVal procNo() As Integer)
        g_UseInternProxy = New Dictionary(Of Integer, Object)
        For Each proc As Integer In procNo
            g_UseInternProxy.Add(proc, Nothing)
        Next
    End Sub

    ''' <summary>
    ''' Returns False until SetInternServerServices has been called. Unlike the routing in
    ''' ExecuteServerProcess, it tests the value as given, without the test-server offset or Mod
    ''' 200.
    ''' </summary>
    Public Shared Function UseInternProxy(ByVal type As ServerObject.Type) As Boolean
        If g_UseInternProxy Is Nothing Then Return False
        Return g_UseInternProxy.ContainsKey(type)
    End Function

    Public Shared Sub SetInternServerObject(ByVal msgc As IMessageComp)
        internMsgCmp = msgc
    End Sub

    Public Shared Sub SetInternServerOptions(ByVal inOpt As Integer, ByVal strOpt As String)
        If inOpt = 1 Then
        End If
    End Sub
    ''' <summary>
    ''' Same call path as ExecuteProcessF, but the result id is discarded and only the reply string
    ''' is returned.
    ''' </summary>
    Public Shared Function GetServerResponseF(ByVal procNo As ServerObject.Type, ByVal inXML As String, Optional ByVal firstReq As Boolean = False) As String
        Dim response As String = ""
        Dim resultId As Long = 0
        ExecuteProcessF(procNo, inXML, response, resultId, firstReq)
        Return response
    End Function
    Public Shared Function GetServerResponse(ByVal procNo As ServerObject.Type, ByVal inXML As String) As String
        Dim response As String = ""
        Dim resultId As Long = 0
        ExecuteProcess(procNo, inXML, response, resultId)
        Return response
    End Function

    ''' <summary>
    ''' The three-argument overload discards the result id. Both overloads pass forceCall and
    ''' firstReq as False.
    ''' </summary>
    Public Shared Function ExecuteProcess(ByVal procNo As ServerObject.Type, ByVal inXML As String, ByRef outResult As String) As Boolean
        Dim resultId As Long = 0
        Return ExecuteServerProcess(procNo, inXML, outResult, resultId, False, False)
    End Function
    Public Shared Function ExecuteProcess(ByVal procNo As ServerObject.Type, ByVal inXML As String, ByRef outResult As String, ByRef outRetId As Long) As Boolean
        Return ExecuteServerProcess(procNo, inXML, outResult, outRetId, False, False)
    End Function
    ''' <summary>
    ''' Instance method that casts a Long process number to ServerObject.Type. firstReq is passed
    ''' through, so the portable config check can run.
    ''' </summary>
    Public Function ExecuteProcessINav(ByVal procNoIn As Long, ByVal inXML As String, ByRef outResult As String, ByRef outRetId As Long, Optional ByVal silent As Boolean = False, Optional ByVal firstReq As Boolean = False) As Boolean
        Return ExecuteServerProcess(CType(procNoIn, ServerObject.Type), inXML, outResult, outRetId, False, firstReq)
    End Function
    Public Shared Function ExecuteProcessF(ByVal procNo As ServerObject.Type, ByVal inXML As String, ByRef outResult As String, ByRef outRetId As Long, Optional ByVal firstReq As Boolean = False) As Boolean
        Return ExecuteServerProcess(procNo, inXML, outResult, outRetId, True, firstReq)
    End Function
    ''' <summary>
    ''' Passes firstReq True, so in portable mode every call here checks for config changes first.
    ''' </summary>
    Public Function ExecuteProcessImmediate(ByVal procNo As ServerObject.Type, ByVal inXML As String, ByRef outResult As String, ByRef outRetId As Long) As Boolean
        Return ExecuteServerProcess(procNo, inXML, outResult, outRetId, True, True)
    End Function

    ''' <summary>
    ''' Returns True or throws; no path returns False, so callers see failures as exceptions. The
    ''' reply and id are written to outResult and outRetId.
    ''' </summary>
    Private Shared Function ExecuteServerProcess(ByVal procNo As ServerObject.Type, ByVal inXML As String, ByRef outResult As String, ByRef outRetId As Long, ByVal forceCall As Boolean, Optional ByVal firstReq As Boolean = False) As Boolean
        ' SetProxy runs before the client is built so the first call already uses the configured
        ' proxy. The portable flag is only read here, so changing it later does not replace an
        ' existing client.
        If msgCmp Is Nothing Then
            SetProxy()
            If LicenceInfo.LicenceInfo.IsPortable Then
                msgCmp = New MessageCompClient.WcfMsgCompSymetric
            Else
                msgCmp = New MessageCompClient.WcfMsgComp
            End If
        End If

        ' The local copy keeps the client that is actually used, so the Catch can test its type
        ' even after msgCmp has been replaced.
        Dim l_msgCmp As IMessageComp = msgCmp
        ' Test-server mode shifts the number by 2000, e.g. process 5 is sent as 2005.
        If INavOptions.ExtendedInterface.Default.GoToTestServer Then
            procNo += 2000
        End If

        Dim oRes As MessageCompResponse
        Dim bRes As Boolean
        Dim lProcCount As Integer = 0
        bRes = False
        Log.Write("Vor" & GetProcNo(procNo, lProcCount, True))
        Dim l_portable As Boolean = False

        ' Only in portable mode, and only when the caller marks the request as a first request.
        If firstReq And LicenceInfo.LicenceInfo.IsPortable Then
            Dim cfgManager As New MsgCompClient.ConfigManager
            cfgManager.Check4ConfigChanges()
        End If

        Try
            ' Taking Mod 200 makes shifted numbers match their registered base: 2005 Mod 200 = 5,
            ' so process 5 is still routed to the intern object under test-server mode. If no
            ' intern object was set, this call fails and goes to the Catch.
            If (Not g_UseInternProxy Is Nothing) AndAlso g_UseInternProxy.ContainsKey(procNo Mod 200) Then
                oRes = internMsgCmp.ExecuteProcess(CInt(procNo), inXML)
            Else
                oRes = l_msgCmp.ExecuteProcess(CInt(procNo), inXML)
            End If
        Catch ex As Exception
            ' A 407 message shows the proxy dialog modally and retries with the same arguments.
            ' The retry repeats for as long as 407 keeps coming back.
            If ex.Message.Contains("407") Then
                Log.Write("Error 407, Proxy problem?")
                Log.Write(ex.Message)
                Dim formPr As New WcfClient.FormInsertProxyInfo
                formPr.ShowDialog()

                Return ExecuteServerProcess(procNo, inXML, outResult, outRetId, forceCall, firstReq)

            Else
                ' Swaps transports for the next call: a failed RemotingCompUnencrypted is replaced
                ' by WcfMsgCompUnencrypted, and any other client by RemotingCompUnencrypted. The
                ' error is still rethrown to this caller.
                If TypeOf l_msgCmp Is RemotingCompUnencrypted Then
                    Log.Write(".Net Remoting call failed")
                    msgCmp = New WcfMsgCompUnencrypted
                    SetProxy()
                Else
                    Log.Write("WCF call failed")
                    msgCmp = New RemotingCompUnencrypted
                    SetProxy()
                End If

                Log.Write(ex.Message)
                Throw ex
            End If
        End Try

        ' Reached only when ExecuteProcess returned without throwing.
        outResult = oRes.ReturnStr
        outRetId = oRes.ReturnId
        Log.Write("Nach" & GetProcNo(procNo, lProcCount, True))
        Return True
    End Function

    ''' <summary>
    ''' Starts from the current user's system proxy, then overrides it with the proxy from the user
    ''' options only if that proxy passes a test request.
    ''' </summary>
    Public Shared Sub SetProxy()
        'Set it to the proxy of the current user
        ProxyConfig.SetGlobalProxy(System.Net.WebRequest.GetSystemWebProxy)

        'Check if proxy info is set in the user options and if so test and set this proxy config
        Dim msg As String = "" : Dim type As Integer = 0
        Dim pc As ProxyConfig = INavOptions.ProxyConfig.GetProxyOptions(msg, type)
        ' A proxy counts as configured when either the address or the user name is non-empty.
        ' Otherwise the system proxy set above stays active.
        If Not String.IsNullOrEmpty(pc.Adress) Or Not String.IsNullOrEmpty(pc.UserName) Then
            pc.UseProxy = True
            Try
                ' On a failed test, the system proxy from the first step stays in effect.
                If ProxyConfig.TestProxy("http://www.updates.example/download/inav/downMsg.txt", pc.GetProxy) Then
                    ProxyConfig.SetGlobalProxy(pc)
                End If
            Catch ex As Exception
                ' On 407 the user is asked for proxy data and the whole setup runs again. Other
                ' errors are only logged.
                If ex.Message.Contains("407") Then
                    Log.Write("Error 407, Proxy problem?")
                    Log.Write(ex.Message)
                    Dim formPr As New WcfClient.FormInsertProxyInfo
                    formPr.ShowDialog()
                    SetProxy()
                Else
                    Log.Write(ex.Message)
                End If
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Builds the log tag. With a name, a value 2005 that has no enum member prints as "
    ''' 2005(2005):0 ", because Enum.ToString falls back to the number. Without a name it prints as
    ''' " 2005:0 ".
    ''' </summary>
    Private Shared Function GetProcNo(ByVal procNo As ServerObject.Type, ByVal inProcCount As Integer, ByVal bWithName As Boolean) As String
        If bWithName Then
            Return " " & procNo.ToString & "(" & Convert.ToInt32(procNo).ToString & "):" & inProcCount.ToString & " "
        Else
            Return " " & Convert.ToInt32(procNo).ToString & ":" & inProcCount.ToString & " "
        End If
    End Function

    ''' <summary>
    ''' Only affects which client is created while msgCmp is still Nothing.
    ''' </summary>
    Public Shared Sub SetPortable(p1 As Boolean)
        LicenceInfo.LicenceInfo.IsPortable = p1
    End Sub
End Class
