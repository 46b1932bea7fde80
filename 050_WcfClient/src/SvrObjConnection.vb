Imports System.Threading
Public Class SvrObjConnection

    ''' <summary>
    ''' One late-bound server object is shared by all instances. It is created lazily, reset after a
    ''' failed call, and always accessed under svrObjLock.
    ''' </summary>
    Private Shared svrObjHatl As Object  'Object ohne eine Interface-Klasse zu referenzieren
    Private Shared ReadOnly svrObjLock As New Object

    Private snId As Integer
    Private msgTyp As Integer           ' AktionsSchlüssel
    Private msgStr As String            ' Skript "Action-Tag MsgTyp vom Client"
    Private msgId As Int64              ' kein bedeutung hat Müssen!!!! 
    Private retId As Integer            ' Return Code, wenn nicht 0 > Fehler
    Private retStr As String = ""       ' Rückgabe XML String zum Client
    'internes
    Private svrAdr As String            'Server Adress
    Private tmeout As Integer           'Timeout in sek
    Private dsc As String               'Beschreibung Gruppenserver o. SOA

    ''' <summary>
    ''' 1 on success and 0 when both calls failed. It is -3 when the request thread was interrupted,
    ''' for example when the timeout thread aborts it during its Join.
    ''' </summary>
    Private retVal As Integer

    Private syncReq As Thread
    Private dcom As Thread
    Private cntrl As Thread

    Private timeLog As New LocalSvrLog

    ''' <summary>
    ''' Runs the request on three threads: a control thread that aborts after the timeout, a request
    ''' thread, and a DCOM thread that the request thread starts. Blocks until both outer threads
    ''' end, then hands retStr back through xmlStr and returns retVal.
    ''' </summary>
    Public Function SyncRequest(ByVal snIdIn As Integer, ByVal procNo As Int64, _
    ByRef xmlStr As String, ByVal timeout As Integer) As Integer
        msgId = 1
        snId = snIdIn
        msgTyp = procNo
        msgStr = xmlStr
        svrAdr = "localhost"
        dsc = "local"
        tmeout = timeout
        Try
            syncReq = New Thread(AddressOf Me.SyncReqeustThrd)
            cntrl = New Thread(AddressOf Me.CntrlThrd)
            cntrl.Name = "ControllThread"
            cntrl.Start()                           ' starting Thread
            syncReq.Name = "SyncThread"
            syncReq.Start()
            cntrl.Join()                            ' Waiting until Sub is finishished or aborted
            syncReq.Join()
            If retVal <> 1 Then Log.SvrLog.Wrte(CStr(snId) & ": called: " & svrAdr & " ( " & dsc & " )  failed!", True)
            xmlStr = retStr
            timeLog.Wrte(snId, procNo)
            Return retVal
        Catch ex As Exception
            Log.SvrLog.Wrte(ex.Message, True)
        End Try
    End Function


    ''' <summary>
    ''' Waits for the call to finish, then aborts the control thread so the timeout no longer fires.
    ''' An abort coming from the control thread lands in the Catch and sets -3.
    ''' </summary>
    Private Sub SyncReqeustThrd()
        Try
            dcom = New Thread(AddressOf Me.DcomThrd)
            dcom.Name = "DCOM"
            dcom.Start()
            dcom.Join()
            cntrl.Abort()                       'stop the Timeout Thread
        Catch ex As Exception
            retVal = -3                         'FIXED Fehler irgendein
        End Try
    End Sub

    ''' <summary>
    ''' Tries the cached object first. On failure the cache is cleared, so the second call creates a
    ''' fresh object.
    ''' </summary>
    Private Sub DcomThrd()
        Try
            If CallSvrObjHAtl() Then retVal = 1 : Exit Sub
            Try
                SyncLock svrObjLock
                    svrObjHatl = Nothing
                End SyncLock
            Catch ex As Exception
            End Try
            Log.SvrLog.Wrte("   sessionID: " & snId & " creating new SvrObjHatl object and calling again: " & svrAdr, True)
            If CallSvrObjHAtl() Then : retVal = 1 : Else : retVal = 0 : End If
        Catch ex As Exception
        End Try    'FIXED FEHLER register com
    End Sub

#Region " wcf calls"
    Private Function CallSvrObjHAtl() As Boolean
        Try
            Dim svrObj As Object
            SyncLock svrObjLock
                If svrObjHatl Is Nothing Then
                    ' The object is created on the server named by svrAdr, which SyncRequest
                    ' always sets to localhost.
                    svrObjHatl = CreateObject("SvrObjHatl.Interface", svrAdr)
                End If
                svrObj = svrObjHatl
            End SyncLock
            Dim startTme As Date = Date.Now  ' zählt für alle SvrAdr
            svrObj.SyncRequest(snId, msgId, msgTyp, msgStr, retId, retStr)
            ' The duration covers only the call itself, not object creation.
            Dim callDuration As TimeSpan = (Date.Now - startTme) ' nur dieserAdr
            timeLog.SetSvrObjHatlCallDuration(callDuration)
            Return True
        Catch ex1 As Threading.ThreadAbortException
            Return False
        Catch ex As Exception
            Log.SvrLog.Wrte(CStr(snId) & ": procNo: " & CStr(msgTyp) & " : CallSvrObjHAtl: " & ex.Message, True)
            ' The error message becomes the reply text that SyncRequest hands back to the caller.
            retStr = ex.Message
            Return False                                '               Fehler irgendein
        End Try
    End Function
#End Region

    ''' <summary>
    ''' When the wait ends, the call has overrun, so both worker threads are aborted. If the request
    ''' finishes first, it aborts this thread, which ends quietly in the abort Catch.
    ''' </summary>
    Private Sub CntrlThrd()
        Try
            If WaitTmeOut(cntrl) Then
                If dcom IsNot Nothing Then dcom.Abort()
                syncReq.Abort()
                Log.SvrLog.Wrte(CStr(snId) & ": calling: " & svrAdr & " ( " & dsc & " )  timed out!", True)
            End If
        Catch ex1 As Threading.ThreadAbortException
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Sleeps tmeout seconds in one-second steps and always returns True. For example, 30 gives 30
    ''' s, and zero or less returns at once, so the call is aborted immediately.
    ''' </summary>
    Private Function WaitTmeOut(ByVal thrd As Thread) As Boolean
        For i As Integer = 1 To tmeout
            Threading.Thread.Sleep(1000)
        Next
        Return True                                     ' Timeout reached
    End Function


End Class
