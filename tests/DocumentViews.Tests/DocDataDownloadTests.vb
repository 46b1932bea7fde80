Imports IxsaLix.Data.XML
Imports DocDataDownload

''' <summary>
''' The document download (015): the request built from the documents, the server's reply parsed
''' into their values, and the error paths: a document the server does not know, an error reply,
''' a cancelled download.
''' </summary>
Public Class DocDataDownloadTests

    ''' <summary>
    ''' User 7: the test expects this id as "usrId" in the sent request.
    ''' </summary>
    Private ReadOnly usr As New IxsaLix.Types.User(7, "tester")

    ''' <summary>
    ''' The server's reply: title, applicants and bibliographic data of document 501, the one
    ''' document it knows; the tables stay empty for any other.
    ''' </summary>
    Private Shared Function Reply(ByVal xml As String) As String
        ' The reply depends only on the docId of the request's "titleLst" table. For any other id,
        ' each table is added with an empty row array, so the tables exist but stay empty.
        Dim req As New Manager(xml)
        Dim x As New Manager
        Dim known As Boolean = InternServer.Value(req, "titleLst", "docId") = "501"
        ' The title holds an escaped ampersand; the test expects a plain "&" in
        ' FullTextValue.Text, so the entity must be decoded on the way in.
        InternServer.AddTable(x, "Title", {"docId", "title", "orgCC", "orgDocNo", "orgKd", "orgLg"}, If(known, {New Object() {"501", "Pump &amp; valve", "EP", "1234567", "A1", "en"}}, {}))
        ' Two applicant rows for the same document; their order must survive into
        ' AppInvValue.List.
        InternServer.AddTable(x, "Applicant", {"docId", "auId", "ass"}, If(known, {New Object() {"501", "11", "ACME"}, New Object() {"501", "12", "Umbrella"}}, {}))
        ' rs "4" is expected as LegalState 4, and priono as PrioAppNo.
        InternServer.AddTable(x, "Biblio", {"docId", "pubDat", "filed", "rs", "priocc", "priono", "priokd", "priofiled"}, If(known, {New Object() {"501", #3/1/2020#, #2/1/2019#, "4", "DE", "1000", "A", #1/1/2018#}}, {}))
        Return x.Source
    End Function

    <Fact>
    Public Sub DocumentDataIsRequestedAndParsed()
        ' The lambda ignores the procedure number and answers every download with Reply.
        Dim svr As InternServer = InternServer.Register(Function(p, req) Reply(req), CInt(SipServerComm.ServerObject.Type.C_DATADOWNLOAD))
        ' Document 501 of member 101 with three download flags. Since no image flag is set, no
        ' "imgLst" table may appear in the request.
        Dim d As New Document(501, 101, DownloadParameter.Title Or DownloadParameter.Applicant Or DownloadParameter.Biblio)
        Dim itf As New Itf
        itf.Init(usr)
        ' DownloadReady is raised off the test thread, so the handler signals this event and the
        ' test waits on it with a 5 s limit.
        Dim ready As New Threading.ManualResetEvent(False)
        Dim got As Document() = Nothing, gotLng As String = Nothing
        AddHandler itf.DownloadReady, Sub(dd, lng)
                                          got = dd : gotLng = lng
                                          ready.Set()
                                      End Sub

        ' Returns before the reply arrives; the results come only through DownloadReady.
        itf.DownloadAsync(d, "en")

        Assert.True(ready.WaitOne(5000))
        ' The first recorded request is the download itself.
        Dim sent As New Manager(svr.Requests(0))
        ' Each requested part goes into its own table: the title by docId, the applicants by
        ' memId, the biblio by docId.
        Assert.Equal("en", InternServer.Value(sent, "info", "language"))
        Assert.Equal("7", InternServer.Value(sent, "info", "usrId"))
        Assert.Equal("501", InternServer.Value(sent, "titleLst", "docId"))
        Assert.Equal("101", InternServer.Value(sent, "assLst", "memId"))
        Assert.Equal("501", InternServer.Value(sent, "bibLst", "docId"))
        ' Value gives Nothing for a table the request lacks.
        Assert.Null(InternServer.Value(sent, "imgLst", "docId"))

        ' The event hands back the same Document objects, filled in place, together with the
        ' language that was asked for.
        Assert.Same(d, got(0))
        Assert.Equal("en", gotLng)
        ' Values is keyed by DownloadParameter, one entry per downloaded part.
        Dim title As FullTextValue = d.Values(DownloadParameter.Title)
        Assert.Equal("Pump & valve", title.Text)
        Assert.Equal("EP", title.OrgCC)
        Assert.Equal({"ACME", "Umbrella"}, CType(d.Values(DownloadParameter.Applicant), AppInvValue).List.Values.ToArray())
        Dim bib As BiblioValue = d.Values(DownloadParameter.Biblio)
        Assert.Equal(#3/1/2020#, bib.Published)
        Assert.Equal(4, bib.LegalState)
        Assert.Equal("1000", bib.PrioAppNo)
    End Sub

    ''' <summary>
    ''' A family member takes its priority kind from the Biblio row (P), not the application kind of
    ''' its Family row (A).
    ''' </summary>
    <Fact>
    Public Sub FamilyMemberTakesPriorityKind()
        ' The reply ignores the request. The Family row carries application data EP 19150001 A,
        ' while the Biblio row carries the priority US 62555222 P.
        InternServer.Register(Function(p, req)
                                  Dim x As New Manager
                                  InternServer.AddTable(x, "Family", {"docId", "memId", "famId", "cc", "docNo", "kd", "filed", "pubDat", "rs", "appcc", "appno", "appkd"},
                                                        New Object() {"501", "101", "9", "EP", "1234567", "A1", #2/1/2019#, #3/1/2020#, "4", "EP", "19150001", "A"})
                                  InternServer.AddTable(x, "Biblio", {"docId", "pubDat", "filed", "rs", "priocc", "priono", "priokd", "priofiled"},
                                                        New Object() {"501", #3/1/2020#, #2/1/2019#, "4", "US", "62555222", "P", #1/1/2018#})
                                  Return x.Source
                              End Function, CInt(SipServerComm.ServerObject.Type.C_DATADOWNLOAD))
        Dim d As New Document(501, 101, DownloadParameter.Family Or DownloadParameter.Biblio)

        ' The synchronous download returns True when the reply was parsed.
        Assert.True(DataDownloader.Download({d}, usr, "en"))
        ' FamilyValue.List is keyed by document id, here 501.
        Dim mem As SipServerComm.SipPatentMember = CType(d.Values(DownloadParameter.Family), FamilyValue).List(501)
        ' Country, number and kind must all come from the Biblio row; an "A" here would mean the
        ' Family row's application kind won.
        Assert.Equal("US 62555222 P", mem.PrioCC & " " & mem.PrioAppNo & " " & mem.PrioKD)
    End Sub

    ''' <summary>
    ''' A member keeps its dated priority when another Biblio row of it has no priority date, in
    ''' either order of the rows.
    ''' </summary>
    <Fact>
    Public Sub FamilyMemberKeepsDatedPriority()
        ' Runs the same check with the dated Biblio row first and then second.
        For Each first As Boolean In {True, False}
            ' Copied into a local that the registered lambda captures, so the reply built inside
            ' Download uses this pass's order.
            Dim datedFirst As Boolean = first
            InternServer.Register(Function(p, req)
                                      Dim x As New Manager
                                      Dim withDate As Object() = {"501", #3/1/2020#, #2/1/2019#, "4", "US", "62555222", "P", #1/1/2018#}
                                      ' Same document, but with another priority and an empty
                                      ' priority date.
                                      Dim noDate As Object() = {"501", #3/1/2020#, #2/1/2019#, "4", "DE", "1000", "A", ""}
                                      InternServer.AddTable(x, "Family", {"docId", "memId", "famId", "cc", "docNo", "kd"}, New Object() {"501", "101", "9", "EP", "1234567", "A1"})
                                      InternServer.AddTable(x, "Biblio", {"docId", "pubDat", "filed", "rs", "priocc", "priono", "priokd", "priofiled"},
                                                            If(datedFirst, withDate, noDate), If(datedFirst, noDate, withDate))
                                      Return x.Source
                                  End Function, CInt(SipServerComm.ServerObject.Type.C_DATADOWNLOAD))
            Dim d As New Document(501, 101, DownloadParameter.Family Or DownloadParameter.Biblio)

            Assert.True(DataDownloader.Download({d}, usr, "en"))
            Dim mem As SipServerComm.SipPatentMember = CType(d.Values(DownloadParameter.Family), FamilyValue).List(501)
            ' The date is formatted as yyyyMMdd so that it can be compared as part of one string.
            Assert.Equal("US 62555222 P 20180101", mem.PrioCC & " " & mem.PrioAppNo & " " & mem.PrioKD & " " & mem.PrioFiled.ToString("yyyyMMdd"))
        Next
    End Sub

    ''' <summary>
    ''' A document the server does not know gets empty texts and nothing else; an error reply (no
    ''' XML) fails the download and leaves the values empty.
    ''' </summary>
    <Fact>
    Public Sub UnknownDocumentAndErrorReply()
        ' While answer is Nothing, If falls back to Reply. Once it is set, the raw string is
        ' returned unchanged.
        Dim answer As String = Nothing
        InternServer.Register(Function(p, req) If(answer, Reply(req)), CInt(SipServerComm.ServerObject.Type.C_DATADOWNLOAD))

        ' Document 999 is unknown to Reply, so every table in the answer is empty.
        Dim unknown As New Document(999, DownloadParameter.Title Or DownloadParameter.Applicant)
        ' Empty tables still count as a successful download.
        Assert.True(DataDownloader.Download({unknown}, usr, "en"))
        ' The title entry exists but holds an empty text, while no applicant entry is created.
        Assert.Equal("", CType(unknown.Values(DownloadParameter.Title), FullTextValue).Text)
        Assert.False(unknown.Values.ContainsKey(DownloadParameter.Applicant))

        ' A reply that is not XML at all.
        answer = "Error: no download permission"
        Dim d As New Document(501, DownloadParameter.Title)
        Dim xml As String = ""
        ' This overload returns the raw reply through xml, so a failed download can show it: here
        ' the error text itself.
        Assert.False(DataDownloader.Download({d}, usr, "en", xml))
        Assert.Equal(answer, xml)
        ' A failed download adds no values, not even an empty title.
        Assert.Empty(d.Values)
    End Sub

    ''' <summary>
    ''' A document cancelled while its download runs is left out of DownloadReady; a later download
    ''' of the same document is delivered again.
    ''' </summary>
    <Fact>
    Public Sub CancelledDownloadIsNotDelivered()
        ' arrived signals that the request has reached the stub; gate holds the reply back until
        ' the test has cancelled.
        Dim arrived As New Threading.ManualResetEvent(False), gate As New Threading.ManualResetEvent(False)
        InternServer.Register(Function(p, req)
                                  arrived.Set()
                                  ' The 5 s limit keeps the stub from blocking forever if the test
                                  ' fails before opening the gate.
                                  gate.WaitOne(5000)
                                  Return Reply(req)
                              End Function, CInt(SipServerComm.ServerObject.Type.C_DATADOWNLOAD))
        Dim itf As New Itf
        itf.Init(usr)
        ' An AutoResetEvent resets after each wait, so the second wait needs a second
        ' DownloadReady.
        Dim ready As New Threading.AutoResetEvent(False)
        Dim got As Document() = Nothing
        AddHandler itf.DownloadReady, Sub(dd, lng)
                                          got = dd
                                          ready.Set()
                                      End Sub

        ' Called without a language.
        itf.DownloadAsync(New Document(501, DownloadParameter.Title))
        Assert.True(arrived.WaitOne(5000))
        ' Cancels by document id while the server is still holding the reply.
        itf.Cancel(501)
        gate.Set()
        Assert.True(ready.WaitOne(5000))
        ' DownloadReady is still raised, but with an empty array.
        Assert.Empty(got)

        ' The cancel does not carry over: a new download of id 501 is delivered with one document.
        itf.DownloadAsync(New Document(501, DownloadParameter.Title))
        Assert.True(ready.WaitOne(5000))
        Assert.Single(got)
    End Sub

End Class
