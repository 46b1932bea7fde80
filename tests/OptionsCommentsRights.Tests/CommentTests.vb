Imports IxsaLix.Data.Database
Imports IxsaLix.Data.XML
Imports SipServerComm

''' <summary>
''' The comment client (007): comments read from the server into the user's database (GetComment),
''' a comment written (SetComment) and the local and server comments merged (CommentMerger, with
''' its compare dialog). The server's side is a small intern server object.
''' </summary>
Public Class CommentTests
    Implements IDisposable

    ''' <summary>
    ''' This list holds each database file the test creates, and Dispose deletes them. xUnit builds
    ''' a new instance for every test, so a list holds only that test's files.
    ''' </summary>
    Private dbFiles As New List(Of String)

    ''' <summary>
    ''' The user's database: two families (11: EP 1234567, member 101; 12: DE 1000, member 102), an
    ''' Init table and the comment table netCmt.
    ''' </summary>
    Private Function CreateUserDb() As String
        ' a new file each time: IxsaLix keeps the connections of a path open across its users
        Dim dbPath As String = IO.Path.Combine(IO.Path.GetTempPath(), "incmt_" & Guid.NewGuid().ToString("N") & ".db")
        dbFiles.Add(dbPath)
        Dim cn As New Connector
        cn.CreateDb(dbPath)
        ' Init's lastCmtLoad row is the time GetCmt sends as lstacc and then replaces with the
        ' server's new time.
        cn.Execute("create table Init (Par text primary key, valStr text, valLng integer)")
        cn.Execute("create table mem (memId integer primary key, lastLoad date)")
        cn.Execute("create table fam (famId integer, docId integer)")
        cn.Execute("create table fRel (famId integer, memId integer)")
        cn.Execute("create table DocRel (docId integer, memId integer, CC text, DocNo text, KD text)")
        cn.Execute("create table Title (docId integer, title text)")
        ' toMerge defaults to 0. The merge tests read it as the flag for comments left to the next
        ' merge.
        cn.Execute("create table netCmt (famId integer primary key, memId integer, netCmt text, netCmtLMod date, svrCmtLMod date, toMerge integer default 0)")
        cn.Execute("insert into Init (Par, valStr) values ('lastCmtLoad', '20240101000000')")
        ' Family 11 maps to document 501 and member 101 (EP 1234567 A1). Family 12 maps to 502 and
        ' 102 (DE 1000 A).
        cn.Execute("insert into fam values (11, 501)")
        cn.Execute("insert into fam values (12, 502)")
        cn.Execute("insert into fRel values (11, 101)")
        cn.Execute("insert into fRel values (12, 102)")
        cn.Execute("insert into DocRel values (501, 101, 'EP', '1234567', 'A1')")
        cn.Execute("insert into DocRel values (502, 102, 'DE', '1000', 'A')")
        cn.Execute("insert into Title values (501, 'Pump')")
        cn.Execute("insert into Title values (502, 'Valve')")
        cn.Close()
        Return dbPath
    End Function

    ''' <summary>
    ''' Opens its own connection and returns the first column of the first row as text. It returns
    ''' Nothing when there is no row or the value is NULL, which lets tests use Assert.Null.
    ''' </summary>
    Private Shared Function Query(ByVal dbPath As String, ByVal sql As String) As String
        Dim cn As New Connector
        cn.Connect(dbPath)
        Dim rs As RecordSet = cn.GetRecordSet(sql)
        Dim val As String = Nothing
        If rs.ReadNext AndAlso Not IsDBNull(rs.Value(0)) Then val = CStr(rs.Value(0))
        rs.Close()
        cn.Close()
        Return val
    End Function

    ''' <summary>
    ''' Parses a request or reply text and reads one field of one table through InternServer.Value.
    ''' </summary>
    Private Shared Function Request(ByVal xml As String, ByVal table As String, ByVal field As String) As String
        Return InternServer.Value(New Manager(xml), table, field)
    End Function

    <Fact>
    Public Sub NewCommentsAreReadFromTheServer()
        Dim db As String = CreateUserDb()
        Dim svr As InternServer = InternServer.Register(
            Function(procNo, req)
                Dim x As New Manager
                ' GetCmt calls this server twice: first with info/getnewcmt "true" to learn the
                ' changed members, then to fetch their comments. The handler tells the two calls
                ' apart by that flag.
                If Request(req, "info", "getnewcmt") = "true" Then
                    ' the members whose comments changed since lstacc, and the server's new time
                    InternServer.AddTable(x, "result", {"lstacc"}, New Object() {"20240301120000"})
                    InternServer.AddTable(x, "cmtlst", {"memid"}, New Object() {"101"})
                Else
                    ' This is member 101's comment, with its change time and user id.
                    InternServer.AddTable(x, "cmtlst", {"memid", "cmt", "lmod", "lmodusr"}, New Object() {"101", "server note", #3/1/2024 11:00:00 AM#, "5"})
                End If
                Return x.Source
            End Function, CInt(ServerObject.Type.newComments))

        ' Runs for user 7 against the new database. True means comments were loaded.
        Assert.True(New InCmt.GetComment().GetCmt(7, db))

        Assert.Equal("20240101000000", Request(svr.Requests(0), "info", "lstacc"))
        ' The second request lists the member ids that the first reply returned.
        Assert.Equal("101", Request(svr.Requests(1), "memlst", "memid"))
        ' Member 101 belongs to family 11, so the comment is stored under famId 11, and
        ' lastCmtLoad takes the server's lstacc.
        Assert.Equal("server note", Query(db, "select netCmt from netCmt where famId = 11"))
        Assert.Equal("101", Query(db, "select memId from netCmt where famId = 11"))
        Assert.Equal("20240301120000", Query(db, "select valStr from Init where Par = 'lastCmtLoad'"))
    End Sub

    <Fact>
    Public Sub NothingNewOrAnUnreadableReplyChangesNothing()
        Dim db As String = CreateUserDb()
        Dim reply As String = ""
        ' The lambda captures reply, so assigning it later changes what the registered server
        ' answers.
        InternServer.Register(Function(procNo, req) reply, CInt(ServerObject.Type.newComments))

        ' Both an empty reply and a text that is not XML give False.
        Assert.False(New InCmt.GetComment().GetCmt(7, db))
        reply = "no network permission"
        Assert.False(New InCmt.GetComment().GetCmt(7, db))

        ' No comment row was written, and lastCmtLoad is unchanged.
        Assert.Null(Query(db, "select netCmt from netCmt"))
        Assert.Equal("20240101000000", Query(db, "select valStr from Init where Par = 'lastCmtLoad'"))
    End Sub

    <Fact>
    Public Sub CommentIsSetOnTheServerAndStoredLocally()
        Dim db As String = CreateUserDb()
        Dim svr As InternServer = InternServer.Register(
            Function(procNo, req)
                Dim x As New Manager
                ' The server confirms the change with family 12, the change time and user 7.
                InternServer.AddTable(x, "info", {"famid", "lmodtme", "lmodusr"}, New Object() {"12", #3/5/2024 9:30:00 AM#, "7"})
                Return x.Source
            End Function, CInt(ServerObject.Type.Member))

        Dim sc As New InCmt.SetComment
        ' Member 102 belongs to family 12, and the text has surrounding spaces.
        Assert.True(sc.SetCmt(7, db, 102, " new text "))

        Assert.Equal("wrtcmt", Request(svr.Requests(0), "info", "state"))
        ' The request carries the text trimmed, while the local table keeps it untrimmed, as the
        ' last assert shows.
        Assert.Equal("new text", Request(svr.Requests(0), "cmt", "cmt"))
        Assert.False(sc.restartDlg)
        Assert.Equal(" new text ", Query(db, "select netCmt from netCmt where famId = 12"))
    End Sub

    ''' <summary>
    ''' The local comment of family 11 differs from the server's: the user keeps an edited text,
    ''' which is stored and sent back. Member 102 is locked by another user: it is flagged for the
    ''' next merge and reported.
    ''' </summary>
    <Fact>
    Public Sub MergeKeepsTheChosenCommentAndFlagsLockedPatents()
        ' Family 11's local comment changed after the last server load (netCmtLMod later than
        ' svrCmtLMod) and is flagged with toMerge 1. Family 12's comment is unchanged and
        ' unflagged.
        Dim db As String = CreateUserDb()
        Dim cn As New Connector
        cn.Connect(db)
        ' changed here after the last load from the server
        cn.Execute("insert into netCmt values (11, 101, 'local note', '2024-02-01 10:00:00', '2024-01-15 08:00:00', 1)")
        cn.Execute("insert into netCmt values (12, 102, 'other', '2024-01-15 08:00:00', '2024-01-15 08:00:00', 0)")
        cn.Close()
        Dim svr As InternServer = InternServer.Register(
            Function(procNo, req)
                Dim x As New Manager
                ' The server holds a newer comment for member 101 and reports member 102 as locked
                ' by another user.
                InternServer.AddTable(x, "svrCmt", {"memId", "lMod", "usrNme", "cmt"}, New Object() {"101", #3/1/2024 11:00:00 AM#, "anna", "server note"})
                InternServer.AddTable(x, "lockCmt", {"memid", "lockusrnme", "email"}, New Object() {"102", "bert", "bert@example.org"})
                Return x.Source
            End Function, CInt(ServerObject.Type.comments))

        Dim shown As String = ""
        Dim messages As New List(Of String)
        ' The Timer-based answerers act on the compare dialog and the message box that Merge
        ' opens. They are stopped in Finally so that they cannot act on forms of later tests.
        Dim cmp As Timer = InternServer.Answering(Of InCmt.frmCommentCompare)(
            Sub(f)
                shown = String.Join("|", {"txtLcl", "txtSvr"}.Select(Function(n) f.Controls.Find(n, True)(0).Text))
                f.Controls.Find("txtNew", True)(0).Text = "merged note"
                CType(f.Controls.Find("btnOk", True)(0), Button).PerformClick()
            End Sub)
        Dim msg As Timer = InternServer.Answering(Of IxsaLix.Forms.DialogBox)(
            Sub(f)
                messages.Add(GetAllText(f))
                f.Close()
            End Sub)
        Try
            ' The empty third argument means no server answer is given, so Merge sends its own
            ' request, Requests(0).
            Call New InCmt.CommentMerger().Merge(7, db, "")
        Finally
            cmp.Stop()
            msg.Stop()
        End Try

        ' the request carries the flagged local comment
        Assert.Equal("local note", Request(svr.Requests(0), "netcmt", "netCmt"))
        Assert.Equal("local note|server note", shown)
        ' The edited text replaces the local comment, is sent in a second request and clears the
        ' flag.
        Assert.Equal("merged note", Query(db, "select netCmt from netCmt where famId = 11"))
        Assert.Equal("merged note", Request(svr.Requests(1), "netcmt", "netCmt"))
        Assert.Equal("0", Query(db, "select toMerge from netCmt where famId = 11"))
        ' Family 12 is locked, so it stays flagged, and the only message names its document and
        ' the locking user.
        Assert.Equal("1", Query(db, "select toMerge from netCmt where famId = 12"))
        Assert.Single(messages)
        Assert.Contains("DE 1000 A", messages(0))
        Assert.Contains("bert", messages(0))
    End Sub

    ''' <summary>
    ''' A later answer flags the comment for the next merge; a stop answer flags nothing and ends
    ''' the merge, so the next differing comment is not shown.
    ''' </summary>
    <Fact>
    Public Sub LaterFlagsTheCommentAndStopEndsTheMerge()
        Dim db As String = CreateUserDb()
        Dim cn As New Connector
        cn.Connect(db)
        ' All three families differ from the server (a/a2, b/b2, c/c2) and none is flagged. Family
        ' 13 gets its member, document and title here.
        cn.Execute("insert into netCmt values (11, 101, 'a', '2024-01-15 08:00:00', '2024-01-15 08:00:00', 0)")
        cn.Execute("insert into netCmt values (12, 102, 'b', '2024-01-15 08:00:00', '2024-01-15 08:00:00', 0)")
        cn.Execute("insert into fRel values (13, 103)")
        cn.Execute("insert into DocRel values (503, 103, 'US', '42', 'B1')")
        cn.Execute("insert into Title values (503, 'Gear')")
        cn.Execute("insert into netCmt values (13, 103, 'c', '2024-01-15 08:00:00', '2024-01-15 08:00:00', 0)")
        cn.Close()
        Dim reply As New Manager
        InternServer.AddTable(reply, "svrCmt", {"memId", "lMod", "usrNme", "cmt"}, New Object() {"101", #3/1/2024#, "anna", "a2"},
                              New Object() {"102", #3/1/2024#, "anna", "b2"}, New Object() {"103", #3/1/2024#, "anna", "c2"})

        ' The first dialog answers Later and the second answers Stop. A third Dequeue would throw
        ' on the empty queue.
        Dim answers As New Queue(Of String)({"btnLater", "btnStop"})
        Dim shown As Integer = 0
        Dim cmp As Timer = InternServer.Answering(Of InCmt.frmCommentCompare)(
            Sub(f)
                shown += 1
                CType(f.Controls.Find(answers.Dequeue(), True)(0), Button).PerformClick()
            End Sub)
        Try
            ' the server's answer is given, so no request is sent
            Call New InCmt.CommentMerger().Merge(7, db, reply.Source)
        Finally
            cmp.Stop()
        End Try

        ' Only two dialogs were shown, because Stop ended the merge before family 13.
        Assert.Equal(2, shown)
        ' Later leaves family 11's text and sets its flag. Stop leaves family 12 unflagged, and
        ' family 13 is untouched.
        Assert.Equal("1", Query(db, "select toMerge from netCmt where famId = 11"))
        Assert.Equal("a", Query(db, "select netCmt from netCmt where famId = 11"))
        Assert.Equal("0", Query(db, "select toMerge from netCmt where famId = 12"))
        Assert.Equal("c", Query(db, "select netCmt from netCmt where famId = 13"))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each f As String In dbFiles
            IO.File.Delete(f)
        Next
    End Sub

    ''' <summary>
    ''' Collects the text of every nested control depth-first, each preceded by a space, so a
    ''' message can be searched whichever label holds the words.
    ''' </summary>
    Private Shared Function GetAllText(ByVal c As Control) As String
        Dim s As String = ""
        For Each child As Control In c.Controls
            s &= " " & child.Text & GetAllText(child)
        Next
        Return s
    End Function

End Class
