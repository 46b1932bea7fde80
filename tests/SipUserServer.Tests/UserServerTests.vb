Imports System.Net
Imports System.Net.Sockets
Imports IxsaLix.Data.XML

''' <summary>
''' The user server's procedures through its WCF endpoint, encrypted as the client does, then the
''' same through Itf in-process, the error paths, and the stop.
''' </summary>
<Collection("UserServer")>
<TestCaseOrderer("SipUserServer.Tests.ByNameOrderer", "SipUserServer.Tests")>
Public Class UserServerTests

    ''' <summary>
    ''' Status id given to every comment these tests add by request; in G the count for family 301,
    ''' whose only comment carries it, comes back under the text Memo.
    ''' </summary>
    Private Const MemoStatus As Long = 9000001
    ''' <summary>
    ''' One fixture instance serves the whole collection, so the user database, the service and the
    ''' tester's session carry over from test to test; the letter prefixes fix the order through
    ''' ByNameOrderer.
    ''' </summary>
    Private ReadOnly fx As UserServerFixture

    ''' <summary>
    ''' xUnit hands in the collection's shared fixture.
    ''' </summary>
    Public Sub New(ByVal fixture As UserServerFixture)
        fx = fixture
    End Sub

    ''' <summary>
    ''' A request as the client's request builders make it: tables of name/value rows.
    ''' </summary>
    Private Shared Function Request(ByVal table As String, ByVal ParamArray nameValues() As Object) As Manager
        ' nameValues alternates field name and value, and the call yields one table with a single
        ' row, e.g. Request("info", "action", 5, "usrid", 7) gives fields action and usrid and the
        ' row "5", "7".
        Dim x As New Manager
        AddTable(x, table, nameValues)
        Return x
    End Function

    Private Shared Sub AddTable(ByVal x As Manager, ByVal table As String, ByVal ParamArray nameValues() As Object)
        ' Fields are declared from the even positions before any row exists; AddRow then fills
        ' them, so the array needs an even length, or nameValues(i + 1) runs past its end.
        x.AddTable(table)
        For i As Integer = 0 To nameValues.Length - 1 Step 2
            x.AddField(CStr(nameValues(i)))
        Next
        AddRow(x, nameValues)
    End Sub

    Private Shared Sub AddRow(ByVal x As Manager, ByVal ParamArray nameValues() As Object)
        x.AddNew()
        For i As Integer = 0 To nameValues.Length - 1 Step 2
            ' Every value goes in through CStr, so numbers such as ids are stored as their text.
            x.ValStr(CStr(nameValues(i))) = CStr(nameValues(i + 1))
        Next
    End Sub

    Private Function Send(ByVal procNo As Long, ByVal x As Manager) As String
        Dim answer As String = ""
        ' fx.Send returns 1 on success and only then decrypts the answer; any other code fails the
        ' test here, so callers get plain XML.
        Assert.Equal(1, fx.Send(procNo, x.Source, answer))
        Return answer
    End Function

    <Fact>
    Public Sub A_Service_AnswersOnItsPort_AndRefusesAForeignSession()
        ' The log line is written by Service.Start in the fixture, and the raw TCP connect shows
        ' the port really listens.
        Assert.Contains("Start OK", fx.LogText())
        Using client As New TcpClient("127.0.0.1", fx.Port)
            Assert.True(client.Connected)
        End Using

        Dim answer As String = ""
        ' With a session string the server does not know, the call yields -1005; fx.Send then
        ' returns the reply undecrypted, which is why "bad request" can be read in it.
        Assert.Equal(-1005, fx.Send(127, Request("info", "action", 5, "usrid", fx.User.Id).Source, answer, "no session"))
        Assert.Contains("bad request", answer)
    End Sub

    <Fact>
    Public Sub B_DocumentComment_IsAddedAndListed()
        ' Document 101 and member 201 were seeded by SeedNetwork; the listing that follows finds
        ' the comment by docId and reports the tester as its creator.
        Dim added As String = Send(127, Request("info", "action", 6, "usrid", fx.User.Id, "docId", 101, "memid", 201, "statid", MemoStatus, "cmttext", "first look"))
        Assert.Contains("<success>true</success>", added)

        Dim list As String = Send(127, Request("info", "action", 9, "usrid", fx.User.Id, "docId", 101))
        Assert.Contains("<cmttext>first look</cmttext>", list)
        Assert.Contains("<crusrnme>tester</crusrnme>", list)
    End Sub

    <Fact>
    Public Sub B_Memo_IsChangedAndRemovedByItsCreatorOnly()
        ' Itf works on the same database file as the running service, so a memo it adds is listed
        ' through WCF below.
        Dim itf As New SipUserServer.Itf(fx.UserDbPath, fx.User)
        Dim added As New Manager(itf.ExecuteProcess(127, Request("info", "action", 6, "usrid", fx.User.Id, "docId", 102, "memid", 202, "statid", MemoStatus, "cmttext", "own memo").Source).ReturnStr)
        Assert.True(added.SetTable("info"))
        Dim cmtId As Long = added.ValNum("cmtid")

        ' User 99 did not create the memo, so the change is refused with -3988 and the removal
        ' with -3989; the WCF listing then still shows the original text.
        Assert.Equal(-3988L, itf.ExecuteProcess(127, Request("info", "action", 8, "usrid", 99, "cmtid", cmtId, "statid", MemoStatus, "cmttext", "changed").Source).ReturnId)
        Assert.Equal(-3989L, itf.ExecuteProcess(127, Request("info", "action", 7, "usrid", 99, "cmtid", cmtId).Source).ReturnId)
        Assert.Contains("<cmttext>own memo</cmttext>", Send(127, Request("info", "action", 9, "usrid", fx.User.Id, "docId", 102)))
    End Sub

    <Fact>
    Public Sub C_FamilyComment_IsSetForOneMemberAndReadForTheOther()
        Dim setReq As Manager = Request("info", "setnetcmt", "true", "usrid", fx.User.Id)
        ' Members 201 and 202 both belong to family 301 in the seeded data, so a note set through
        ' one member is read back through the other.
        AddTable(setReq, "netcmt", "famId", 301, "netCmt", "family note", "LMod", "20240101000000", "memid", 201)
        Send(81, setReq)

        Dim getReq As Manager = Request("info", "usrid", fx.User.Id)
        AddTable(getReq, "memlst", "memid", 202)
        Assert.Equal("family note", SipServerComm.ServerFamComment.ParseServerResponse(Send(58, getReq)))
    End Sub

    <Fact>
    Public Sub D_AdditionalField_DefinedIsSetAndRead()
        ' The field definition for tree 4, the treeid in the server's config.ini, goes straight
        ' into the database, since none of these requests defines one.
        Dim db As New IxsaLix.Data.Database.Connector
        db.UseOpenedConnections = False
        db.Connect(fx.UserDbPath)
        UserServerFixture.AddRows(db, "InDocField", "treeid, fldid, name", {4, 1, "Priority"})
        db.Close()

        ' Procedure 134 serves several actions: 3 sets a value for a document, 17 lists the
        ' definitions, and 1 reads the values of the documents in doclst.
        Send(134, Request("info", "usrId", fx.User.Id, "action", 3, "docId", 101, "fieldId", 1, "fieldVal", "high"))

        Assert.Contains("<name>Priority</name>", Send(134, Request("info", "usrid", fx.User.Id, "action", 17)))
        Dim data As Manager = Request("info", "usrid", fx.User.Id, "action", 1)
        AddTable(data, "doclst", "docid", 101)
        Assert.Contains("<value>high</value>", Send(134, data))
    End Sub

    <Fact>
    Public Sub E_TopEvaluation_CountsTheFamiliesByStatus()
        ' Action 2 creates a new status and answers with its statId, which the comment on document
        ' 103 then uses.
        Dim stat As New Manager(Send(127, Request("info", "action", 2, "usrid", fx.User.Id, "stattxt", "relevant", "statval", 5, "statclr", 0, "staticon", "")))
        Assert.True(stat.SetTable("info"))
        Send(127, Request("info", "action", 6, "usrid", fx.User.Id, "docId", 103, "memid", 203, "statid", stat.ValNum("statId"), "cmttext", "keep"))

        Dim anl As Manager = Request("par", "usrid", fx.User.Id, "isYear", "false")
        AddTable(anl, "fam", "famId", 302)
        ' Document 103 is the only seeded member of family 302, so the count for the new status is
        ' 1; with isYear false, year comes back as 0.
        Assert.Contains("<anzahl>1</anzahl><year>0</year><txt>relevant</txt>", Send(144, anl))
    End Sub

    <Fact>
    Public Sub F_NetworkInfo_IsUpdated()
        Dim answer As String = ""
        ' Procedure -1002 runs after the comment and field tests because the refresh empties the
        ' seeded families.
        Assert.Equal(1, fx.Send(-1002, "", answer))

        ' The refresh asks the central server again and starts the patent info anew.
        Assert.NotEqual("", UserServerFixture.ReadValue(fx.UserDbPath, "select valD from Init where nme = 'LastDatabaseUpdate'"))
        Assert.Equal("0", UserServerFixture.ReadValue(fx.UserDbPath, "select count(*) from InPatInfo"))
    End Sub

    ''' <summary>
    ''' The client plugs Itf in (SetInternServerObject) and sends the same requests to it.
    ''' </summary>
    <Fact>
    Public Sub G_Itf_ServesTheSameProceduresInProcess()
        ' A fresh empty file lets Itf build its own tables, independent of the service's database,
        ' which F has emptied.
        Dim dbPath As String = IO.Path.Combine(fx.BaseDir, "itf.db")
        IO.File.WriteAllBytes(dbPath, New Byte() {})
        Dim itf As MessageCompClient.IMessageComp = New SipUserServer.Itf(dbPath, fx.User)
        ' The first request makes the tables and fetches the network info.
        Assert.Contains("CmtStatusList", itf.ExecuteProcess(127, Request("info", "action", 5, "usrid", fx.User.Id).Source).ReturnStr)
        fx.SeedNetwork(dbPath)

        itf.ExecuteProcess(127, Request("info", "action", 6, "usrid", fx.User.Id, "docId", 101, "memid", 201, "statid", MemoStatus, "cmttext", "in process").Source)
        Assert.Contains("<cmttext>in process</cmttext>", itf.ExecuteProcess(127, Request("info", "action", 9, "usrid", fx.User.Id, "docId", 101).Source).ReturnStr)

        Dim setReq As Manager = Request("info", "setnetcmt", "true", "usrid", fx.User.Id)
        AddTable(setReq, "netcmt", "famId", 301, "netCmt", "note", "LMod", "20240101000000", "memid", 201)
        itf.ExecuteProcess(81, setReq.Source)
        Dim getReq As Manager = Request("info", "usrid", fx.User.Id)
        AddTable(getReq, "memlst", "memid", 202)
        Assert.Equal("note", SipServerComm.ServerFamComment.ParseServerResponse(itf.ExecuteProcess(58, getReq.Source).ReturnStr))

        Dim db As New IxsaLix.Data.Database.Connector
        db.UseOpenedConnections = False
        db.Connect(dbPath)
        UserServerFixture.AddRows(db, "InDocField", "treeid, fldid, name", {4, 1, "Priority"})
        db.Close()
        ' CreateSetFieldXML builds the same set request that D writes by hand.
        itf.ExecuteProcess(134, SipServerComm.InAdditionalField.CreateSetFieldXML(fx.User.Id, 101, 1, "low"))
        ' A user outside the network's groups may not write the field.
        Assert.Equal(-8465L, itf.ExecuteProcess(134, SipServerComm.InAdditionalField.CreateSetFieldXML(99, 101, 1, "none")).ReturnId)
        Dim data As Manager = Request("info", "usrid", fx.User.Id, "action", 1)
        AddTable(data, "doclst", "docid", 101)
        Assert.Contains("<value>low</value>", itf.ExecuteProcess(134, data.Source).ReturnStr)

        Dim anl As Manager = Request("par", "usrid", fx.User.Id, "isYear", "false")
        AddTable(anl, "fam", "famId", 301)
        ' Family 301's only comment in this database is the one on document 101 with MemoStatus,
        ' hence one under Memo.
        Assert.Contains("<anzahl>1</anzahl><year>0</year><txt>Memo</txt>", itf.ExecuteProcess(144, anl.Source).ReturnStr)

        Assert.Equal("1", itf.ExecuteProcess(-1002, "").ReturnStr)
    End Sub

    <Fact>
    Public Sub H_UnknownProcedure_IsAnsweredEmpty()
        ' An unknown procedure number yields an empty answer with id 0 and a log entry, not an
        ' exception.
        Dim res As MessageCompClient.MessageCompResponse = New SipUserServer.Itf(fx.UserDbPath, fx.User).ExecuteProcess(77, "<x/>")
        Assert.Equal("", res.ReturnStr)
        Assert.Equal(0L, res.ReturnId)
        Assert.Contains("No server object found for :77", fx.LogText())

        ' Starting from Nothing shows that the empty answer is set by Send, and the service still
        ' reports success.
        Dim answer As String = Nothing
        Assert.Equal(1, fx.Send(77, "<x/>", answer))
        Assert.Equal("", answer)
    End Sub

    <Fact>
    Public Sub I_DatabaseThatCannotBeOpened()
        ' The folder does not exist, so the database cannot be opened; the test expects a
        ' NullReferenceException and checks the logged message naming the path.
        Dim badPath As String = IO.Path.Combine(fx.BaseDir, "no such folder", "user.db")
        Dim itf As New SipUserServer.Itf(badPath, fx.User)

        Assert.ThrowsAny(Of NullReferenceException)(Function() itf.ExecuteProcess(127, Request("info", "action", 9, "usrid", fx.User.Id, "docId", 101).Source))
        Assert.Contains("cannot connect to database: " & badPath, fx.LogText())
    End Sub

    ''' <summary>
    ''' Started by its command in a folder without config.ini, the program writes the template
    ''' and stops.
    ''' </summary>
    <Fact>
    Public Sub J_MissingConfigIni_IsCreatedAndTheProgramStops()
        ' A unique temp folder receives the assemblies and their .config files but no config.ini,
        ' so the program starts without one.
        Dim dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "usrsvr_" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(dir)
        For Each f As String In IO.Directory.GetFiles(fx.BaseDir)
            If f.EndsWith(".dll") OrElse f.EndsWith(".exe") OrElse f.EndsWith(".config") Then IO.File.Copy(f, IO.Path.Combine(dir, IO.Path.GetFileName(f)))
        Next
        Dim psi As New ProcessStartInfo("mono", "SipUserServer.exe") With {.WorkingDirectory = dir, .UseShellExecute = False}
        psi.EnvironmentVariables("MONO_IOMAP") = "all"

        Using p As Process = Process.Start(psi)
            Assert.True(p.WaitForExit(60000))
        End Using

        Assert.Contains("treeid = 4", IO.File.ReadAllText(IO.Path.Combine(dir, "config.ini")))
        Assert.Contains("Config File Created", IO.File.ReadAllText(IO.Path.Combine(dir, "SipUserServer.log")))
        ' Only reached when the asserts pass.
        IO.Directory.Delete(dir, True)
    End Sub

    <Fact>
    Public Sub K_RequestNamingAnotherUserBesideTheCaller_IsRefused()
        ' The info row names user 99 while a caller table names the tester; the server refuses
        ' such a mix with -1005.
        Dim x As Manager = Request("info", "action", 9, "usrid", 99, "docId", 101)
        AddTable(x, "caller", "usrid", fx.User.Id)
        Dim answer As String = ""
        Assert.Equal(-1005, fx.Send(127, x.Source, answer))
    End Sub

    ''' <summary>
    ''' Another client (from 127.0.0.2) keeps sending with an expired session; the tester, from
    ''' 127.0.0.1, is still served.
    ''' </summary>
    <Fact>
    Public Sub L_AnotherClientsBadRequests_DoNotLockOutTheTester()
        ServicePointManager.FindServicePoint(New Uri("http://localhost:" & fx.Port)).BindIPEndPointDelegate = Function(sp, remote, retry) New IPEndPoint(IPAddress.Parse("127.0.0.2"), 0)
        Dim other As SipUserServer.IServerInterface = New ServiceModel.ChannelFactory(Of SipUserServer.IServerInterface)(IxsaLix.WCF.Tools.GetHTTPBinding(),
            New ServiceModel.EndpointAddress("http://localhost:" & fx.Port & "/MsgCompWCFSvc")).CreateChannel()
        Dim answer As String = ""
        ' Ten refused requests from the other address, each logged with its IP address.
        For i As Integer = 1 To 10
            Assert.Equal(-1005, fx.Send(127, Request("info", "action", 9, "usrid", fx.User.Id, "docId", 101).Source, answer, "expired", other))
        Next
        Assert.Contains("Ip-Address: 127.0.0.2", fx.LogText())

        ' The tester's own request is still served (Send checks the result 1).
        Send(127, Request("info", "action", 9, "usrid", fx.User.Id, "docId", 101))
    End Sub

    <Fact>
    Public Sub Z_Stop_ClosesTheService()
        ' Named with Z so it runs last, as no test can reach the service after it.
        fx.Service.Close()

        Assert.Contains("Closed", fx.LogText())
        ' With the service closed, nothing listens on the port any more, so the connect attempt
        ' throws.
        Assert.ThrowsAny(Of SocketException)(Function() New TcpClient("127.0.0.1", fx.Port))
    End Sub

End Class
