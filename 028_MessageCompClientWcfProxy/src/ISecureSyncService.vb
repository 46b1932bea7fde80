' Declares the WCF service contract that a client proxy or channel uses to call a remote service
' through six request-reply operations. Two deal in keys: one exchanges a client public key for a
' serial string, the other returns server public keys. Four send a typed XML payload with a
' process number, either plain, encrypted with a server key, or symmetric, and the symmetric login
' also returns a symmetric key. Each operation returns an Integer, and its ByRef parameters come
' back in the reply and overwrite the caller's variables.
Option Strict On
Option Explicit On

Imports System
Imports System.ServiceModel


''' <summary>
''' ConfigurationName "Itf" must match the contract name on a client endpoint in configuration, and
''' the Action URIs built on it must equal the service's for messages to dispatch.
''' </summary>
<System.ServiceModel.ServiceContractAttribute(ConfigurationName:="Itf"),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0")>  _
Friend Interface ISecureSyncService
    
    <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/Itf/GetSnStr", ReplyAction:="http://tempuri.org/Itf/GetSnStrResponse")>  _
    Function GetSnStr(ByRef snStr As String, ByVal pubKeyClient As String, ByRef errMsg As String) As Integer
    
    <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/Itf/GetPubKeys", ReplyAction:="http://tempuri.org/Itf/GetPubKeysResponse")>  _
    Function GetPubKeys(ByVal snStr As String, ByVal pubKeyClient As String, ByRef pubKeySvr As String, ByRef pubKeySvrTme As String, ByRef errMsg As String) As Integer
    
    <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/Itf/SyncEncRequest", ReplyAction:="http://tempuri.org/Itf/SyncEncRequestResponse")>  _
    Function SyncEncRequest(ByVal typStr As String, ByRef xmlStr As String, ByVal procNo As Long, ByRef retCode As Long, ByRef pubKeySvrtme As String, ByRef errMsg As String, ByRef snStr As String, ByVal pubKeySvr As String) As Integer
    
    <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/Itf/SyncRequest", ReplyAction:="http://tempuri.org/Itf/SyncRequestResponse")>  _
    Function SyncRequest(ByVal typStr As String, ByRef xmlStr As String, ByVal procNo As Long, ByRef retCode As Long, ByRef errMsg As String, ByRef snStr As String) As Integer
    
    <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/Itf/SymmSyncEncRequest", ReplyAction:="http://tempuri.org/Itf/SymmSyncEncRequestResponse")>  _
    Function SymmSyncEncRequest(ByVal typstr As String, ByRef xmlStr As String, ByVal procNo As Long, ByRef retCode As Long, ByRef errMsg As String, ByRef snStr As String) As Integer
    
    <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/Itf/SymmSyncEncLogin", ReplyAction:="http://tempuri.org/Itf/SymmSyncEncLoginResponse")>  _
    Function SymmSyncEncLogin(ByVal typstr As String, ByVal pubKeyClient As String, ByRef xmlStr As String, ByVal procNo As Long, ByRef retCode As Long, ByRef errMsg As String, _
                              ByRef snStr As String, ByRef symmKey As String) As Integer
    
End Interface
