' Stands in for the central message server (the maker's, absent): the WCF service with the key
' exchange of the client. GetSnStr opens a session for the client's public key, GetPubKeys hands
' out this server's public key; SyncEncRequest takes a request packed and encrypted to this server's
' key and answers it packed and encrypted to the session's client key. SyncRequest is the plain
' form. SymmSyncEncLogin takes the portable client's key encrypted to the server key and answers
' with a new AES key for its session, which SymmSyncEncRequest then uses. A login is remembered for
' the session it came on, so the session lookup of the user server (005) finds its user.
Imports System.ServiceModel

<ServiceBehavior(InstanceContextMode:=InstanceContextMode.Single, ConcurrencyMode:=ConcurrencyMode.Multiple)>
Public Class CentralService
    Implements ISecureSyncService

    Private ReadOnly pubKeySvr As String
    Private ReadOnly pvtKeySvr As String
    Private ReadOnly pubKeySvrTme As String
    ' Session string to the client's public key (PGP) or to the session's AES key (portable).
    Private ReadOnly sessions As New Dictionary(Of String, String)
    Private ReadOnly symmSessions As New Dictionary(Of String, String)
    Private snCnt As Long = 0
    Private ReadOnly meProcedures As New Procedures()

    Public ReadOnly Property Procedures() As Procedures
        Get
            Return meProcedures
        End Get
    End Property

    Public Sub New()
        ServerCryption.CrteKeyPair(pubKeySvr, pvtKeySvr)
        pubKeySvrTme = DateTime.Now.ToString("yyyyMMddHHmmss")
    End Sub

    ''' <summary>
    ''' 14 characters of time and a running number; the client reads the part after the 14th
    ''' character as the session id.
    ''' </summary>
    Private Function NewSnStr() As String
        SyncLock sessions
            snCnt += 1
            Return DateTime.Now.ToString("yyyyMMddHHmmss") & snCnt.ToString("000000")
        End SyncLock
    End Function

    Public Function GetSnStr(ByRef snStr As String, ByVal pubKeyClient As String, ByRef errMsg As String) As Integer Implements ISecureSyncService.GetSnStr
        snStr = NewSnStr()
        SyncLock sessions
            sessions(snStr) = pubKeyClient
        End SyncLock
        errMsg = ""
        Return 1
    End Function

    Public Function GetPubKeys(ByVal snStr As String, ByVal pubKeyClient As String, ByRef pubKeySvr As String, ByRef pubKeySvrTme As String, ByRef errMsg As String) As Integer Implements ISecureSyncService.GetPubKeys
        SyncLock sessions
            If Not String.IsNullOrEmpty(pubKeyClient) AndAlso sessions.ContainsKey(snStr) Then sessions(snStr) = pubKeyClient
        End SyncLock
        pubKeySvr = Me.pubKeySvr
        pubKeySvrTme = Me.pubKeySvrTme
        errMsg = ""
        Return 1
    End Function

    ''' <summary>
    ''' -4 for a session this server did not open (the client then asks for a new one), -1 for a
    ''' request that does not decrypt with this server's key (the client then fetches the key again).
    ''' </summary>
    Public Function SyncEncRequest(ByVal typStr As String, ByRef xmlStr As String, ByVal procNo As Long, ByRef retCode As Long, ByRef pubKeySvrtme As String, ByRef errMsg As String, ByRef snStr As String, ByVal pubKeySvr As String) As Integer Implements ISecureSyncService.SyncEncRequest
        Dim pubKeyClient As String = Nothing
        SyncLock sessions
            If Not sessions.TryGetValue(snStr, pubKeyClient) Then Return -4
        End SyncLock
        Dim plain As String = ServerCryption.DecryptByKey(xmlStr, pvtKeySvr)
        If plain Is Nothing Then Return -1

        Dim answer As String = meProcedures.Answer(procNo, ServerCryption.DecomprssStrng(plain), retCode, snStr)
        xmlStr = ServerCryption.EncryptByKey(ServerCryption.ComprssStrng(answer), pubKeyClient)
        pubKeySvrtme = pubKeySvrTme
        errMsg = ""
        Return 1
    End Function

    Public Function SyncRequest(ByVal typStr As String, ByRef xmlStr As String, ByVal procNo As Long, ByRef retCode As Long, ByRef errMsg As String, ByRef snStr As String) As Integer Implements ISecureSyncService.SyncRequest
        xmlStr = meProcedures.Answer(procNo, xmlStr, retCode, snStr)
        errMsg = ""
        Return 1
    End Function

    ''' <summary>
    ''' -8 when the client's key does not decrypt with this server's key, -6 when the login is
    ''' refused.
    ''' </summary>
    Public Function SymmSyncEncLogin(ByVal typstr As String, ByVal pubKeyClient As String, ByRef xmlStr As String, ByVal procNo As Long, ByRef retCode As Long, ByRef errMsg As String, ByRef snStr As String, ByRef symmKey As String) As Integer Implements ISecureSyncService.SymmSyncEncLogin
        Dim clientKey As String = ServerCryption.DecryptByKey(pubKeyClient, pvtKeySvr)
        Dim plain As String = ServerCryption.DecryptByKey(xmlStr, pvtKeySvr)
        If clientKey Is Nothing OrElse plain Is Nothing Then
            errMsg = "Login encryption failure"
            Return -8
        End If
        clientKey = ServerCryption.DecomprssStrng(clientKey)

        Dim loginSnStr As String = NewSnStr()
        Dim answer As String = meProcedures.Answer(procNo, ServerCryption.DecomprssStrng(plain), retCode, loginSnStr)
        If retCode <> 0 Then
            errMsg = answer
            Return -6
        End If

        Dim key As String = Guid.NewGuid().ToString("N")
        snStr = loginSnStr
        SyncLock sessions
            symmSessions(snStr) = key
        End SyncLock
        xmlStr = ServerCryption.EncryptByKey(ServerCryption.ComprssStrng(answer), clientKey)
        symmKey = ServerCryption.EncryptByKey(ServerCryption.ComprssStrng(key), clientKey)
        errMsg = ""
        Return 1
    End Function

    ''' <summary>
    ''' -10 for a session this server did not open, -4 for a request that does not decrypt with
    ''' the session's key.
    ''' </summary>
    Public Function SymmSyncEncRequest(ByVal typstr As String, ByRef xmlStr As String, ByVal procNo As Long, ByRef retCode As Long, ByRef errMsg As String, ByRef snStr As String) As Integer Implements ISecureSyncService.SymmSyncEncRequest
        Dim key As String = Nothing
        SyncLock sessions
            If Not symmSessions.TryGetValue(snStr, key) Then Return -10
        End SyncLock
        Dim plain As String = ""
        If Not ServerCryption.AES_Decrypt(xmlStr, key, plain) Then Return -4

        Dim answer As String = meProcedures.Answer(procNo, ServerCryption.DecomprssStrng(plain), retCode, snStr)
        xmlStr = ServerCryption.AES_Encrypt(ServerCryption.ComprssStrng(answer), key)
        errMsg = ""
        Return 1
    End Function

End Class
