' Runs numbered server processes by sending XML through a lazily created ClientInterface, and
' returns the response text together with a result id where 0 means success. ExecuteProcess is the
' entry point. Most process numbers go straight to ExecuteProcessInQueue, which repeats failed
' calls through error dialogs and calls SendRequest, and SendRequest loops until the server
' returns something other than "-1". Processes 119 and 120 also pass through a request list of up
' to eight records shared by all instances. An identical request that is already answered, or is
' answered by another thread while this one waits, is served from that list, and process 50
' empties it.
#Region " Imports "

Imports System.Security.Cryptography
Imports System.Environment
Imports System.Linq

Imports IxsaLix

#End Region

<Runtime.InteropServices.ComVisible(False)> Public Class SimpleInterface
    Implements IMessageComp

#Region " Sub-Class "

    ''' <summary>
    ''' Holds one request and its outcome, shared by two threads: TH_SendRequest fills ResXML, and
    ''' TH_ShowCancelDialog sets RetId, plus ResXML when the user cancels.
    ''' </summary>
    Private Class ServerRequestType

        Public ProcNo As Long = 0
        Public ReqXML As String = ""
        Public ResXML As String = ""
        Public RetId As Long = 0

        Public Sub New(ByVal inProcNo As Long, _
                       ByVal inXML As String)

            ProcNo = inProcNo
            ReqXML = inXML

        End Sub

    End Class

#End Region

#Region " Members "
    ''' <summary>
    ''' Shared by every instance and created on first use. Each entry is the text
    ''' "state|procNo|xml|result|retId", with state 0 for pending and 1 for answered; for example,
    ''' "1|119|&lt;q/&gt;|&lt;r/&gt;|0" is an answered 119 request. It is read and changed only
    ''' while reqLstLock is held.
    ''' </summary>
    Private Shared reqLst As ArrayList
    Private Shared ReadOnly reqLstLock As New Object
    Private svrMsgComp As ClientInterface = Nothing
    Private wndCancelDialog As ServerErrorDialog = Nothing
    Private thCncl As System.Threading.Thread = Nothing
    Private thRqst As System.Threading.Thread = Nothing
    Private meShowErrorWindow As Boolean = True
    Private meShowWaitWindow As Boolean = True
    Private meExecuteLock As System.Threading.Mutex = New System.Threading.Mutex
    Private meParentForm As IWin32Window = Nothing
    ''' <summary>
    ''' Seconds for the cancel dialog, copied from abortTmeout just before a listed 119/120 request
    ''' goes to the server.
    ''' </summary>
    Private tmeout As Integer
#End Region

#Region " Constructor "

    Public Sub New()

        Log.SvrLog.Init()

    End Sub

#End Region

#Region " Interface Properties "

    Public Property ParentForm() As IWin32Window Implements IMessageComp.ParentForm

        Get
            Return meParentForm
        End Get
        Set(ByVal value As IWin32Window)
            meParentForm = value
        End Set
    End Property

    ''' <summary>
    ''' True when the user wants to see the standard wait dialog, else false. Default=True.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ShowWaitWindow() As Boolean Implements IMessageComp.ShowWaitWindow

        Get
            Return meShowWaitWindow
        End Get
        Set(ByVal Value As Boolean)
            meShowWaitWindow = Value
        End Set

    End Property

    Public Property ShowErrorWindow() As Boolean Implements IMessageComp.ShowErrorWindow

        Get
            Return Me.meShowErrorWindow
        End Get
        Set(ByVal value As Boolean)
            Me.meShowErrorWindow = value
        End Set

    End Property

#End Region

#Region " Interface-Property 'ServerResponse' "

    ''' <summary>
    ''' Created on first access with the parent form set at that moment; assigning ParentForm
    ''' afterwards does not reach an existing ClientInterface.
    ''' </summary>
    Private ReadOnly Property Server() As ClientInterface
        Get
            If svrMsgComp Is Nothing Then
                svrMsgComp = New ClientInterface(meParentForm)
            End If

            Return svrMsgComp
        End Get

    End Property

#End Region

