' Wraps one connection object that every instance of the class shares. The connection sends
' numbered requests with XML text to the server and returns the reply text and an id. The first
' constructor call creates the connection, and the setters and window properties then act on it
' for all callers. Each public Execute method ends in ExecuteServerProcess. That method logs
' before and after the call and hides the error window for requests holding both "pw" and
' "usrnme". On a reply of exactly "change", it replaces the shared connection and sends the same
' request once more.
Imports MsgCompClient
Imports IxsaLix.Diagnostics
Public Class SimpleInterface

  ''' <summary>
  ''' Shared across instances and threads; ExecuteServerProcess can replace it, so every instance
  ''' then uses the new connection.
  ''' </summary>
  Private Shared msgCmp As MsgCompClient.IMessageComp
  ''' <summary>
  ''' Running count of calls, used only to tag the before and after log lines of one call with the
  ''' same number.
  ''' </summary>
  Private Shared procCount As Integer = 0
  ''' <summary>
  ''' Per thread, set only while a "change" resend is in progress, so that the resent call does not
  ''' resend again.
  ''' </summary>
  <ThreadStatic()> Private Shared resendingChange As Boolean

  Private meCancelDialogTimeS As Integer = 60

  Public Sub New()
    ' Only the first instance creates the connection; later instances reuse it, including one
    ' swapped in after a "change" reply.
    If msgCmp Is Nothing Then
      msgCmp = CommunicationTyp.GetCommObj(False, False)
    End If
  End Sub

  Public Sub SetInternServerServices(ByVal procNo() As Integer)
    msgCmp.SetInternServerServices(procNo)
  End Sub


  Public Sub SetInternServerObject(ByVal obj As Object)
    msgCmp.SetInternServerObject(obj)
  End Sub

  Public Sub SetInternServerOptions(ByVal inOpt As Integer, ByVal strOpt As String)
    msgCmp.SetInternServerOptions(inOpt, strOpt)
  End Sub


  Public Sub SetUserInfo(ByVal inUsr As Object)
    ' Anything that is not a IxsaLix.Types.User throws InvalidCastException, while Nothing
    ' passes through.
    msgCmp.SetUserInfo(CType(inUsr, IxsaLix.Types.User))
  End Sub


  Public Property ParentForm() As System.Windows.Forms.IWin32Window
    Get
      Return msgCmp.ParentForm
    End Get
    Set(ByVal value As System.Windows.Forms.IWin32Window)
      msgCmp.ParentForm = value
    End Set
  End Property

  Public Property ShowWaitWindow() As Boolean
    Get
      Return msgCmp.ShowWaitWindow
    End Get
    Set(ByVal value As Boolean)
      msgCmp.ShowWaitWindow = value
    End Set
  End Property

  Public Property ShowErrorWindow() As Boolean
    Get
      Return msgCmp.ShowErrorWindow
    End Get
    Set(ByVal value As Boolean)
      msgCmp.ShowErrorWindow = value
    End Set
  End Property


