Imports IxsaLix.Data.XML
Imports SipServerComm
Imports CommentHistory

''' <summary>
''' The comment dialog (012): a document's comments, statuses, family note and additional fields
''' downloaded, a comment added with a status, and the family note's history shown. The server
''' keeps the comments of the test.
''' </summary>
Public Class CommentTests

    ''' <summary>
    ''' Under xUnit each [Fact] runs on a new instance, so this list starts empty in every test. It
    ''' holds one {status id, text} pair per saved comment, in the order the stub received them, and
    ''' a comment's id is its 1-based position in the list.
    ''' </summary>
    Private ReadOnly comments As New List(Of String())

    ''' <summary>
    ''' Stands in for the server. The procedure number picks the branch, and the request's "info"
    ''' table picks the action. Any procedure or action without a case gets the Source of an empty
    ''' Manager.
    ''' </summary>
    Private Function Answer(ByVal procNo As Integer, ByVal xml As String) As String
        Dim req As New Manager(xml)
        Dim x As New Manager
        Select Case procNo
            Case ServerObject.Type.InDocComment
                Select Case InternServer.Value(req, "info", "action")
                    Case "5"
                        ' Two statuses, which is why the tests wait for Items.Count = 2. Picking
                        ' item index 1 sends statid 2, which the list then shows as "Not
                        ' relevant".
                        InternServer.AddTable(x, "CmtStatusList", {"statId", "txt", "val", "pms", "clr", "ico"},
                            New Object() {1, "Relevant", 1, 4, Color.Green.ToArgb(), ""}, New Object() {2, "Not relevant", 2, 4, Color.Red.ToArgb(), ""})
                    Case "6"
                        ' Both values are stored as the strings read from the request, so the
                        ' tests compare against "2" or "1", not numbers.
                        comments.Add({InternServer.Value(req, "info", "statid"), InternServer.Value(req, "info", "cmttext")})
                        ' The new comment's id is the new count: the first save in a test answers
                        ' cmtId 1.
                        InternServer.AddTable(x, "info", {"cmtId", "success"}, New Object() {comments.Count, "True"})
                    Case "9"
                        ' The list is rebuilt from every stored comment on each call, with index i
                        ' becoming id i+1. The doc and family ids match the ones the tests pass to
                        ' SetData.
                        InternServer.AddTable(x, "DocCommentList", {"cmtId", "docId", "famId", "statId", "cmtText", "lModUsr", "lModUsrNme"},
                            comments.Select(Function(c, i) New Object() {i + 1, 501, 301, c(0), c(1), 7, "tester"}).ToArray())
                End Select
            Case ServerObject.Type.InCmt
                ' The same procedure serves both the note's history and the current note; only
                ' "gethstr" = "true" tells them apart.
                If InternServer.Value(req, "info", "gethstr") = "true" Then
                    ' The newer entry stands first, and the test expects the texts in exactly this
                    ' order.
                    InternServer.AddTable(x, "CommentHistory", {"famId", "cmt", "crtme", "lmod", "crUsr", "crUsrNme", "lModUsr", "lModUsrNme"},
                        New Object() {301, "Watch this family", #1/5/2024#, #1/5/2024#, 7, "tester", 7, "tester"},
                        New Object() {301, "Watch", #1/4/2024#, #1/4/2024#, 7, "tester", 7, "tester"})
                Else
                    ' The current family note; the tests wait until the note box shows this text.
                    InternServer.AddTable(x, "cmtlst", {"cmt"}, New Object() {"Watch this family"})
                End If
            ' One additional field and its value for doc 501, member 101. The test expects them as
            ' the grid's first column header and first cell.
            Case ServerObject.Type.InAddFldNew
                InternServer.AddTable(x, "FieldList", {"id", "name"}, New Object() {1, "Priority"})
                InternServer.AddTable(x, "FieldValues", {"id", "value", "docId", "memId"}, New Object() {1, "high", 501, 101})
        End Select
        Return x.Source
    End Function

    <Fact>
    Public Sub CommentIsAddedWithAStatusAndTheHistoryShown()
        ' Requests of these procedure numbers are routed to Answer.
        InternServer.Register(AddressOf Answer, CInt(ServerObject.Type.InDocComment), CInt(ServerObject.Type.InCmt),
                              CInt(ServerObject.Type.InAddFldNew), CInt(ServerObject.Type.SetLeadFamData))
        Dim usr As New IxsaLix.Types.User(7, "tester")
        Dim f As frmCmt = frmComment
        f.Init(usr)
        f.Show()
        ' 501, 101 and 301 are the docId, memId and famId the stub answers with, so the downloaded
        ' data belongs to this document.
        f.SetData("EP", "1234567", "A1", "", 501, 101, 301, usr)

        Dim stat As IxsaLix.Controls.SipDropDownButton = f.Controls.Find("cmboBoxStat", True)(0)
        Dim note As IxsaLix.Controls.SipFlatTextBox = f.Controls.Find("rTxtBxAbst", True)(0)
        ' Statuses and the note load asynchronously, so the test polls until both have arrived
        ' before reading any control.
        InternServer.WaitFor(Function() stat.Items.Count = 2 AndAlso note.Text = "Watch this family")
        ' The additional fields are shown in the grid that is the tab's first child control.
        Dim fields As DataGridView = f.Controls.Find("addFldTab", True)(0).Controls(0)
        Assert.Equal("Priority", fields.Columns(0).HeaderText)
        Assert.Equal("high", fields.Rows(0).Cells(0).Value)

        ' Starts a new comment, picks the second status and saves the text.
        InternServer.ClickControl(f.Controls.Find("cmdNewCmt", True)(0))
        stat.SelectItem(stat.Items(1))
        CType(f.Controls.Find("rTxtBxCmt", True)(0), IxsaLix.Controls.SipFlatTextBox).Text = "Claims checked"
        InternServer.ClickControl(f.Controls.Find("cmdSveCmt", True)(0))

        ' Proves that the save sent the chosen status's id, not its list position.
        Assert.Equal({"2", "Claims checked"}, comments(0))
        Dim lst As IxsaLix.Controls.SipExtendedView = f.Controls.Find("dataGridVwPatCmt", True)(0)
        ' One row after the save, and its status column shows the text that belongs to statid 2.
        Assert.Equal(1, lst.RowsOrg.Count)
        Assert.Equal("Claims checked", lst.RowsOrg(0).Cells("clmnCmt").Value)
        Assert.Equal("Not relevant", lst.RowsOrg(0).Cells("clmnStat").Value)

        ' the history dialog loads its list once it is shown; it is read when filled (or after 5 s)
        Dim history As String() = Nothing
        ' The deadline bounds the wait. While the grid is still empty, the handler returns early
        ' and is called again on a later tick until the deadline passes.
        Dim till As Date = Date.Now.AddSeconds(5)
        Dim tm As Timer = InternServer.Answering(Of FormCommentHistory)(
            Sub(h)
                Dim rows As DataGridView = h.Controls.Find("lstCmt", True)(0)
                If rows.Rows.Count = 0 AndAlso Date.Now < till Then Return
                ' Takes the third cell of each history row.
                history = rows.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(2).Value)).ToArray()
                h.Close()
            End Sub)
        Try
            ' The click opens the history dialog; the Finally stops the timer even if the click
            ' throws.
            CType(f.Controls.Find("btnCmtHstr", True)(0), Button).PerformClick()
        Finally
            tm.Stop()
        End Try
        Assert.Equal({"Watch this family", "Watch"}, history)
        f.Hide()
    End Sub

    ''' <summary>
    ''' An edit of the family note that the user cancels is undone, and a comment saved afterwards
    ''' uploads no family note.
    ''' </summary>
    <Fact>
    Public Sub CancelledFamilyNoteEditIsUndone()
        ' Also routes InSetFields and keeps svr, so the test can check afterwards which requests
        ' were sent.
        Dim svr As InternServer = InternServer.Register(AddressOf Answer, CInt(ServerObject.Type.InDocComment), CInt(ServerObject.Type.InCmt),
                                                        CInt(ServerObject.Type.InAddFldNew), CInt(ServerObject.Type.SetLeadFamData), CInt(ServerObject.Type.InSetFields))
        Dim usr As New IxsaLix.Types.User(7, "tester")
        Dim f As frmCmt = frmComment
        f.Init(usr)
        f.Show()
        f.SetData("EP", "1234567", "A1", "", 501, 101, 301, usr)
        Dim stat As IxsaLix.Controls.SipDropDownButton = f.Controls.Find("cmboBoxStat", True)(0)
        Dim note As IxsaLix.Controls.SipFlatTextBox = f.Controls.Find("rTxtBxAbst", True)(0)
        InternServer.WaitFor(Function() stat.Items.Count = 2 AndAlso note.Text = "Watch this family")

        ' The note is edited and the edit cancelled; the box must show the downloaded text again.
        note.Text = "Dropped note"
        InternServer.ClickControl(f.Controls.Find("cmdCancel", True)(0))
        Assert.Equal("Watch this family", note.Text)

        InternServer.ClickControl(f.Controls.Find("cmdNewCmt", True)(0))
        stat.SelectItem(stat.Items(0))
        CType(f.Controls.Find("rTxtBxCmt", True)(0), IxsaLix.Controls.SipFlatTextBox).Text = "Seen"
        InternServer.ClickControl(f.Controls.Find("cmdSveCmt", True)(0))
        ' Status index 0 is sent as "1". The list holds only this comment because the instance is
        ' new for this test.
        Assert.Equal({"1", "Seen"}, comments(0))
        ' No recorded request carries "setnetcmt", so the save after the cancel uploaded no family
        ' note.
        Assert.DoesNotContain(svr.Requests, Function(r) r.Contains("setnetcmt"))
        f.Hide()
    End Sub

End Class
