Imports System.ServiceModel

''' <summary>
''' The message server for the tests, on 127.0.0.1: serves the contract Itf the way the client
''' expects it. Its own key pair comes from the client's Cryption; requests are answered with
''' Answer(procNo, request), encrypted like the request came (PGP to the client key, AES with
''' SymmKey, or plain).
''' </summary>
<ServiceBehavior(InstanceContextMode:=InstanceContextMode.Single, ConcurrencyMode:=ConcurrencyMode.Multiple)>
Public Class TestMsgServer
    Implements MsgCompWCFSvc.Itf

    ''' <summary>
    ''' These fields are public so the tests can read the keys and set SymmKey. The constructor
    ''' fills the two server keys through CrteKeyPair.
    ''' </summary>
    Public SvrPubKey As String = ""
    Public SvrPvtKey As String = ""
    ''' <summary>
    ''' Set by GetSnStr and GetPubKeys. SyncEncRequest encrypts its answers to this key.
    ''' </summary>
    Public ClientPubKey As String = ""
    Public SymmKey As String = ""
    ''' <summary>Nonzero: SyncEncRequest answers this code to every request.</summary>
    Public FailWith As Integer = 0
    ''' <summary>
    ''' The client's own Cryption and Tools types, so that encryption and compression match on both
    ''' ends.
    ''' </summary>
    Private ReadOnly crypt As New MsgCompClient.Cryption
    Private ReadOnly tls As New MsgCompClient.Tools

    ''' <summary>
    ''' A new key pair for each instance. The host is given this one object, so every call in the
    ''' test class sees the same keys.
    ''' </summary>
    Public Sub New()
        crypt.CrteKeyPair(SvrPubKey, SvrPvtKey)
    End Sub

    ''' <summary>
    ''' Shared, so that tests can build the expected answer without the server; for example,
    ''' Answer(5, "&lt;req a='1'/&gt;") gives "&lt;answer procNo='5'&gt;&lt;req
    ''' a='1'/&gt;&lt;/answer&gt;".
    ''' </summary>
    Public Shared Function Answer(ByVal procNo As Long, ByVal request As String) As String
        Return "<answer procNo='" & procNo & "'>" & request & "</answer>"
    End Function

    ''' <summary>
    ''' Each call returns 1 and the same session string. The client's public key is kept for
    ''' encrypting later answers.
    ''' </summary>
    Public Function GetSnStr(ByRef snStr As String, pubKeyClient As String, ByRef errMsg As String) As Integer Implements MsgCompWCFSvc.Itf.GetSnStr
        ClientPubKey = pubKeyClient
        snStr = "20240101000000SESSN1"
        Return 1
    End Function

    Public Function GetPubKeys(snStr As String, pubKeyClient As String, ByRef pubKeySvr As String, ByRef pubKeySvrTme As String, ByRef errMsg As String) As Integer Implements MsgCompWCFSvc.Itf.GetPubKeys
        ClientPubKey = pubKeyClient
        pubKeySvr = SvrPubKey
        pubKeySvrTme = "20240101000000"
        Return 1
    End Function

    Public Function SyncEncRequest(typStr As String, ByRef xmlStr As String, procNo As Long, ByRef retCode As Long, ByRef pubKeySvrtme As String, ByRef errMsg As String, ByRef snStr As String, pubKeySvr As String) As Integer Implements MsgCompWCFSvc.Itf.SyncEncRequest
        ' FailWith is checked before any decryption, so every request gets that code while it is
        ' set. The tests use -1 and -6.
        If FailWith <> 0 Then Return FailWith
        Dim request As String = crypt.DecryptByKey(xmlStr, SvrPvtKey)
        ' -1: not encrypted to this server's key; the client fetches the key again and resends.
        If request Is Nothing Then Return -1
        ' The order of reading is reversed: the request is decrypted and then decompressed, and
        ' the answer is compressed and then encrypted to ClientPubKey.
        xmlStr = crypt.EncryptByKey(tls.ComprssStrng(Answer(procNo, tls.DecomprssStrng(request))), ClientPubKey)
        retCode = 0
        Return 1
    End Function

    Public Function SyncRequest(typStr As String, ByRef xmlStr As String, procNo As Long, ByRef retCode As Long, ByRef errMsg As String, ByRef snStr As String) As Integer Implements MsgCompWCFSvc.Itf.SyncRequest
        ' This is the plain variant, with no decryption or compression; the text is wrapped as it
        ' came.
        xmlStr = Answer(procNo, xmlStr)
        retCode = 0
        Return 1
    End Function

    ''' <summary>
    ''' -4 (encryption failure) when the request was not encrypted with SymmKey.
    ''' </summary>
    Public Function SymmSyncEncRequest(typstr As String, ByRef xmlStr As String, procNo As Long, ByRef retCode As Long, ByRef errMsg As String, ByRef snStr As String) As Integer Implements MsgCompWCFSvc.Itf.SymmSyncEncRequest
        Dim request As String = ""
        Try
            ' A False result and any exception during decryption or decompression both end in -4.
            If Not WcfClient.SymmetricCryption.AES_Decrypt(xmlStr, SymmKey, request) Then Return -4
            request = tls.DecomprssStrng(request)
        Catch ex As Exception
            Return -4
        End Try
        ' The answer is compressed, then encrypted with the same SymmKey.
        xmlStr = WcfClient.SymmetricCryption.AES_Encrypt(tls.ComprssStrng(Answer(procNo, request)), SymmKey)
        retCode = 0
        Return 1
    End Function

    Public Function SymmSyncEncLogin(typstr As String, pubKeyClient As String, ByRef xmlStr As String, procNo As Long, ByRef retCode As Long, ByRef errMsg As String, ByRef snStr As String, ByRef symmKey As String) As Integer Implements MsgCompWCFSvc.Itf.SymmSyncEncLogin
        ' This member and those below throw NotSupportedException, so any client call to them
        ' fails.
        Throw New NotSupportedException()
    End Function

    Public Function SetDownMsg(ByRef errMsg As String, pw As String, downMsg As String) As Boolean Implements MsgCompWCFSvc.Itf.SetDownMsg
        Throw New NotSupportedException()
    End Function

    Public Function InitSvrLst(ByRef errMsg As String, pw As String) As Boolean Implements MsgCompWCFSvc.Itf.InitSvrLst
        Throw New NotSupportedException()
    End Function

    Public Function SetSvrObjStat(ByRef errMsg As String, pw As String, ipAdr As String, stat As Integer) As Boolean Implements MsgCompWCFSvc.Itf.SetSvrObjStat
        Throw New NotSupportedException()
    End Function

    Public Function SetLogs(ByRef errMsg As String, pw As String, mainLog As Boolean, inOutLog As Boolean) As Boolean Implements MsgCompWCFSvc.Itf.SetLogs
        Throw New NotSupportedException()
    End Function

    Public Function GetDownLst(ByRef errMsg As String) As Object() Implements MsgCompWCFSvc.Itf.GetDownLst
        Throw New NotSupportedException()
    End Function

    Public Function SetProcNoStat(ByRef errMsg As String, pw As String, procNo As Long, stat As Integer) As Boolean Implements MsgCompWCFSvc.Itf.SetProcNoStat
        Throw New NotSupportedException()
    End Function

    Public Function GetDownProcNoLst(ByRef errMsg As String) As Object() Implements MsgCompWCFSvc.Itf.GetDownProcNoLst
        Throw New NotSupportedException()
    End Function

End Class

''' <summary>
''' A fresh config.ini where the client looks for it (Tools.GetConfigPath) that points the client
''' at this machine: Hostname 127.0.0.1, WcfPort the test server's, the proxy TestHttpProxy. The
''' client's stored keys and session are cleared.
''' </summary>
Public Class ServerFixture
    Implements IDisposable

    ' The client's data folder: a folder beside the test assembly.
    Private ReadOnly oldDataPath As Object = SetDataPath(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "iNavData"))
    ''' <summary>
    ''' Field initialisers run in declaration order, so the data path is already switched when
    ''' GetConfigPath is read on the next line.
    ''' </summary>
    Public ReadOnly Tools As New MsgCompClient.Tools
    Public ReadOnly ConfigPath As String = Tools.GetConfigPath
    Public ReadOnly Server As New TestMsgServer
    Public ReadOnly Proxy As New TestHttpProxy
    Public ReadOnly WcfPort As Integer = FreePort()
    Private ReadOnly host As ServiceHost

    Public Sub New()
        ' Deleting the file first makes the SetIniVal calls start from an empty file, so no values
        ' from an earlier run remain.
        If IO.File.Exists(ConfigPath) Then IO.File.Delete(ConfigPath)
        Tools.SetIniVal("config.ini", "Client", "Hostname", "127.0.0.1", ConfigPath)
        Tools.SetIniVal("config.ini", "Client", "WcfPort", WcfPort, ConfigPath)
        Tools.SetIniVal("config.ini", "Client", "ProxyName", "127.0.0.1", ConfigPath)
        Tools.SetIniVal("config.ini", "Client", "ProxyPort", Proxy.Port, ConfigPath)
        ' The server makes a new key pair on each run, so keys or a session kept from an earlier
        ' run would not match it.
        Call New MsgCompClient.MySettings().ClearSettings()
        MsgCompClient.Session.snStr = ""

        ' SecurityMode.None gives plain HTTP on 127.0.0.1. The size limits are raised from WCF's
        ' defaults so that long payloads are not rejected.
        Dim binding As New WSHttpBinding(SecurityMode.None)
        binding.MaxReceivedMessageSize = Integer.MaxValue
        binding.ReaderQuotas.MaxStringContentLength = Integer.MaxValue
        ' Passing the Server object rather than its type makes ServiceHost serve every call with
        ' that one instance, which WCF allows only with InstanceContextMode.Single.
        host = New ServiceHost(Server, New Uri("http://127.0.0.1:" & WcfPort & "/MsgCompWCFSvc"))
        host.AddServiceEndpoint(GetType(MsgCompWCFSvc.Itf), binding, "")
        host.Open()
    End Sub

    ''' <summary>
    ''' Closes the host, then the proxy, and restores the data path saved by the first field.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        host.Close()
        Proxy.Dispose()
        SetDataPath(oldDataPath)
    End Sub

End Class
