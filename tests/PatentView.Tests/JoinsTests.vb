Imports System.Reflection
Imports SipServerComm

''' <summary>
''' The comment merge (007), the family note and its history (012), the field history (023) and the
''' evaluation (034), each through Start's joining: the user server in process and the central
''' server's stand-in. The user's tree and a second member, which the network info would bring,
''' are written into the user database as the fixture does; the tree is taken away afterwards.
''' </summary>
<Collection("PatentView")>
Public Class JoinsTests
    Implements IDisposable

    ''' <summary>
    ''' Fixture shared by the PatentView collection; its DataDir holds userdata.db, and its OnUi
    ''' runs code on the windows' thread and rethrows the code's failures wrapped in a
    ''' TargetInvocationException.
    ''' </summary>
    Private ReadOnly fx As PatentViewFixture
    Private ReadOnly usrId As Long = CentralServer.Procedures.UserId("tester")

    ''' <summary>
    ''' Runs before each test: it makes the user superadmin of tree 1 and adds document 103, member
    ''' 203 of family 302, beside the fixture's document 101 of family 301.
    ''' </summary>
    Public Sub New(ByVal fixture As PatentViewFixture)
        fx = fixture
        Sql(IO.Path.Combine(fx.DataDir, "userdata.db"), "insert or replace into InUsrTree (usrid, treeid, issuperadmin) values (" & usrId & ", 1, 1)",
            "insert or replace into InPatInfo values (103, 203, 302, 'EP', '1000002', 'A1')")
    End Sub

    ''' <summary>
    ''' Runs after each test and deletes every row of InUsrTree, not only this user's; the InPatInfo
    ''' rows stay.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Sql(IO.Path.Combine(fx.DataDir, "userdata.db"), "delete from InUsrTree")
    End Sub

    ''' <summary>
    ''' Creates the database file when it is missing (as for merge.db and device.db), runs the
    ''' statements in the given order, then closes the connection.
    ''' </summary>
    Private Shared Sub Sql(ByVal dbPath As String, ByVal ParamArray statements() As String)
        Dim db As New IxsaLix.Data.Database.Connector
        db.UseOpenedConnections = False
        If Not IO.File.Exists(dbPath) Then db.CreateDb(dbPath) Else db.Connect(dbPath)
        Array.ForEach(statements, Sub(s) db.Execute(s))
        db.Close()
    End Sub

    ''' <summary>
    ''' Comment texts of the member's history in its family for this user, in the order
    ''' GetCommentHistory returns them.
    ''' </summary>
    Private Function History(ByVal memId As Long, ByVal famId As Long) As String()
        Return ServerDocComment.GetCommentHistory(memId, famId, usrId).Cast(Of FamilyComment).Select(Function(c) c.Comment).ToArray
    End Function

    <Fact>
    Public Sub CommentMerge_StoresTheChangedComments_InTheFamiliesHistory()
        Dim pwDb As String = IO.Path.Combine(fx.DataDir, "merge.db")
        ' Both rows carry toMerge 1, one on each family: member 201 of family 301 from the
        ' fixture, and member 203 of family 302 from the constructor.
        Sql(pwDb, "create table netCmt (famId integer primary key, memId integer, netCmt text, netCmtLMod date, svrCmtLMod date, toMerge integer default 0)",
            "insert into netCmt values (301, 201, 'merged blade', null, null, 1)", "insert into netCmt values (302, 203, 'merged hub', null, null, 1)")

        fx.OnUi(Sub() Call New InCmt.CommentMerger().Merge(usrId, pwDb, ""))

        Assert.Contains("merged blade", History(201, 301))
        Assert.Contains("merged hub", History(203, 302))
    End Sub

    <Fact>
    Public Sub FamilyNote_IsListedByTheCommentHistory()
        ' as the comment window (frmCmt) sends its family note
        Dim notes As New ServerFamCmtList(usrId)
        ' The member and family are set before Add, which gives only the member and the text.
        notes.SetFamMemId(201, 301)
        notes.Add(201, "note of the view")
        notes.Upload()

        Assert.Contains("note of the view", History(201, 301))
    End Sub

    <Fact>
    Public Sub FieldHistory_OffersTheFirstValue()
        Sql(IO.Path.Combine(fx.DataDir, "userdata.db"), "insert or replace into InDocField values (1, 3, 'Priority')")
        Dim msg As String = ""
        Call New InAdditionalField().SetFieldValue(usrId, 101, 3, "high", msg)
        ' The pause of over a second separates the two settings in time; the test expects "high",
        ' the first value, as the previous version.
        Threading.Thread.Sleep(1100)
        Call New InAdditionalField().SetFieldValue(usrId, 101, 3, "low", msg)
        Dim devDb As String = IO.Path.Combine(fx.DataDir, "device.db")
        ' docRel ties document 101 to EP 1000001 A1, the same number as the fixture's InPatInfo
        ' row.
        Sql(devDb, "create table docRel (docId integer, cc text, docNo text, kd text)", "insert into docRel values (101, 'EP', '1000001', 'A1')")

        Dim value As String = ""
        fx.OnUi(Sub()
                    ' GetPrevVersion opens frmHistory and waits on this thread, so a timer on the
                    ' same thread does the user's part; it stops at its first tick with the form
                    ' visible, so it acts only once.
                    Dim t As New Timer With {.Interval = 100}
                    AddHandler t.Tick, Sub()
                                           Dim frm As Form = Application.OpenForms.OfType(Of InPubField.frmHistory).FirstOrDefault
                                           If frm Is Nothing OrElse Not frm.Visible Then Return
                                           t.Stop()
                                           Dim doc As TreeNode = CType(frm.Controls.Find("treeMain", True)(0), TreeView).Nodes(0).Nodes(0)
                                           doc.TreeView.SelectedNode = doc.Nodes(0)
                                           Dim ok As Control = frm.Controls.Find("btnOk", True)(0)
                                           ' OnClick is protected, so it is found with NonPublic
                                           ' and invoked by reflection; the MouseEventArgs serves
                                           ' as its EventArgs.
                                           ok.GetType().GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(ok, New Object() {New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)})
                                       End Sub
                    t.Start()
                    Dim pf As New InPubField.Itf With {.DatabasePath = devDb}
                    pf.Init(usrId)
                    pf.GetPrevVersion(3, 101, value)
                End Sub)

        Assert.Equal("high", value)
    End Sub

    <Fact>
    Public Sub Evaluation_DrawsTheResultSetsFamiliesByTheirStatus()
        ' the fixture's documents file: result set 55 with a member of family 303 (2019) and of 302 (2020)
        Sql(IO.Path.Combine(fx.DataDir, "userdata.db"), "insert or replace into InDocCmtStat (treeid, statid, txt, clr, val) values (1, 11, 'Relevant', 0, 1)",
            "insert or replace into InPatInfo values (104, 204, 303, 'EP', '1000003', 'A1')")
        ' With FailComment off, the comment reaches the user server: status 11 (Relevant) on
        ' member 203 of family 302.
        fx.Docs.FailComment = False
        ServerDocComment.AddComment(103, 203, 11, "keep", usrId)

        Dim rows As String() = Nothing
        fx.OnUi(Sub()
                    ' The forms open before the call are kept, so only the windows OpenAnalyse
                    ' opened are closed afterwards.
                    Dim before As Form() = Application.OpenForms.Cast(Of Form).ToArray
                    Dim grid As DataGridView = Start.Program.OpenAnalyse(New String() {"Analyse", "Evaluation", "55", "2019", "2020"}).Controls.Find("DataGridView1", True)(0)
                    ' Each row becomes its first cell and its last two cells, joined by spaces;
                    ' the assertion sorts the rows, so their order in the grid does not matter.
                    rows = grid.Rows.Cast(Of DataGridViewRow).Select(Function(r) String.Join(" ", r.Cells(0).Value, r.Cells(r.Cells.Count - 2).Value, r.Cells(r.Cells.Count - 1).Value)).ToArray
                    Application.OpenForms.Cast(Of Form).Except(before).ToList.ForEach(Sub(f) f.Close())
                End Sub)

        ' year by year, cumulated: family 303 (2019) without status, 302 (2020) relevant
        Assert.Equal(New String() {"No Evaluation 1 1", "Relevant 0 1"}, rows.OrderBy(Function(r) r).ToArray)
    End Sub

End Class
