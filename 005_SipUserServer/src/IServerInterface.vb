Imports System.CodeDom.Compiler
Imports System.Net.Security
Imports System.ServiceModel
Imports IxsaLix.Data
Imports IxsaLix.Tools
Imports IxsaLix.Types
Imports IxsaLix.Codes
Imports IxsaLix.Logging
Imports SecureBlackbox


''' <summary>
''' WCF service contract generated by tooling; ConfigurationName "UserServerItf" is the name that
''' endpoint configuration uses to find this contract.
''' </summary>
<GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0"), _
 ServiceModel.ServiceContractAttribute(ConfigurationName:="UserServerItf")> _
Public Interface IServerInterface

    ''' <summary>
    ''' The only operation; the ByRef xmlStr and retCode values go back to the caller with the
    ''' reply, and the Action URIs must match the ones the client sends.
    ''' </summary>
    <OperationContractAttribute(Action:="http://tempuri.org/UserServerItf/SyncEncRequestUserServer", ReplyAction:="http://tempuri.org/UserServerItf/SyncEncRequestUserServerResponse")> _
    Function SyncEncRequestUserServer(ByVal typStr As String, ByRef xmlStr As String, ByVal procNo As Long, ByRef retCode As Long, _
                                      ByVal pubKeyClient As String, ByVal sessnStr As String) As Integer

End Interface
