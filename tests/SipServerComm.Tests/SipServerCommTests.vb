Imports MessageCompClient
Imports Xunit

''' <summary>
''' The client library against the central server's stand-in: login, options, the intern server,
''' a batched request (001), then the error paths.
''' </summary>
<Collection("CentralServer")>
<TestCaseOrderer("SipServerComm.Tests.ByNameOrderer", "SipServerComm.Tests")>
Public Class SipServerCommTests

    Private ReadOnly fixture As CentralServerFixture

    Public Sub New(ByVal fixture As CentralServerFixture)
        Me.fixture = fixture
    End Sub

    ''' <summary>
    ''' An intern server for the tests: answers every request with its own XML and keeps the
    ''' number and the request, or fails when asked to; given Hold, it waits for it before it answers.
    ''' </summary>
    Private Class InternServer
        Implements IMessageComp

        Public LastProcNo As Integer = -1
        Public LastXML As String = ""
        Public Fail As Boolean = False
        Public Hold As Threading.ManualResetEvent = Nothing
        Public ReadOnly Entered As New Threading.ManualResetEvent(False)

        Public Property UserId As Integer Implements IMessageComp.UserId

        Public Function ExecuteProcess(ByVal procNo As Integer, ByVal inXML As String) As MessageCompResponse Implements IMessageComp.ExecuteProcess
            If Fail Then Throw New InvalidOperationException("intern server failed")
            LastProcNo = procNo
            LastXML = inXML
            Entered.Set()
            If Hold IsNot Nothing Then Hold.WaitOne()
            Return New MessageCompResponse With {.ReturnStr = "<intern/>"}
        End Function
    End Class

    <Fact>
    Public Sub Batch_SendsAllRequestsInOneMessage_AndSplitsTheAnswers()
        Dim itf As New ServerRequestManager.Itf
        Dim responses As Microsoft.VisualBasic.Collection = Nothing
        itf.Init(42)
        itf.AddRequest(CLng(ServerObject.Type.InDocComment), "<a/>", 7)
        itf.AddRequest(CLng(ServerObject.Type.InCmt), "<b/>", 9)

        Assert.True(itf.GetResponse(responses))

        Assert.Equal(2, responses.Count)
        Assert.Equal(7L, CType(responses("7"), ServerRequestManager.ServerResponse).key)
        Assert.Equal(0L, CType(responses("9"), ServerRequestManager.ServerResponse).retId)
    End Sub

    <Fact>
    Public Sub ErrorReply_MakesTheLoginThrowWithTheServersMessage()
        Dim ex As Exception = Assert.ThrowsAny(Of Exception)(Function() ServerLogin.GetUserInfo("", "pw", 1))

        Assert.Contains("Invalid Login", ex.Message)
    End Sub

    <Fact>
    Public Sub InternServer_ServesTheProceduresSetForIt()
        Dim intern As New InternServer
        SimpleInterface.SetInternServerObject(intern)
        SimpleInterface.SetInternServerServices(New Integer() {ServerObject.Type.InDocComment})
        Try
            Assert.Equal("<intern/>", ServerObject.Type.InDocComment.GetServerResponse("<req/>"))
            Assert.Equal(CInt(ServerObject.Type.InDocComment), intern.LastProcNo)

            Assert.NotEqual("<intern/>", SimpleInterface.GetServerResponse(ServerObject.Type.InCmt, "<req/>"))
            Assert.Equal(CInt(ServerObject.Type.InDocComment), intern.LastProcNo)
        Finally
            SimpleInterface.SetInternServerServices(New Integer() {})
        End Try
    End Sub

    <Fact>
    Public Sub Login_GivesTheUserOfTheRequestName_OverTheEncryptedTransport()
        Dim usr As IxsaLix.Types.User = ServerLogin.GetUserInfo("tester", "secret", 1)

        Assert.Equal(CentralServer.Procedures.UserId("tester"), usr.Id)
        Assert.Equal("tester", usr.Name)
        Assert.Equal("secret", usr.PW)
        ' The key exchange has taken place: the client keeps the server's public key.
        Assert.NotEqual("", New MsgCompClient.MySettings().LoadPubKeySvr())
    End Sub

    ''' <summary>
    ''' A status set while the upload of the earlier ones is on its way stays queued and goes with
    ''' the next upload.
    ''' </summary>
    <Fact>
    Public Sub MemStat_SetDuringAnUpload_GoesWithTheNextOne()
        Dim intern As New InternServer With {.Hold = New Threading.ManualResetEvent(False)}
        SimpleInterface.SetInternServerObject(intern)
        SimpleInterface.SetInternServerServices(New Integer() {ServerObject.Type.SBOSetMemberStats})
        Try
            Dim stat As New ServerMemStat(5)
            stat.Add(101, 1)
            Dim upload As New Threading.Thread(AddressOf stat.Upload)
            upload.Start()
            Assert.True(intern.Entered.WaitOne(10000))
            stat.Add(102, 3)
            intern.Hold.Set()
            upload.Join()

            intern.LastXML = ""
            stat.Upload()
            Dim req As New IxsaLix.Data.XML.Manager(intern.LastXML)
            Assert.True(req.SetTable("statList"))
            Assert.Equal(102L, CLng(req.ValNum("memid")))
            Assert.Equal(3L, CLng(req.ValNum("stat")))
        Finally
            SimpleInterface.SetInternServerServices(New Integer() {})
        End Try
    End Sub

    ''' <summary>
    ''' A new rating value is sent with an action of its own, not with the one that creates an
    ''' evaluation.
    ''' </summary>
    <Fact>
    Public Sub EvalValue_IsCreatedWithItsOwnAction()
        Dim intern As New InternServer
        SimpleInterface.SetInternServerObject(intern)
        SimpleInterface.SetInternServerServices(New Integer() {ServerObject.Type.InEvaluation2})
        Try
            Dim ev As New InEval2 With {.UserId = 5}
            Assert.ThrowsAny(Of IndexOutOfRangeException)(Function() ev.CreateEval("rating", "", False))
            Dim evalReq As New IxsaLix.Data.XML.Manager(intern.LastXML)
            ev.CreateEvalvalue(7, "high", "")
            Dim valueReq As New IxsaLix.Data.XML.Manager(intern.LastXML)

            Assert.True(evalReq.SetTable("info"))
            Assert.True(valueReq.SetTable("info"))
            Assert.NotEqual(CLng(evalReq.ValNum("action")), CLng(valueReq.ValNum("action")))
        Finally
            SimpleInterface.SetInternServerServices(New Integer() {})
        End Try
    End Sub

    <Fact>
    Public Sub Options_UserAndNetworkOptionsAreRead()
        Dim usr As IxsaLix.Types.User = ServerLogin.GetUserInfo("tester", "secret", 1)

        Dim usrOpt As New ServerUserOptions(usr.Id)
        usrOpt.InitAllOptions()
        Assert.Equal("", usrOpt.InternServerAdr)
        Assert.False(usrOpt.DownloadNetworkDistributedData)

        Dim ntwOpt As New ServerNetworkOptions(5, True, New SimpleInterface)
        ntwOpt.InitAllOptions()
        Assert.False(ntwOpt.ForceUseNtwDistributedData)
        Assert.Equal(0, ntwOpt.ValNum("DefaultPubSgt"))
    End Sub

    ''' <summary>
    ''' After a few options were loaded by name, another stored option still comes from the server.
    ''' </summary>
    <Fact>
    Public Sub Options_AfterSomeAreLoadedByName_AnotherIsStillDownloaded()
        Dim usr As IxsaLix.Types.User = ServerLogin.GetUserInfo("tester", "secret", 1)
        Dim stored As New ServerUserOptions(usr.Id)
        stored.ValStr("ExportFolder") = "/data/export"
        stored.Upload()

        Dim usrOpt As New ServerUserOptions(usr.Id)
        usrOpt.InitOptions(New String() {"Language"})
        Assert.Equal("/data/export", usrOpt.GetValStr("ExportFolder", ""))
    End Sub

    ''' <summary>
    ''' The segment details of a segment whose group has no filter: the filter list offers "none".
    ''' </summary>
    <Fact>
    Public Sub SegmentDetails_WithoutFilters_OfferNone()
        Dim usr As IxsaLix.Types.User = ServerLogin.GetUserInfo("tester", "secret", 1)
        Dim filterLst As Hashtable = Nothing
        Dim actFilterId As Long = 0

        Call New ServerSegmentDetail(New SimpleInterface).GetAllUsrAndFilter(usr.Id, usr.PW, 1, filterLst, actFilterId)

        Assert.Equal(1, filterLst.Count)
        Assert.Equal("none", filterLst(-1))
    End Sub

    ''' <summary>
    ''' A failed call makes the client switch transports (WCF to Remoting, Remoting to plain WCF)
    ''' and throws; the next call goes over the other transport.
    ''' </summary>
    <Fact>
    Public Sub TransportSwitch_AfterAFailedCall_AndServerNotReachable()
        Dim intern As New InternServer With {.Fail = True}
        SimpleInterface.SetInternServerObject(intern)
        SimpleInterface.SetInternServerServices(New Integer() {ServerObject.Type.InDocComment})
        Try
            Assert.Throws(Of InvalidOperationException)(Function() SimpleInterface.GetServerResponse(ServerObject.Type.InDocComment, "<req/>"))
        Finally
            SimpleInterface.SetInternServerServices(New Integer() {})
        End Try

        ' Now over Remoting.
        Assert.Equal("remoter", ServerLogin.GetUserInfo("remoter", "pw", 1).Name)

        ' Server not reachable: the Remoting call throws (the WCF transport would answer with an
        ' error instead), and the client switches to plain WCF.
        fixture.StopServer()
        Try
            Assert.ThrowsAny(Of Net.WebException)(Function() ServerLogin.GetUserInfo("remoter", "pw", 1))
        Finally
            fixture.StartServer()
        End Try

        Assert.Equal("again", ServerLogin.GetUserInfo("again", "pw", 1).Name)
    End Sub

End Class
