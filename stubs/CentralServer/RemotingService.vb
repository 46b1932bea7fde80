' Stands in for the central message server (the maker's, absent): its .NET Remoting object at
' http://Hostname:Port/MsgCompServer, the contract MsgCompRemObj.Itf (the same contract as 051's
' MsgCompWCFSvc.Itf). The client's calls are answered by the same CentralService as over WCF; the
' operator calls of the contract (messages, server lists, logs) are not served by the stand-in.
Public Class RemotingService
    Inherits MarshalByRefObject
    Implements MsgCompWCFSvc.Itf

    Private Const NotServed As String = "not served by the central server stand-in"
    Private ReadOnly meService As CentralService

    Public Sub New(ByVal service As CentralService)
        meService = service
    End Sub

    ''' <summary>
    ''' The object lives as long as the server, not for the default lease.
    ''' </summary>
    Public Overrides Function InitializeLifetimeService() As Object
        Return Nothing
    End Function

    Public Function GetSnStr(ByRef snStr As String, ByVal pubKeyClient As String, ByRef errMsg As String) As Integer Implements MsgCompWCFSvc.Itf.GetSnStr
        Return meService.GetSnStr(snStr, pubKeyClient, errMsg)
    End Function

    Public Function GetPubKeys(ByVal snStr As String, ByVal pubKeyClient As String, ByRef pubKeySvr As String, ByRef pubKeySvrTme As String, ByRef errMsg As String) As Integer Implements MsgCompWCFSvc.Itf.GetPubKeys
        Return meService.GetPubKeys(snStr, pubKeyClient, pubKeySvr, pubKeySvrTme, errMsg)
    End Function

    Public Function SyncEncRequest(ByVal typStr As String, ByRef xmlStr As String, ByVal procNo As Long, ByRef retCode As Long, ByRef pubKeySvrtme As String, ByRef errMsg As String, ByRef snStr As String, ByVal pubKeySvr As String) As Integer Implements MsgCompWCFSvc.Itf.SyncEncRequest
        Return meService.SyncEncRequest(typStr, xmlStr, procNo, retCode, pubKeySvrtme, errMsg, snStr, pubKeySvr)
    End Function

    Public Function SyncRequest(ByVal typStr As String, ByRef xmlStr As String, ByVal procNo As Long, ByRef retCode As Long, ByRef errMsg As String, ByRef snStr As String) As Integer Implements MsgCompWCFSvc.Itf.SyncRequest
        Return meService.SyncRequest(typStr, xmlStr, procNo, retCode, errMsg, snStr)
    End Function

    Public Function SymmSyncEncRequest(ByVal typstr As String, ByRef xmlStr As String, ByVal procNo As Long, ByRef retCode As Long, ByRef errMsg As String, ByRef snStr As String) As Integer Implements MsgCompWCFSvc.Itf.SymmSyncEncRequest
        Return meService.SymmSyncEncRequest(typstr, xmlStr, procNo, retCode, errMsg, snStr)
    End Function

    Public Function SymmSyncEncLogin(ByVal typstr As String, ByVal pubKeyClient As String, ByRef xmlStr As String, ByVal procNo As Long, ByRef retCode As Long, ByRef errMsg As String, ByRef snStr As String, ByRef symmKey As String) As Integer Implements MsgCompWCFSvc.Itf.SymmSyncEncLogin
        Return meService.SymmSyncEncLogin(typstr, pubKeyClient, xmlStr, procNo, retCode, errMsg, snStr, symmKey)
    End Function

    Public Function SetDownMsg(ByRef errMsg As String, ByVal pw As String, ByVal downMsg As String) As Boolean Implements MsgCompWCFSvc.Itf.SetDownMsg
        errMsg = NotServed
        Return False
    End Function

    Public Function InitSvrLst(ByRef errMsg As String, ByVal pw As String) As Boolean Implements MsgCompWCFSvc.Itf.InitSvrLst
        errMsg = NotServed
        Return False
    End Function

    Public Function SetSvrObjStat(ByRef errMsg As String, ByVal pw As String, ByVal ipAdr As String, ByVal stat As Integer) As Boolean Implements MsgCompWCFSvc.Itf.SetSvrObjStat
        errMsg = NotServed
        Return False
    End Function

    Public Function SetLogs(ByRef errMsg As String, ByVal pw As String, ByVal mainLog As Boolean, ByVal inOutLog As Boolean) As Boolean Implements MsgCompWCFSvc.Itf.SetLogs
        errMsg = NotServed
        Return False
    End Function

    Public Function GetDownLst(ByRef errMsg As String) As Object() Implements MsgCompWCFSvc.Itf.GetDownLst
        errMsg = NotServed
        Return New Object() {}
    End Function

    Public Function SetProcNoStat(ByRef errMsg As String, ByVal pw As String, ByVal procNo As Long, ByVal stat As Integer) As Boolean Implements MsgCompWCFSvc.Itf.SetProcNoStat
        errMsg = NotServed
        Return False
    End Function

    Public Function GetDownProcNoLst(ByRef errMsg As String) As Object() Implements MsgCompWCFSvc.Itf.GetDownProcNoLst
        errMsg = NotServed
        Return New Object() {}
    End Function

End Class
