Imports IxsaLix.Data.XML
Imports MemDataDownload

''' <summary>
''' The member data download (027): members queued, sent in one request (SBODownloadMemberData)
''' and handed back through DownloadReady.
''' </summary>
Public Class MemDataDownloadTests

    ''' <summary>Server answer: a comment and biblio row for every member asked for.</summary>
    Private Shared Function MemberAnswer(ByVal procNo As Integer, ByVal req As String) As String
        ' Collects memId from every row of cmtLst. A request without that table produces empty
        ' Comment and Biblio tables.
        Dim r As New Manager(req)
        Dim ids As New List(Of Long)
        If r.SetTable("cmtLst") Then
            Do Until r.EOF
                ids.Add(r.ValNum("memId"))
                r.MoveNext()
            Loop
        End If
        Dim x As New Manager
        x.AddTable("Comment")
        x.AddField("memId")
        x.AddField("cmt")
        x.AddField("usrnme")
        ' One Comment row per requested member, with the text "comment " followed by its id.
        For Each id As Long In ids
            x.AddNew()
            x.ValNum("memId") = id
            x.ValStr("cmt") = "comment " & id
            x.ValStr("usrnme") = "anna"
        Next
        x.AddTable("Biblio")
        x.AddField("memId")
        x.AddField("rs")
        ' One Biblio row per member with rs 2; the member's BiblioValue later reports this as
        ' LegalState 2.
        For Each id As Long In ids
            x.AddNew()
            x.ValNum("memId") = id
            x.ValNum("rs") = 2
        Next
        Return x.Source
    End Function

    ''' <summary>
    ''' xUnit creates a new instance for each test, so the language is loaded before every test.
    ''' </summary>
    Public Sub New()
        ' the program's start has loaded the language (the request names it)
        LngSelect.LocalisationDb.GetLng(77)
    End Sub

    Private Shared Function Download(ByVal itf As Itf, ByVal mem() As Integer, ByVal opt As DownloadParameterType) As MemberList
        Dim res As MemberList = Nothing
        ' DownloadReady arrives later, so the caller blocks on this event. If no answer comes
        ' within 20 seconds, WaitOne returns False and the assert fails rather than hanging.
        Dim done As New Threading.ManualResetEvent(False)
        ' Stores the returned list and signals the event. The handler is removed afterwards so a
        ' later Download on the same itf does not also trigger it.
        Dim h As Itf.DownloadReadyEventHandler = Sub(m, o)
                                                     res = m
                                                     done.Set()
                                                 End Sub
        AddHandler itf.DownloadReady, h
        itf.AddMember(mem, opt)
        Assert.True(done.WaitOne(20000))
        RemoveHandler itf.DownloadReady, h
        Return res
    End Function

    <Fact>
    Public Sub MembersAreQueuedDownloadedAndKept()
        ' The number of requests recorded by this server shows how many times the Itf actually
        ' asked.
        Dim server As InternServer = InternServer.Register(AddressOf MemberAnswer, SipServerComm.ServerObject.Type.SBODownloadMemberData)
        Dim itf As New Itf
        itf.Init(7)

        ' The download options are flags, so Comment Or Biblio asks for both in one request.
        Dim res As MemberList = Download(itf, {11, 12}, DownloadParameterType.Comment Or DownloadParameterType.Biblio)
        ' The keys are sorted before comparing, so the test does not depend on the order of the
        ' MemberList.
        Assert.Equal(New Integer() {11, 12}, res.Keys.OrderBy(Function(k) k).ToArray)
        Dim cmt As CommentValue = res(12).Parameters(DownloadParameterType.Comment).Value
        Assert.Equal("comment 12", cmt.Comment)
        Assert.Equal("anna", cmt.UsrName)
        Assert.Equal(2, CType(res(11).Parameters(DownloadParameterType.Biblio).Value, BiblioValue).LegalState)

        ' Biblio is kept: asking again is answered from the queue's list without a request.
        Dim again As MemberList = Download(itf, {11}, DownloadParameterType.Biblio)
        ' The same member object comes back, and the server saw only one request, so the second
        ' Biblio ask was answered from what was kept.
        Assert.Same(res(11), again(11))
        Assert.Single(server.Requests)
    End Sub

    <Fact>
    Public Sub AFailedRequestStillAnswersWithoutValues()
        ' Every request throws, which exercises the failure path of the download.
        InternServer.Register(Function(p, r)
                                  Throw New InvalidOperationException("server down")
                              End Function, SipServerComm.ServerObject.Type.SBODownloadMemberData)
        Dim itf As New Itf
        itf.Init(7)

        Dim res As MemberList = Download(itf, {21}, DownloadParameterType.Comment)
        ' Even on failure each member comes back with its parameter Ready and its value Nothing,
        ' so a caller waiting for DownloadReady is still answered.
        Assert.Null(res(21).Parameters(DownloadParameterType.Comment).Value)
        Assert.Equal(DownloadParameterStatus.Ready, res(21).Parameters(DownloadParameterType.Comment).Status)
    End Sub

End Class