#Region " Methode 'GetServerValue' "

    ''' <summary>
    ''' Returns whatever text the call left in outResult, which on failure is an error message
    ''' rather than XML; the success flag and the id are discarded.
    ''' </summary>
    Public Function GetServerResponse(ByVal procNo As Integer, _
                                      ByVal inXML As String) As String

        Dim retStr As String = ""
        Dim outRetId As Long = 0

        ExecuteProcess(procNo, inXML, retStr, outRetId)

        Return retStr

    End Function

#End Region

#Region " Method 'ExecuteProcess' "

    ''' <summary>
    ''' Executes the requested server-process and waits for its response.
    ''' </summary>
    ''' <param name="procNo">The requested server-process</param>
    ''' <param name="inXML">The XML-string for the process</param>
    ''' <param name="outResult">A reference to a string value, which will 
    ''' contain the servers XML-response after the methode has returned.</param>
    ''' <param name="outRetId">A Long type variable reference which needs to 
    ''' be defined in the calling code.</param>
    ''' <param name="abortTmeout">Time after request should abortet (in sec.)</param>
    ''' <param name="force2LoadFromSvr">Default = false (procNo 119 is in the req-list, result will be returned from list), 
    ''' true: new allways requst</param>
    ''' <returns>True if the server could succesfully be called</returns>
    ''' <remarks>This function blocks the code until a response from the server is returned.</remarks>
    Public Function ExecuteProcess(ByVal procNo As Integer, _
                                   ByVal inXML As String, _
                                   ByRef outResult As String, _
                                   Optional ByRef outRetId As Long = 0, _
                                   Optional ByVal abortTmeout As Integer = 0, _
                                   Optional ByVal force2LoadFromSvr As Boolean = False) As Boolean

        ' Forwards to the Long overload with a count of -1; with the defaults, abortTmeout is 0
        ' and the 119/120 list may be used.
        Return ExecuteProcess(procNo, -1, inXML, outResult, outRetId, abortTmeout, force2LoadFromSvr)

    End Function

#End Region

