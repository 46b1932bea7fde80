' Stands in for the central message server (the maker's, absent): the part of its WCF contract
' "Itf" (see 051_part/src/Itf.cs) that the client calls. Names, actions and parameter names are
' those of the client's contract, so the messages match.
Imports System.ServiceModel

<ServiceContract(Name:="Itf", Namespace:="http://tempuri.org/", ConfigurationName:="Itf")>
Public Interface ISecureSyncService

    <OperationContract(Action:="http://tempuri.org/Itf/GetSnStr", ReplyAction:="http://tempuri.org/Itf/GetSnStrResponse")>
    Function GetSnStr(ByRef snStr As String, ByVal pubKeyClient As String, ByRef errMsg As String) As Integer

    <OperationContract(Action:="http://tempuri.org/Itf/GetPubKeys", ReplyAction:="http://tempuri.org/Itf/GetPubKeysResponse")>
    Function GetPubKeys(ByVal snStr As String, ByVal pubKeyClient As String, ByRef pubKeySvr As String, ByRef pubKeySvrTme As String, ByRef errMsg As String) As Integer

    <OperationContract(Action:="http://tempuri.org/Itf/SyncEncRequest", ReplyAction:="http://tempuri.org/Itf/SyncEncRequestResponse")>
    Function SyncEncRequest(ByVal typStr As String, ByRef xmlStr As String, ByVal procNo As Long, ByRef retCode As Long, ByRef pubKeySvrtme As String, ByRef errMsg As String, ByRef snStr As String, ByVal pubKeySvr As String) As Integer

    <OperationContract(Action:="http://tempuri.org/Itf/SyncRequest", ReplyAction:="http://tempuri.org/Itf/SyncRequestResponse")>
    Function SyncRequest(ByVal typStr As String, ByRef xmlStr As String, ByVal procNo As Long, ByRef retCode As Long, ByRef errMsg As String, ByRef snStr As String) As Integer

    <OperationContract(Action:="http://tempuri.org/Itf/SymmSyncEncRequest", ReplyAction:="http://tempuri.org/Itf/SymmSyncEncRequestResponse")>
    Function SymmSyncEncRequest(ByVal typstr As String, ByRef xmlStr As String, ByVal procNo As Long, ByRef retCode As Long, ByRef errMsg As String, ByRef snStr As String) As Integer

    <OperationContract(Action:="http://tempuri.org/Itf/SymmSyncEncLogin", ReplyAction:="http://tempuri.org/Itf/SymmSyncEncLoginResponse")>
    Function SymmSyncEncLogin(ByVal typstr As String, ByVal pubKeyClient As String, ByRef xmlStr As String, ByVal procNo As Long, ByRef retCode As Long, ByRef errMsg As String, ByRef snStr As String, ByRef symmKey As String) As Integer

End Interface