#Region "search param functions - used by OPB"
  Public Function GetServerResponseF(ByVal procNo As ServerObject.Type, ByVal inXML As String, Optional ByVal firstReq As Boolean = False) As String
    Dim outRet = ""
    Dim outRetId As Long = 0
    ExecuteProcessF(procNo, inXML, outRet, outRetId, firstReq)
    Return outRet
  End Function

  Public Function GetServerResponse(ByVal procNo As ServerObject.Type, ByVal inXML As String) As String
    Dim outRet = ""
    Dim outRetId As Long = 0
    ExecuteProcess(procNo, inXML, outRet, outRetId)
    Return outRet
  End Function

  ''' <summary>
  ''' Passes Nothing for the id, so any id the connection sets is not returned to the caller.
  ''' </summary>
  Public Function ExecuteProcess(ByVal procNo As ServerObject.Type, ByVal inXML As String, ByRef outResult As String) As Boolean
    Return ExecuteServerProcess(procNo, inXML, outResult, Nothing, False, False)
  End Function

  Public Function ExecuteProcess(ByVal procNo As ServerObject.Type, ByVal inXML As String, ByRef outResult As String, ByRef outRetId As Long) As Boolean
    Return ExecuteServerProcess(procNo, inXML, outResult, outRetId, False, False)
  End Function

  Public Function ExecuteProcessINav(ByVal procNoIn As Long, ByVal inXML As String, ByRef outResult As String, ByRef outRetId As Long, Optional ByVal silent As Boolean = False, Optional ByVal firstReq As Boolean = False) As Boolean
    ' CType does not check the range, so a number with no Type member is sent as it is and logs as
    ' that number.
    Dim procNo As ServerObject.Type = CType(procNoIn, ServerObject.Type)
    ' Silent mode turns off both windows on the shared connection for this call only, and they
    ' are set back afterwards.
    Dim prevWaitWindow As Boolean = ShowWaitWindow
    Dim prevErrorWindow As Boolean = ShowErrorWindow
    If silent Then
      ShowWaitWindow = False
      ShowErrorWindow = False
    End If
    Try
      Return ExecuteServerProcess(procNo, inXML, outResult, outRetId, False, firstReq)
    Finally
      If silent Then
        ShowWaitWindow = prevWaitWindow
        ShowErrorWindow = prevErrorWindow
      End If
    End Try
  End Function

  Public Function ExecuteProcessF(ByVal procNo As ServerObject.Type, ByVal inXML As String, ByRef outResult As String, ByRef outRetId As Long, Optional ByVal firstReq As Boolean = False) As Boolean
    Return ExecuteServerProcess(procNo, inXML, outResult, outRetId, True, firstReq)
  End Function

  Public Function ExecuteProcessImmediate(ByVal procNo As ServerObject.Type, ByVal inXML As String, ByRef outResult As String, ByRef outRetId As Long) As Boolean
    ' Same as ExecuteProcessF, but with firstReq always True.
    Return ExecuteServerProcess(procNo, inXML, outResult, outRetId, True, True)
  End Function

  Private Function ExecuteServerProcess(ByVal procNo As ServerObject.Type, ByVal inXML As String, ByRef outResult As String, ByRef outRetId As Long, ByVal forceCall As Boolean, Optional ByVal firstReq As Boolean = False) As Boolean
    procCount += 1
    ' Copied at once so the before and after log lines of this call carry the same number. For
    ' example, SBOLogin on call 7 logs " SBOLogin(9):7 " and then " 9:7 ".
    Dim procCountVal As Integer = procCount
    Dim handled As Boolean = False
    Log.Write("Vor" & GetProcNo(procNo, procCountVal, True))
    Dim retval As Boolean = False
    ' The error window is turned off on the shared connection when the request holds both "pw" and
    ' "usrnme". It is set back after the request, so later calls are not affected. A Nothing inXML
    ' throws at Contains.
    Dim restoreErrorWindow As Boolean = False
    Dim prevErrorWindow As Boolean = msgCmp.ShowErrorWindow
    If inXML.Contains("pw") And inXML.Contains("usrnme") Then
      restoreErrorWindow = True
      msgCmp.ShowErrorWindow = False
    End If
    Try
      retval = msgCmp.ExecuteProcessInQueue(procNo, inXML, outResult, outRetId, firstReq)
    Finally
      If restoreErrorWindow Then
        msgCmp.ShowErrorWindow = prevErrorWindow
      End If
    End Try
    If retval Then
      Log.Write(GetProcNo(procNo, procCountVal, False) & "Success - RetLength: " & outResult.Length.ToString)
    Else
      Log.Write(GetProcNo(procNo, procCountVal, False) & "Fail - RetId: " & outRetId.ToString & " RetMsg: " & outResult)
    End If
    Log.Write("Nach" & GetProcNo(procNo, procCountVal, True))

    ' handled is never set True in this method. So each "change" reply, on a thread not already
    ' resending, swaps the shared connection for CommunicationTyp.GetOtherCommObj() before the
    ' resend.
    If outResult = "change" And Not resendingChange Then
      SyncLock Me
        If Not handled Then
          msgCmp = CommunicationTyp.GetOtherCommObj()
        End If
        ' Cleared so that the "change" reply does not carry into the resend's ByRef outputs.
        outResult = ""
        outRetId = 0
        ' firstReq is dropped on the resend, and another "change" reply to the resend is returned
        ' as it is.
        resendingChange = True
        Try
          ' The resend's result replaces retval, so the caller sees only the second reply.
          retval = ExecuteServerProcess(procNo, inXML, outResult, outRetId, forceCall, False)
        Finally
          resendingChange = False
        End Try
      End SyncLock
    End If
    Return retval
  End Function

  Private Function GetProcNo(ByVal procNo As ServerObject.Type, ByVal inProcCount As Integer, ByVal bWithName As Boolean) As String
    If bWithName Then
      Return " " & procNo.ToString & "(" & Convert.ToInt32(procNo).ToString & "):" & inProcCount.ToString & " "
    Else
      Return " " & Convert.ToInt32(procNo).ToString & ":" & inProcCount.ToString & " "
    End If
  End Function


  Public Function UseInternProxy(ByVal procNo As ServerObject.Type) As Boolean
    ' Only a WcfClient.SimpleInterface connection is asked; any other connection type gives False.
    If TypeOf msgCmp Is WcfClient.SimpleInterface Then
      Return msgCmp.UseInternProxy(procNo)
    End If
    Return False
  End Function

  ''' <summary>
  ''' Sets a process-wide licence flag and does not touch the connection.
  ''' </summary>
  Public Shared Sub SetPortable(ByVal p1 As Boolean)
    LicenceInfo.LicenceInfo.IsPortable = p1
  End Sub

#End Region


End Class
