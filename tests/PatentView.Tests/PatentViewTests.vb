Imports System.Reflection

''' <summary>
''' The patent view (037) opened by Start as the host did: without a document, on a document whose
''' data come through the download classes, the read and not-relevant marks, a document comment
''' with a status shown in the comment history (012, through the user server in process), and a
''' refused comment.
''' </summary>
<Collection("PatentView")>
<TestCaseOrderer("PatentView.Tests.ByNameOrderer", "PatentView.Tests")>
Public Class PatentViewTests

    Private ReadOnly fx As PatentViewFixture
    Private Shared view As Form = Nothing

    Public Sub New(ByVal fixture As PatentViewFixture)
        fx = fixture
    End Sub

    Private Shared Function Find(ByVal owner As Control, ByVal name As String) As Control
        Return owner.Controls.Find(name, True)(0)
    End Function

    Private Shared Function TextBox(ByVal name As String) As IxsaLix.Controls.SipFlatTextBox
        Return CType(Find(view, name), IxsaLix.Controls.SipFlatTextBox)
    End Function

    ''' <summary>
    ''' A click of the mouse, as the client's buttons take it.
    ''' </summary>
    Private Sub Click(ByVal c As Control)
        fx.OnUi(Sub() GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, New Object() {New MouseEventArgs(MouseButtons.Left, 1, 2, 2, 0)}))
    End Sub

    <Fact>
    Public Sub A_WithoutDocument_TheViewOpensEmpty_AndAsksForNoData()
        fx.OnUi(Sub() view = Start.Program.OpenPatentView(New String() {"PatentView"}))

        Assert.True(view.Visible)
        Threading.Thread.Sleep(1000)
        Assert.Equal(0, fx.Docs.DocumentRequests)
    End Sub

    <Fact>
    Public Sub B_TheViewOpensOnTheDocument_WithTheDataOfTheDownloadClasses()
        fx.OnUi(Sub() view = Start.Program.OpenPatentView(New String() {"PatentView", "101", "201"}))

        Assert.True(fx.WaitFor(Function() Find(view, "txtFiled").Text = "2020-01-02"))
        Assert.Equal("2021-03-04", Find(view, "txtPublished").Text)
        Assert.True(fx.WaitFor(Function() TextBox("txtPatentInfo").Text.Contains("A blade for the rotor of a wind turbine.")))
        Assert.Contains("Rotor blade", TextBox("txtPatentInfo").Text)
    End Sub

    <Fact>
    Public Sub C_ReadAndNotRelevantMarks_AreSent()
        Click(Find(view, "btnRead"))
        Assert.True(fx.WaitFor(Function() fx.Docs.Marks.Count = 1))
        Click(Find(view, "btnNotRel"))
        Assert.True(fx.WaitFor(Function() fx.Docs.Marks.Count = 2))

        Assert.Contains("<memid>201</memid><stat>8</stat>", fx.Docs.Marks(0))
        Assert.Contains("<memid>201</memid><stat>24</stat>", fx.Docs.Marks(1))
    End Sub

    <Fact>
    Public Sub D_DocumentComment_WithAStatus_IsShownInTheCommentHistory()
        Click(Find(view, "btnShowDocCmt"))
        Dim statusButtons As Control = Find(view, "pnlDocCmtButtons")
        Assert.True(fx.WaitFor(Function() statusButtons.Controls.Count > 0))
        Click(statusButtons.Controls(0))
        fx.OnUi(Sub() TextBox("txtDocCmt").Text = "first look")
        Click(Find(view, "btnSaveDocCmt"))
        Assert.True(fx.WaitFor(Function() Not Find(view, "btnSaveDocCmt").Enabled))

        ' The view's tools menu hands the document comment to the host, which shows the comments.
        fx.OnUi(Sub() CType(Find(view, "ToolsToolStripMenuItem"), IxsaLix.Controls.SipDropDownButton).Items("itmDocCmt").PerformClick())
        Dim history As DataGridView = CType(Find(CommentHistory.frmComment, "dataGridVwPatCmt"), DataGridView)
        Assert.True(fx.WaitFor(Function() history.Rows.Count > 0))
        fx.OnUi(Sub()
                    Dim cells As String = String.Join("|", history.Rows(0).Cells.Cast(Of DataGridViewCell).Select(Function(c) CStr(c.FormattedValue)))
                    Assert.Contains("first look", cells)
                    Assert.Contains("Memo", cells)
                    CommentHistory.frmComment.Hide()
                End Sub)
    End Sub

    <Fact>
    Public Sub E_RefusedComment_IsReportedToTheUser()
        fx.Docs.FailComment = True
        Dim statusButtons As Control = Find(view, "pnlDocCmtButtons")
        Click(statusButtons.Controls(0))
        fx.OnUi(Sub() TextBox("txtDocCmt").Text = "second look")
        Click(Find(view, "btnSaveDocCmt"))

        Assert.True(fx.WaitFor(Function() fx.DialogTexts.Any(Function(t) t.Contains("Add comment failed."))))
        Assert.Equal(1, SipServerComm.ServerDocComment.GetCommentList(101, 201, CentralServer.Procedures.UserId("tester")).Count)
    End Sub

    ''' <summary>
    ''' The family table has a row for every member, also for one whose additional fields lack a
    ''' field that the shown member has.
    ''' </summary>
    <Fact>
    Public Sub F_FamilyTable_ListsAMemberWithoutTheShownMembersAdditionalField()
        Dim family As New Dictionary(Of Long, SipServerComm.SipPatentMember)
        For Each m As SipServerComm.SipPatentMember In {New SipServerComm.SipPatentMember(201, 101, "EP", "1000001", "A1"),
                                                         New SipServerComm.SipPatentMember(202, 102, "US", "2019123456", "A1")}
            m.AddFldList = New SipServerComm.AdditionalFieldList
            family.Add(m.DocId, m)
        Next
        family(101).AddFldList.Add(5, New SipServerComm.AdditionalField(5, "Priority"))

        Dim rtf As String = Nothing
        fx.OnUi(Sub() rtf = New SipPatentView.FamilyRTFTable().CreateRTF(101, family, SipPatentView.Column.Doc, SortOrder.Ascending))
        Assert.Contains("1000001", rtf)
        Assert.Contains("2019123456", rtf)
    End Sub

End Class
