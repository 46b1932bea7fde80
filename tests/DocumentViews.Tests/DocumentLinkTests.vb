Imports IxsaLix.Data.XML
Imports SipServerComm
Imports DocumentLinkBrowser

''' <summary>
''' The document link browser (016): a document's links listed from the server, a link added and
''' one deleted through the browser's buttons. The server keeps the links of the test.
''' </summary>
Public Class DocumentLinkTests

    ''' <summary>
    ''' The stub server's record of one link.
    ''' </summary>
    Private Class Link
        Public Id As Integer, DocId As Integer, Title As String, Href As String, Info As String
    End Class

    ''' <summary>
    ''' Each test instance starts with a single link, id 1, on document 501.
    ''' </summary>
    Private ReadOnly links As New List(Of Link) From {New Link With {.Id = 1, .DocId = 501, .Title = "Report", .Href = "https://example.org/report", .Info = "first"}}

    ''' <summary>The link procedure as the server serves it (view 2, add 3, delete 5).</summary>
    Private Function Answer(ByVal procNo As Integer, ByVal xml As String) As String
        Dim req As New Manager(xml)
        ' Procedures other than the link procedure get an empty reply.
        If procNo <> ServerObject.Type.SBODocumentLink Then Return New Manager().Source
        Dim shown As IEnumerable(Of Link) = Nothing
        Select Case CInt(InternServer.Value(req, "info", "action"))
            Case 2
                ' Lists the links of the requested document only.
                shown = links.Where(Function(l) l.DocId = CInt(InternServer.Value(req, "info", "docid"))).ToList()
            Case 3
                ' A new link's id is one above the highest: with link 1 present, it gets id 2.
                Dim l As New Link With {.Id = links.Max(Function(k) k.Id) + 1, .DocId = CInt(InternServer.Value(req, "info", "docid")),
                    .Title = InternServer.Value(req, "info", "title"), .Href = InternServer.Value(req, "info", "href"), .Info = InternServer.Value(req, "info", "info")}
                links.Add(l)
                ' The reply to an add carries only the new link.
                shown = {l}
            Case 5
                ' A delete removes by link id and answers with an empty reply.
                links.RemoveAll(Function(l) l.Id = CInt(InternServer.Value(req, "info", "linkid")))
                Return New Manager().Source
        End Select
        Dim x As New Manager
        ' The creation time grows with the id, so a newer link has a later time; the test expects
        ' it to be listed first.
        InternServer.AddTable(x, "DocumentLink", {"id", "docid", "crusr", "lmodusr", "crtme", "lmodtme", "title", "dest", "info"},
            shown.Select(Function(l) New Object() {l.Id, l.DocId, 7, 7, #1/2/2024#.AddDays(l.Id), #1/2/2024#.AddDays(l.Id), l.Title, l.Href, l.Info}).ToArray())
        ' Supplies the country, number and kind that the browser joins into the "ccdocnokd" cell.
        InternServer.AddTable(x, "docIdinfo", {"docid", "cc", "docno", "kd"}, New Object() {501, "EP", "1234567", "A1"})
        ' The browser shows the first name and surname of user 7 in the "addedby" cell.
        InternServer.AddTable(x, "user", {"usrid", "usrnme", "prenme", "nme", "email"}, New Object() {7, "tester", "Tess", "Tester", ""})
        Return x.Source
    End Function

    <Fact>
    Public Sub LinksAreListedAddedAndDeleted()
        InternServer.Register(AddressOf Answer, CInt(ServerObject.Type.SBODocumentLink), CInt(ServerObject.Type.SBOUserOptions))
        ' The user options must exist before GetInstance, which is handed
        ' ServerUserOptions.UserOptions.
        ServerUserOptions.CreateOptions(7, "")
        Dim f As FormDocumentLinkBrowser = FormDocumentLinkBrowser.GetInstance(7, ServerUserOptions.UserOptions)
        ' -1 marks that LinkListChanged was never raised; the handler keeps the link count it
        ' reports.
        Dim changed As Integer = -1
        AddHandler f.LinkListChanged, Sub(docId, cnt) changed = cnt
        f.Show()
        f.ShowLinks(501)
        Dim grid As DataGridView = f.Controls.Find("DocumentLinkList", True)(0)
        Assert.Equal(1, grid.Rows.Count)
        Assert.Equal("EP 1234567 A1", grid.Rows(0).Cells("ccdocnokd").Value)
        Assert.Equal("Tess Tester", grid.Rows(0).Cells("addedby").Value)

        ' While the add dialog is open, the timer fills in title and address and confirms with OK.
        Dim add As Timer = InternServer.Answering(Of FormAddDocumentLink)(
            Sub(dlg)
                dlg.Controls.Find("txtTitle", True)(0).Text = "Notes"
                dlg.Controls.Find("txtDocument", True)(0).Text = "https://example.org/notes"
                CType(dlg.Controls.Find("cmdOK", True)(0), Button).PerformClick()
            End Sub)
        Try
            ' Triggers the split button's main part, not its drop-down.
            CType(CType(f.Controls.Find("ToolStrip1", True)(0), ToolStrip).Items("tsbAdd"), ToolStripSplitButton).PerformButtonClick()
        Finally
            add.Stop()
        End Try
        ' The stub stored the new link as the second entry, and the browser now lists two links
        ' and reports 2.
        Assert.Equal("Notes", links(1).Title)
        Assert.Equal(2, grid.Rows.Count)
        Assert.Equal(2, changed)

        ' the newest link stands first; it is deleted after the question (Mono's message box, a form) is answered Yes
        Assert.Equal("https://example.org/notes", grid.Rows(0).Cells("n_href").Value)
        grid.Rows(0).Selected = True
        Dim yes As Timer = InternServer.Answering(Of Form)(
            Sub(dlg)
                Dim b As Button = dlg.Controls.OfType(Of Button).FirstOrDefault(Function(c) c.Text = "Yes")
                If b IsNot Nothing Then b.PerformClick()
            End Sub)
        Try
            ' The row selected above is the one deleted; the timer answers the question with Yes
            ' wherever such a button appears.
            CType(f.Controls.Find("ToolStrip1", True)(0), ToolStrip).Items("tsbDelete").PerformClick()
        Finally
            yes.Stop()
        End Try
        ' Only link 1 is left, on the server as in the grid, and the reported count drops to 1.
        Assert.Equal({1}, links.Select(Function(l) l.Id).ToArray())
        Assert.Equal(1, grid.Rows.Count)
        Assert.Equal(1, changed)
        f.Hide()
    End Sub

    ''' <summary>
    ''' A changed link that cannot be saved (a title over 1000 characters) is reported, and the
    ''' dialog stays open without a result, so the change is neither lost nor shown as saved.
    ''' </summary>
    <Fact>
    Public Sub FailedModifyKeepsTheDialogOpen()
        ' The title is 1001 characters long, one over the 1000 the save cannot take.
        Dim f As New FormModifyDocumentLink(7, 501, 1, New String("x"c, 1001), "https://example.org/report", "first")
        f.Show()
        ' This overload matches any form other than f, so the error message is closed with OK.
        Dim msg As Timer = InternServer.Answering(Function(dlg) dlg IsNot f,
            Sub(dlg)
                Dim b As Button = dlg.Controls.OfType(Of Button).FirstOrDefault(Function(c) c.Text = "OK")
                If b IsNot Nothing Then b.PerformClick()
            End Sub)
        Try
            CType(f.Controls.Find("cmdOK", True)(0), Button).PerformClick()
        Finally
            msg.Stop()
        End Try
        ' DialogResult stays None and the dialog stays visible after the failure.
        Assert.Equal(DialogResult.None, f.DialogResult)
        Assert.True(f.Visible)
        f.Close()
    End Sub

End Class
