''' <summary>
''' Defines the contract callers use for the message client: the window switches, the blocking calls
''' ExecuteProcess and ExecuteProcessInQueue, and setters for user and internal-server settings.
''' SimpleInterface implements it, mapping ExecuteProcess to its ExecuteProcess1 method.
''' </summary>
<Runtime.InteropServices.ComVisible(False)> _
Public Interface IMessageComp

    Property ShowErrorWindow() As Boolean
    Property ShowWaitWindow() As Boolean

    Property ParentForm() As IWin32Window

    Function ExecuteProcess(ByVal procNo As Integer, _
                            ByVal tmpProcCount As Integer, _
                            ByVal inXML As String, _
                            ByRef outResult As String, _
                            ByRef outRetId As Long, _
                            ByVal meCancelDialogTimeS As Integer, _
                            ByVal forceCall As Boolean) As Boolean

    Function ExecuteProcessInQueue(ByVal procNo As Integer, _
                                   ByVal inXML As String, _
                                   ByRef outResult As String, _
                                   ByRef outRetId As Long, _
                                   ByVal firstReq As Boolean) As Boolean

    Sub SetUserInfo(ByVal inUsr As IxsaLix.Types.User)

    Sub SetInternServerOptions(ByVal inOpt As Integer, _
                               ByVal strOpt As String)

    Sub SetInternServerObject(ByVal obj As Object)

    Function UseInternProxy(ByVal procNo As Integer) As Boolean

    Sub SetInternServerServices(ByVal procNo() As Integer)

End Interface


''' <summary>
''' Negative result ids reported through outRetId. USER_CANCEL makes ExecuteProcessInQueue skip the
''' error dialog, and UNKNOWN is set when the cancel dialog returns without a cancel.
''' </summary>
Public Enum CNNERR As Integer
    USER_CANCEL = -10000001
    REMOBJ_NOT_SET = -10000002
    UNKNOWN = -10000003
    WCFOBJ_NOT_SET = -10000004

End Enum