#Region " Methode 'ExecuteProcess' "

    ''' <summary>
    ''' Executes the process and returns result/outputXML and log-id in one step and thread
    ''' </summary>
    ''' <returns>True if the call returned successfull or false on error</returns>
    ''' <remarks></remarks>
    Public Function ExecuteProcess1(ByVal procNo As Integer, _
                                    ByVal tmpProcCount As Integer, _
                                    ByVal inXML As String, _
                                    ByRef outResult As String, _
                                    ByRef outRetId As Long, _
                                    ByVal meCancelDialogTimeS As Integer, _
                                    ByVal forceCall As Boolean) As Boolean Implements IMessageComp.ExecuteProcess

        ' The Integer procNo widens to Long, so this selects the main overload below rather than
        ' calling itself.
        Return ExecuteProcess(procNo, tmpProcCount, inXML, outResult, outRetId, meCancelDialogTimeS, forceCall)

    End Function
    Public Function ExecuteProcess(ByVal procNo As Long, _
                                   ByVal procCount As Integer, _
                                   ByVal inXML As String, _
                                   ByRef outResult As String, _
                                   Optional ByRef outRetId As Long = 0, _
                                   Optional ByVal abortTmeout As Integer = 0, _
                                   Optional ByVal force2LoadFromSvr As Boolean = False) As Boolean

        Dim retBool As Boolean = False
        Dim xmlIndxItm As Integer = 0
        Dim reqsCount As Integer = 8
        Dim xmlProcStr As String = ""
        Dim xmlRetProcNo As Long = 0
        Dim xmlOutput As String = ""
        Dim xmlRetId As Long = 0


        SyncLock reqLstLock
            If reqLst Is Nothing Then reqLst = New ArrayList

            ' Lösche liste wenn anmelden aufgerufen wird
            If procNo = 50 Then
                reqLst.Clear()
            End If
        End SyncLock

        ' Wenn procNo 119 / 120 in der Liste gefunden wird
        ' liefere Rückmeldung sofort zurück (egal ob noch nicht beantwortet)
        If (procNo = 119 _
            Or procNo = 120) _
            And force2LoadFromSvr = False Then

            SyncLock reqLstLock
                Try

                    ' Scans from oldest to newest. The first answered entry whose text starts with
                    ' "1|procNo|inXML|" is used.
                    While xmlIndxItm <= reqLst.Count - 1
                        ' The prefix ends with the "|" after inXML, so an entry whose XML merely
                        ' begins with inXML does not match.
                        If reqLst(xmlIndxItm).ToString.StartsWith("1|" & CStr(procNo) & "|" & inXML & "|") Then
                            GetReqLstValues(reqLst, xmlIndxItm, xmlRetProcNo, xmlProcStr, xmlOutput, xmlRetId)
                            ' Only a nonempty result with id 0 is returned from the list, so
                            ' outRetId comes back as 0.
                            If xmlOutput.ToString <> "" And xmlRetId = 0 Then

                                outResult = xmlOutput
                                outRetId = xmlRetId

                                Return True

                            Else
                                ' Moving the index past the end stops the scan. An answered entry
                                ' with an empty result or a nonzero id is not served from the
                                ' cache, so the request goes to the server.
                                xmlIndxItm = reqLst.Count + 1
                            End If
                        Else
                            xmlIndxItm = xmlIndxItm + 1
                        End If
                    End While

                Catch ex As Exception
                    Return False
                End Try

                ' The pending record stores whatever outResult and outRetId hold on entry, not a
                ' server result; those values are what later steps serve if this record is marked
                ' answered without a server call.
                reqLst.Add("0|" + CStr(procNo) + "|" + inXML + "|" + outResult + "|" + CStr(outRetId))

                ' With eight entries already present, a ninth add drops index 0, the oldest entry.
                If reqLst.Count > reqsCount Then
                    reqLst.RemoveAt(0)
                End If
            End SyncLock

            ' Only one request per instance reaches the server call at a time, and the shared
            ' list is read and changed only under the shared lock, always taken after Me.
            SyncLock Me
            SyncLock reqLstLock

                ' Finds the oldest pending entry of any process number. The branches below return
                ' at the first one found, so if none is pending the call returns False.
                xmlIndxItm = 0

                Try
                    While xmlIndxItm <= reqLst.Count - 1
                        If reqLst(xmlIndxItm).ToString().StartsWith("0|") Then

                            'procNo: 119 vorherige löschen außer die eine, die als erstes kam
                            If xmlIndxItm > 0 And (GetReqLstValCnt(reqLst, "0|119") > 1) Then
                                Dim xmlIndx As Integer = GetReqLstValNewestIndx(reqLst, "0|119") - 1
                                While xmlIndx <= reqLst.Count - 1 And xmlIndx >= 0

                                    If reqLst(xmlIndx).ToString().StartsWith("0|119") Then
                                        reqLst(xmlIndx) = "1" & reqLst(xmlIndx).ToString().Substring(1, reqLst(xmlIndx).ToString().Length - 1)
                                    End If
                                    xmlIndx = xmlIndx - 1
                                End While
                            End If

                            ' The newest entry containing "procNo|inXML" decides. If another
                            ' caller's server call answered it while this caller waited for the
                            ' locks, no server call is made.
                            If Not IsReqLstValAnswered(CInt(procNo), inXML) Then
                                tmeout = abortTmeout
                                ' The server call runs while both locks are held, so other 119/120
                                ' callers wait until it returns, even those that would be served
                                ' at the first list check.
                                retBool = ExecuteProcessInQueue(CInt(procNo), inXML, outResult, outRetId, False)
                                ' Marks every still-pending entry for the same process and XML as
                                ' answered with this result and id, newest first, so callers
                                ' queued behind this one take it from the list. Each pass replaces
                                ' one match, which ends the loop.
                                While GetReqLstValNewestIndx(reqLst, "0|" + CStr(procNo) + "|" + inXML) <> -1
                                    reqLst(GetReqLstValNewestIndx(reqLst, "0|" + CStr(procNo) + "|" + inXML)) = "1|" + CStr(procNo) + "|" + inXML + "|" + outResult + "|" + CStr(outRetId)
                                End While

                                Return retBool

                            Else
                                Dim answIndx As Integer = GetReqLstValNewestIndx(reqLst, "1|" + CStr(procNo) + "|" + inXML + "|")
                                ' Uses the newest answered entry for this request and returns True
                                ' only if its stored id is 0. When there is no such entry, or its
                                ' result is empty, the call returns False and outResult is left as
                                ' it was.
                                If answIndx <> -1 AndAlso GetReqLstValues(reqLst, answIndx, xmlRetProcNo, xmlProcStr, xmlOutput, xmlRetId) AndAlso xmlOutput <> "" Then
                                    outResult = xmlOutput
                                    outRetId = xmlRetId
                                    retBool = (xmlRetId = 0)
                                End If
                                Return retBool

                            End If

                        End If

                        xmlIndxItm = xmlIndxItm + 1
                    End While
                Catch ex As Exception
                    Return False
                End Try

            End SyncLock
            End SyncLock

            Return retBool
        Else

            ' Other process numbers, and 119/120 calls with force2LoadFromSvr set, bypass the
            ' list; SyncLock Me still allows only one call per instance at a time.
            SyncLock Me
                Return ExecuteProcessInQueue(CInt(procNo), inXML, outResult, outRetId, False)
            End SyncLock

        End If

    End Function

    ' Hilfsfunktionen:
    ' GetReqLstValues(reqLst)
    ' GetReqLstValCnt(reqLst, string findStr) - zählt values, die mit "string" anfangen
    ' GetReqLstValNewestIndx(reqLst, string findStr) - Gibt zuletzt dazu gekommen index zurück, welcher mit "string" anfängt
    ' => sonst -1
    Private Function GetReqLstValues(ByVal reqLst As ArrayList, _
                                        ByVal index As Integer, _
                                        ByRef procNo As Long, _
                                        ByRef xml As String, _
                                        ByRef outResult As String, _
                                        ByRef outRetId As Long) As Boolean

        Dim reqLstItm() As String = Nothing

        Try

            ' Splits one record into its five fields: "1|119|<q/>|<r/>|0" yields procNo 119, xml
            ' "<q/>", result "<r/>" and id 0. A record with fewer than five fields returns False
            ' and the list is kept.
            reqLstItm = reqLst(index).ToString().Split("|"c)

            If reqLstItm.Length <> 5 Then
                ' A "|" inside the XML or result gives more than five fields. That empties the
                ' whole cache, and the entry is not parsed.
                If reqLstItm.Length > 5 Then ' Falls xml einen string "|" enthält
                    reqLst.Clear()
                End If
                Return False
            End If

            procNo = Convert.ToInt32(reqLstItm(1))
            xml = reqLstItm(2)
            outResult = reqLstItm(3)
            ' The id is parsed as Int32. Non-numeric or out-of-range text returns False through
            ' the Catch, after procNo, xml and outResult have already been overwritten.
            outRetId = Convert.ToInt32(reqLstItm(4))

        Catch ex As Exception
            Return False
        End Try

        Return True

    End Function

    Private Function GetReqLstValCnt(ByVal reqLst As ArrayList, _
                                     ByVal val As String) As Integer
        ' Counts entries that start with val; the test is a plain prefix, so "0|119" also counts
        ' "0|1190|...". An exception stops the count and returns the number counted so far.
        Dim counter As Integer = 0
        Dim xmlItm As Integer = reqLst.Count - 1

        Try


            While xmlItm >= 0

                If reqLst(xmlItm).ToString().StartsWith(val) Then
                    counter = counter + 1
                End If
                xmlItm = xmlItm - 1
            End While

        Catch ex As Exception
        End Try

        Return counter

    End Function

    Private Function GetReqLstValNewestIndx(ByVal reqLst As ArrayList, _
                                            ByVal val As String) As Integer
        ' Searches from the end, so the most recently added matching entry wins; returns -1 when
        ' nothing starts with val or on an exception.
        Dim xmlItm As Integer = reqLst.Count - 1

        Try


            While xmlItm >= 0

                If reqLst(xmlItm).ToString().StartsWith(val) Then
                    Return xmlItm
                End If
                xmlItm = xmlItm - 1
            End While

        Catch ex As Exception
        End Try

        Return -1

    End Function

    Private Function IsReqLstValAnswered(ByVal procNo As Integer, _
                                         ByVal xml As String) As Boolean

        ' Expects reqLst to exist and reqLstLock to be held, as at its one call site. It uses
        ' Contains rather than a prefix test, and only the newest entry containing "procNo|xml"
        ' counts: True if that entry starts with "1", otherwise False, which is also the result
        ' when nothing matches.
        Dim xmlIndxItm As Integer = reqLst.Count - 1

        Try

            While xmlIndxItm >= 0

                If reqLst(xmlIndxItm).ToString().Contains(CStr(procNo) & "|" & xml) Then
                    If reqLst(xmlIndxItm).ToString().StartsWith("1") Then
                        Return True
                    Else
                        Return False
                    End If
                End If

                xmlIndxItm = xmlIndxItm - 1
            End While

        Catch ex As Exception

        End Try

        Return False

    End Function


    Public Function ExecuteProcessInQueue(ByVal procNo As Integer, _
                                          ByVal inXML As String, _
                                          ByRef outResult As String, _
                                          ByRef outRetId As Long, _
                                          ByVal firstReq As Boolean) As Boolean Implements IMessageComp.ExecuteProcessInQueue

        Try

            ' Loops while the error dialog asks for another attempt. Id 0 ends the loop with True
            ' and the server text; any other id ends it with False and a nonempty message,
            ' "Unknown error" when the server gave none.
            Dim reqReturn As Boolean = True
            Dim retBool As Boolean = False

            While reqReturn

                outResult = SendRequest(procNo, inXML, outRetId, firstReq)

                If outRetId = 0 Then
                    retBool = True
                    reqReturn = False
                Else

                    If outResult Is Nothing Then
                        outResult = ""
                    End If

                    If outResult.Trim.Length = 0 Then
                        outResult = "Unknown error"
                    End If

                    retBool = False

                    If meShowErrorWindow = True Then
                        ' A user cancellation never shows the error dialog, and with
                        ' ShowErrorWindow off the first failure is final.
                        If outRetId = CNNERR.USER_CANCEL Then
                            reqReturn = False
                        Else
                            reqReturn = ShowErrorDialog(outResult)
                        End If
                    Else
                        reqReturn = False
                    End If

                End If

            End While

            Return retBool

        Catch ex As Exception
            ' A local exception is reported as id -9009, with its message in outResult.
            outRetId = -9009
            outResult = "Local error (" & ex.Message & ")"
            Return False
        End Try

    End Function

    Private Function SendRequest(ByVal procNo As Long, _
                                  ByVal inXML As String, _
                                  ByRef outRetId As Long, _
                                  Optional ByVal firstReq As Boolean = False) As String

        ' retSession "-1" means try again. From the third attempt on, every third attempt calls
        ' ShowRetryMessage before sending; if it returns False, the loop stops and the text it
        ' left in retValue is returned. So attempts 1 and 2 send directly, and attempt 3 asks
        ' first.
        Dim retSession As String = "-1"
        Dim retValue As String = ""
        Dim reqTry As Integer = 0

        Try
            ' Turns off the ClientInterface's own error window so that failures come back here and
            ' are shown, if at all, by ExecuteProcessInQueue.
            Server().ShowErrorWindow = False

            While retSession = "-1"

                reqTry = reqTry + 1

                If reqTry Mod 3 = 0 Then
                    If Server().ShowRetryMessage(retValue) = False Then
                        retSession = retValue
                        Exit While
                    End If
                End If

                retSession = Server().SendSyncEncRequest("SrchObj", inXML, procNo, outRetId, "", 0, retValue, firstReq)

            End While

            Return (retSession)

        Catch ex As System.Threading.ThreadAbortException
        Catch ex2 As Exception
            ' Any other exception gives id -9009 and an empty result.
            outRetId = -9009
        End Try

        Return ""

    End Function

    Private Sub TH_SendRequest(ByVal inReq As ServerRequestType)

        ' Uses the same retry loop as SendRequest but reads from and writes to the shared
        ' ServerRequestType, so another thread can see the outcome. Once the response arrives, it
        ' closes the cancel dialog if one is open.
        Dim retSession As String = "-1"
        Dim retValue As String = ""
        Dim reqTry As Integer = 0

        Try

            Server().ShowErrorWindow = False

            While retSession = "-1"

                reqTry = reqTry + 1

                If reqTry Mod 3 = 0 Then
                    If Server().ShowRetryMessage(retValue) = False Then
                        retSession = retValue
                        Exit While
                    End If
                End If

                retSession = Server().SendSyncEncRequest("SrchObj", _
                                                         inReq.ReqXML, _
                                                         inReq.ProcNo, _
                                                         inReq.RetId, "", 0, retValue, False)
            End While

            inReq.ResXML = retSession

            HideCancelDialog()

        Catch ex As System.Threading.ThreadAbortException
        Catch ex2 As Exception
        End Try

    End Sub

    Private Sub TH_ShowCancelDialog(ByVal inReq As ServerRequestType)

        ' Works on the same inReq as TH_SendRequest. A True result from the dialog sets RetId to
        ' CNNERR.UNKNOWN; otherwise the request is marked cancelled by the user and thRqst is
        ' passed to IxsaLix.Threading.Thread.Kill.
        Try

            If ShowCancelDialog() Then
                inReq.RetId = CNNERR.UNKNOWN
            Else
                inReq.RetId = CNNERR.USER_CANCEL
                inReq.ResXML = "Cancelled by User"
                IxsaLix.Threading.Thread.Kill(thRqst)
            End If

            ' Cleared after the dialog returns, so that HideCancelDialog no longer reaches a
            ' closed window.
            wndCancelDialog = Nothing

        Catch ex2 As System.Threading.ThreadAbortException
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' The dialog's result decides whether ExecuteProcessInQueue sends the request again: True
    ''' repeats it.
    ''' </summary>
    Private Function ShowErrorDialog(ByVal inMsg As String) As Boolean

        Dim wndMsg As New ServerErrorDialog(Me.meParentForm)

        Return wndMsg.ShowErrorDialog(inMsg)

    End Function

    Private Function ShowCancelDialog() As Boolean

        ' Kept in wndCancelDialog so that HideCancelDialog, called from the request thread, can
        ' close it. tmeout is in seconds and is passed in milliseconds, so 30 becomes 30000.
        wndCancelDialog = New ServerErrorDialog(Me.meParentForm)

        Return wndCancelDialog.ShowCancelDialog((tmeout * 1000))

    End Function

    Private Sub HideCancelDialog()

        If Not wndCancelDialog Is Nothing Then
            wndCancelDialog.HideCancleDialog()
        End If

    End Sub

#End Region

#Region "Not used interfaceproperties "

    Public Sub SetInternServerObject(ByVal obj As Object) Implements IMessageComp.SetInternServerObject

    End Sub

    Public Sub SetInternServerOptions(ByVal inOpt As Integer, ByVal strOpt As String) Implements IMessageComp.SetInternServerOptions

        ' Only option 1 with an empty string is accepted, as a no-op; anything else throws.
        If inOpt = 1 And strOpt = "" Then
            Exit Sub
        End If
        Throw New Exception("The Remoting-Client protocol does not support this operation")

    End Sub

    Public Sub SetInternServerServices(ByVal procNo() As Integer) Implements IMessageComp.SetInternServerServices

        ' An empty array is accepted and a non-empty one throws; Count here is the LINQ extension,
        ' which throws ArgumentNullException for Nothing.
        If procNo.Count = 0 Then
            Exit Sub
        End If
        Throw New Exception("The Remoting-Client protocol does not support this operation")

    End Sub

    <Runtime.InteropServices.ComVisible(False)> Public Sub SetUserInfo(ByVal inUsr As IxsaLix.Types.User) Implements IMessageComp.SetUserInfo

    End Sub

    Public Function UseInternProxy(ByVal procNo As Integer) As Boolean Implements IMessageComp.UseInternProxy

        ' Throws for every procNo.
        Throw New Exception("The Remoting-Client protocol does not support this operation")

    End Function

#End Region

End Class
