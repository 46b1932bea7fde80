Imports System.ServiceModel
Imports Xunit

''' <summary>
''' xUnit builds one ServerFixture for the whole class and hands it to each instance's constructor,
''' so the config file, WCF host and proxy are set up once. Tests that change FailWith or the
''' WcfPort put the value back in Finally, because every later test shares it.
''' </summary>
Public Class MessageCompTests
    Implements IClassFixture(Of ServerFixture)

    Private ReadOnly fixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        Me.fixture = fixture
    End Sub

    ''' <summary>
    ''' The key and session that the symmetric client reads from its settings (normally set by the login).
    ''' </summary>
    Private Shared Sub SetSymmSettings(ByVal key As String, ByVal snStr As String)
        ' The settings class is found by its full name in the assembly that holds WcfManager. Save
        ' persists the values so that a new symmetric client reads them.
        Dim t As Type = GetType(WcfClient.WcfManager).Assembly.GetType("WcfClient.My.MySettings")
        Dim settings As System.Configuration.ApplicationSettingsBase = CType(Activator.CreateInstance(t), System.Configuration.ApplicationSettingsBase)
        settings("symmKey") = key
        settings("symmSnStr") = snStr
        settings.Save()
    End Sub

    <Fact>
    Public Sub Cryption_RoundTripsByKey_AndAnotherKeyCannotRead()
        Dim crypt As New MsgCompClient.Cryption
        Dim otherPub As String = "", otherPvt As String = ""
        ' A second key pair, unrelated to the server's, whose private key serves only to show that
        ' it cannot decrypt.
        crypt.CrteKeyPair(otherPub, otherPvt)

        Dim enc As String = crypt.EncryptByKey("<req name='Müller'/>", fixture.Server.SvrPubKey)

        Assert.Equal("<req name='Müller'/>", crypt.DecryptByKey(enc, fixture.Server.SvrPvtKey))
        ' A wrong private key yields Nothing rather than an exception.
        ' TestMsgServer.SyncEncRequest relies on this to detect requests not encrypted to its key.
        Assert.Null(crypt.DecryptByKey(enc, otherPvt))
    End Sub

    <Fact>
    Public Sub WcfMsgComp_SendsPgpEncryptedRequest_AndReadsTheAnswer()
        ' Goes through SyncEncRequest, whose answer is encrypted to the client key the server
        ' received in GetSnStr or GetPubKeys.
        Dim res As MessageCompClient.MessageCompResponse = New MessageCompClient.WcfMsgComp().ExecuteProcess(5, "<req a='1'/>")

        Assert.Equal(TestMsgServer.Answer(5, "<req a='1'/>"), res.ReturnStr)
        Assert.Equal(0L, res.ReturnId)
    End Sub

    <Fact>
    Public Sub WcfMsgComp_StoredServerKeyIsWrong_FetchesTheKeyAgainAndResends()
        Dim otherPub As String = "", otherPvt As String = ""
        Call New MsgCompClient.Cryption().CrteKeyPair(otherPub, otherPvt)
        ' A foreign key is stored as the server's, so the first request decrypts to Nothing and
        ' gets -1. The last assert shows the client stored the real key again.
        Call New MsgCompClient.MySettings().SvePubKeySvr(otherPub)

        Dim res As MessageCompClient.MessageCompResponse = New MessageCompClient.WcfMsgComp().ExecuteProcess(6, "<req/>")

        Assert.Equal(TestMsgServer.Answer(6, "<req/>"), res.ReturnStr)
        Assert.Equal(fixture.Server.SvrPubKey, New MsgCompClient.MySettings().LoadPubKeySvr())
    End Sub

    ''' <summary>
    ''' The member download (120), whose answers the client keeps: a server that keeps answering -1
    ''' fails it after the configured tries, and the same request sent again goes to the server.
    ''' </summary>
    <Fact>
    Public Sub WcfClient_ServerKeepsAnsweringMinus1_GivesUpAfterTheTries_AndTheRepeatAsksAgain()
        Dim client As New WcfClient.SimpleInterface With {.ShowErrorWindow = False}
        Dim result As String = "", retId As Long = 0
        ' With -1 on every call, the request ends only if the client counts its tries. It runs as
        ' a Task bounded at 60 s, so a hang fails the test instead of blocking it.
        fixture.Server.FailWith = -1
        Try
            Dim req As Task(Of Boolean) = Task.Run(Function() client.ExecuteProcess(120, "<memLst id='9'/>", result, retId))
            Assert.True(req.Wait(60000), "the request never ended")
            Assert.False(req.Result)
            Assert.Equal(-1L, retId)
            Assert.StartsWith("communication with server failed after 3 tries", result)
        Finally
            ' FailWith is reset in Finally so that a failed assert does not leave the shared
            ' server failing every later test.
            fixture.Server.FailWith = 0
        End Try

        ' The server's answer and retId 0 show that the failed attempt left nothing kept for this
        ' request.
        Assert.True(client.ExecuteProcess(120, "<memLst id='9'/>", result, retId))
        Assert.Equal(TestMsgServer.Answer(120, "<memLst id='9'/>"), result)
        Assert.Equal(0L, retId)
    End Sub

    ''' <summary>
    ''' A code that the client knows no branch for (-6) also counts as a try, so the request ends.
    ''' </summary>
    <Fact>
    Public Sub WcfClient_ServerKeepsAnsweringAnUnknownCode_GivesUpAfterTheTries()
        Dim client As New WcfClient.SimpleInterface With {.ShowErrorWindow = False}
        Dim result As String = "", retId As Long = 0
        fixture.Server.FailWith = -6
        Try
            Dim req As Task(Of Boolean) = Task.Run(Function() client.ExecuteProcess(121, "<memLst id='8'/>", result, retId))
            Assert.True(req.Wait(60000), "the request never ended")
            Assert.False(req.Result)
            Assert.Equal(-1L, retId)
        Finally
            fixture.Server.FailWith = 0
        End Try
    End Sub

    ''' <summary>
    ''' The connection test reads the second status file when the first is not reachable.
    ''' </summary>
    <Fact>
    Public Sub WebCall_SecondDownloadAfterAFailedOne_ReadsTheStatusFile()
        Dim webCll As New WcfClient.WebCall
        Dim ret As String = ""
        ' Nothing listens on a freshly chosen free port, so this download fails within the given
        ' timeout.
        Assert.False(webCll.DownloadStringData("http://127.0.0.1:" & FreePort() & "/download/inav/downMsg.txt", Nothing, 5, ret))

        Assert.True(webCll.DownloadStringData("http://www.conntest-two.example/download/inav/downMsg.txt", New Net.WebProxy("127.0.0.1", fixture.Proxy.Port), 5, ret))
        Assert.Equal("msg:", ret)
    End Sub

    <Fact>
    Public Sub WcfMsgCompUnencrypted_SendsRequest_AndReadsTheAnswer()
        Dim res As MessageCompClient.MessageCompResponse = New MessageCompClient.WcfMsgCompUnencrypted().ExecuteProcess(7, "<req/>")

        Assert.Equal(TestMsgServer.Answer(7, "<req/>"), res.ReturnStr)
        Assert.Equal(0L, res.ReturnId)
    End Sub

    <Fact>
    Public Sub WcfMsgCompSymetric_SendsAesEncryptedRequest_WrongKeyFails()
        ' Server and client must hold the same key. The session string is stored beside it.
        fixture.Server.SymmKey = "symmetric-key-1"
        SetSymmSettings("symmetric-key-1", "20240101000000SESSN2")
        Dim res As MessageCompClient.MessageCompResponse = New MessageCompClient.WcfMsgCompSymetric().ExecuteProcess(12, "<req b='2'/>")
        Assert.Equal(TestMsgServer.Answer(12, "<req b='2'/>"), res.ReturnStr)
        Assert.Equal(0L, res.ReturnId)

        ' Only the client's key changes, so the server cannot decrypt and answers -4. The client
        ' reports that as the message and -1 asserted below.
        SetSymmSettings("another-key", "20240101000000SESSN2")
        res = New MessageCompClient.WcfMsgCompSymetric().ExecuteProcess(12, "<req b='2'/>")
        Assert.Equal("Encryption failure", res.ReturnStr)
        Assert.Equal(-1L, res.ReturnId)
    End Sub

    <Fact>
    Public Sub WcfClient_ServerNotReachable_Throws()
        Dim wcfMngr As New WcfClient.WcfManager
        ' Points the client at a port where nothing listens. GetProxyObj is called after each port
        ' change, here and in Finally, so that later tests reach the running server again.
        fixture.Tools.SetIniVal("config.ini", "Client", "WcfPort", FreePort(), fixture.ConfigPath)
        Try
            wcfMngr.GetProxyObj(True, False)
            MsgCompClient.Session.snStr = "20240101000000SESSN1"
            Assert.ThrowsAny(Of CommunicationException)(Function() New MessageCompClient.WcfMsgCompUnencrypted().ExecuteProcess(7, "<req/>"))
        Finally
            fixture.Tools.SetIniVal("config.ini", "Client", "WcfPort", fixture.WcfPort, fixture.ConfigPath)
            wcfMngr.GetProxyObj(True, False)
        End Try
    End Sub

    <Fact>
    Public Sub ProxyConfig_Default_ReadsTheProxyOfConfigIni()
        ' The user name goes into config.ini encrypted through MellaLor.Itf. Address and port come
        ' from the ProxyName and ProxyPort keys that the fixture wrote, and the name is cleared
        ' again in Finally.
        fixture.Tools.SetIniVal("config.ini", "Client", "username", New MellaLor.Itf().Encrypt("proxyuser"), fixture.ConfigPath)
        Try
            Dim config As MessageCompClient.ProxyConfig = MessageCompClient.ProxyConfig.Default

            Assert.Equal("127.0.0.1", config.Adress)
            Assert.Equal(fixture.Proxy.Port, config.Port)
            Assert.True(config.UseProxy)
            ' MellaLor's private key is a placeholder, so the stored user name cannot be read back.
            Assert.Equal("", config.UserName)
        Finally
            fixture.Tools.SetIniVal("config.ini", "Client", "username", "", fixture.ConfigPath)
        End Try
    End Sub

End Class
