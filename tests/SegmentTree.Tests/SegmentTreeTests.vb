Imports System.Reflection
Imports IxsaLix.Forms
Imports SipServerComm
Imports SipServerTree

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' 040's tree window as the client opens it (Itf.CreateTree), used with the mouse and the context
''' menu as a user would: the tree shown, a segment added, renamed, moved and deleted, its details
''' edited with a search chosen, local segments in the portable file; then the error paths.
''' </summary>
<Collection("Tree")>
Public Class SegmentTreeTests

    Private ReadOnly fx As TreeFixture
    Private frm As FormServerTreeView
    Private tree As PublicSegmentTreeView

    Public Sub New(ByVal fx As TreeFixture)
        Me.fx = fx
    End Sub

    Private Sub OpenTree(ByVal key As Long)
        frm = fx.Itf.CreateTree(False, key)
        frm.Show()
        tree = Find(Of PublicSegmentTreeView)(frm)
        Assert.True(WaitFor(Function() NodeOf(SegmentServer.Patents) IsNot Nothing))
    End Sub

    Private Function NodeOf(ByVal sgtId As Long) As PublicSegmentNode
        Return AllNodes(tree.Nodes).Cast(Of PublicSegmentNode).FirstOrDefault(Function(n) n.SegmentId = sgtId)
    End Function

    ''' <summary>
    ''' A right click on the segment, then a click on the menu item (the item names are the
    ''' menu's actions: 2 add, 3 delete, 4 details, 5 rename).
    ''' </summary>
    Private Function Menu(ByVal sgtId As Long) As ContextMenuStrip
        ' The user opens the folders above it first.
        NodeOf(sgtId).EnsureVisible()
        WaitFor(Function() False, 200)
        ClickNode(tree, NodeOf(sgtId), MouseButtons.Right)
        Return CType(GetType(PublicSegmentTreeView).GetField("meContentMenu", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(tree), ContextMenuStrip)
    End Function

    ''' <summary>
    ''' Types the text into the label editor that the tree opened and ends the edit.
    ''' </summary>
    Private Sub TypeLabel(ByVal text As String, ByVal sgtId As Long)
        Assert.True(WaitFor(Function() Find(Of TextBox)(tree) IsNot Nothing AndAlso Find(Of TextBox)(tree).Visible, 3000))
        Find(Of TextBox)(tree).Text = text
        NodeOf(sgtId).EndEdit(False)
    End Sub

    ''' <summary>
    ''' The dragged segment dropped on the target node.
    ''' </summary>
    Private Sub DragSegment(ByVal sgtId As Long, ByVal targetId As Long)
        Dim data As New DataObject()
        data.SetData("publicSegment", sgtId)
        Dim target As TreeNode = NodeOf(targetId)
        Dim pnt As Point = tree.PointToScreen(New Point(target.Bounds.X + 10, target.Bounds.Y + target.Bounds.Height \ 2))
        Dim e As New DragEventArgs(data, 0, pnt.X, pnt.Y, DragDropEffects.All, DragDropEffects.All)
        GetType(Control).GetMethod("OnDragDrop", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(tree, New Object() {e})
    End Sub

    Private Sub CloseTree()
        frm.Hide(True)
    End Sub

    <Fact>
    Public Sub A_TreeWindow_ShowsPublicOwnAndLocalSegments()
        OpenTree(1)

        ' The public top, the user's own folder and the local top, each with its folders.
        Assert.Equal({SegmentServer.PublicTop, SegmentServer.MyFolder, 50L}, tree.Nodes.Cast(Of PublicSegmentNode).Select(Function(n) n.SegmentId).ToArray())
        Assert.Equal({"Patents", "Archive", "Read only"}, NodeOf(SegmentServer.PublicTop).Nodes.Cast(Of PublicSegmentNode).Select(Function(n) n.SegmentText).ToArray())
        Assert.Equal(3L, NodeOf(SegmentServer.Patents).FamilyCount)
        ' The local child holds one family in the portable file.
        Assert.Equal(1L, NodeOf(10000001).FamilyCount)
        ' The own folder gets full rights whatever the server sends.
        Assert.Equal(CLng(SegmentPermission.Coordinator), NodeOf(SegmentServer.MyFolder).Pms)
        CloseTree()
    End Sub

    <Fact>
    Public Sub B_Segment_AddedRenamedMovedAndDeleted()
        OpenTree(2)

        ' Add: the menu opens a new node under Archive for its name.
        CType(Menu(SegmentServer.Archive).Items("2"), ToolStripMenuItem).PerformClick()
        TypeLabel("Wind", -99)
        Assert.True(WaitFor(Function() AllNodes(tree.Nodes).Cast(Of PublicSegmentNode).Any(Function(n) n.SegmentText = "Wind" AndAlso n.SegmentId > 0)))
        Dim newId As Long = fx.Server.Segments.Values.Single(Function(s) s.Txt = "Wind").Id
        Assert.Equal(SegmentServer.Archive, fx.Server.Segments(newId).ParId)

        ' Rename.
        CType(Menu(newId).Items("5"), ToolStripMenuItem).PerformClick()
        TypeLabel("Wind power", newId)
        Assert.True(WaitFor(Function() fx.Server.Segments(newId).Txt = "Wind power"))
        Assert.Equal("Wind power", NodeOf(newId).SegmentText)

        ' Move: dragged onto Patents, confirmed in the move dialog.
        Answer(Of DialogBox)(Sub(d) Click(d.Buttons.Yes))
        DragSegment(newId, SegmentServer.Patents)
        Assert.True(WaitFor(Function() NodeOf(newId).Parent Is NodeOf(SegmentServer.Patents)))
        Assert.Equal(SegmentServer.Patents, fx.Server.Segments(newId).ParId)

        ' Delete, confirmed.
        Answer(Of DialogBox)(Sub(d) Click(d.Buttons.OK))
        CType(Menu(newId).Items("3"), ToolStripMenuItem).PerformClick()
        Assert.True(WaitFor(Function() NodeOf(newId) Is Nothing))
        Assert.False(fx.Server.Segments.ContainsKey(newId))
        CloseTree()
    End Sub

    <Fact>
    Public Sub C_Details_EditedAndSearchChosen()
        fx.User.License = 5
        OpenTree(3)

        ' In the search list the user double-clicks "Wind turbines".
        Answer(Of FormSegmentSearch)(Function(f) CType(f.Controls.Find("ctrlSearchList", True)(0), DataGridView).Rows.Count = 2,
            Sub(f)
                Dim view As DataGridView = CType(f.Controls.Find("ctrlSearchList", True)(0), DataGridView)
                Dim row As Integer = view.Rows.Cast(Of DataGridViewRow).Single(Function(r) CStr(r.Cells(0).Value) = "Wind turbines").Index
                GetType(DataGridView).GetMethod("OnCellDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(view, New Object() {New DataGridViewCellEventArgs(0, row)})
            End Sub)
        ' In the details the user changes the title, picks the search from the list, opens it in
        ' the search area, and saves with OK.
        Answer(Of FormSegmentDetails)(Function(f) f.Controls.Find("btnShowSearchList", True)(0).Enabled,
            Sub(f)
                CType(f.Controls.Find("txtTitle", True)(0), IxsaLix.Controls.SipFlatTextBox).Text = "Patents EP"
                Click(f.Controls.Find("btnShowSearchList", True)(0))
                Click(f.Controls.Find("btnOpenSearch", True)(0))
                Click(f.Controls.Find("btnOK", True)(0))
            End Sub)
        CType(Menu(SegmentServer.Patents).Items("4"), ToolStripMenuItem).PerformClick()

        Assert.Equal("Patents EP", fx.Server.Segments(SegmentServer.Patents).Txt)
        Assert.Equal(9L, fx.Server.Segments(SegmentServer.Patents).SrchId)
        Assert.Equal("Wind turbines", fx.Searches.Shown.Single().name)
        Assert.True(WaitFor(Function() NodeOf(SegmentServer.Patents).SegmentText = "Patents EP" AndAlso NodeOf(SegmentServer.Patents).SearchId = 9))
        CloseTree()
    End Sub

    <Fact>
    Public Sub D_LocalSegment_AddedAndDeleted_InThePortableFile()
        OpenTree(4)

        CType(Menu(50).Items("2"), ToolStripMenuItem).PerformClick()
        TypeLabel("Mine", -99)
        Assert.True(WaitFor(Function() NodeOf(10000002) IsNot Nothing))
        Assert.Equal("Mine", New LocalSegmentReader(fx.PortableDb).GetSegmentList()(10000002).Name)

        ' Deleting the local child removes it with its family link from the file.
        Answer(Of DialogBox)(Sub(d) Click(d.Buttons.OK))
        CType(Menu(10000001).Items("3"), ToolStripMenuItem).PerformClick()
        Assert.True(WaitFor(Function() NodeOf(10000001) Is Nothing))
        Assert.False(New LocalSegmentReader(fx.PortableDb).GetSegmentList().ContainsKey(10000001))
        CloseTree()
    End Sub

    <Fact>
    Public Sub E_ReadOnlyFolder_And_CancelledOrRefusedActions_ChangeNothing()
        OpenTree(5)
        Dim requests As Integer = fx.Server.Requests.Count

        ' A folder with read rights only: no add, delete or rename; a segment dropped on it stays.
        Dim items As ToolStripItemCollection = Menu(SegmentServer.ReadOnlyFolder).Items
        Assert.False(items("2").Enabled Or items("3").Enabled Or items("5").Enabled)
        Menu(SegmentServer.ReadOnlyFolder).Close()
        DragSegment(SegmentServer.Archive, SegmentServer.ReadOnlyFolder)

        ' A new folder left with a blank name is dropped again.
        CType(Menu(SegmentServer.Archive).Items("2"), ToolStripMenuItem).PerformClick()
        TypeLabel("  ", -99)
        Assert.True(WaitFor(Function() NodeOf(-99) Is Nothing))

        ' A move answered with No, a delete answered with Cancel.
        Answer(Of DialogBox)(Sub(d) Click(d.Buttons.No))
        DragSegment(SegmentServer.Archive, SegmentServer.Patents)
        Answer(Of DialogBox)(Sub(d) Click(d.Buttons.Cancel))
        CType(Menu(SegmentServer.Archive).Items("3"), ToolStripMenuItem).PerformClick()
        WaitFor(Function() False, 500)

        Assert.Equal(SegmentServer.PublicTop, fx.Server.Segments(SegmentServer.Archive).ParId)
        Assert.Same(NodeOf(SegmentServer.PublicTop), NodeOf(SegmentServer.Archive).Parent)
        Assert.Equal(requests, fx.Server.Requests.Count)
        CloseTree()
    End Sub

    <Fact>
    Public Sub F_MissingPortableFile_PortableFileWithoutSequence_BrokenSearchList()
        OpenTree(6)

        ' Without the portable file a new local folder cannot be stored: its node goes again.
        IO.File.Move(fx.PortableDb, fx.PortableDb & ".away")
        Try
            CType(Menu(50).Items("2"), ToolStripMenuItem).PerformClick()
            TypeLabel("Lost", -99)
            Assert.True(WaitFor(Function() NodeOf(-99) Is Nothing))
        Finally
            IO.File.Move(fx.PortableDb & ".away", fx.PortableDb)
        End Try

        ' A portable file without the id sequence numbers its first folder in the local range.
        Dim noSeq As String = IO.Path.Combine(IO.Path.GetDirectoryName(fx.PortableDb), "noseq.db")
        TreeFixture.CreatePortableDb(noSeq)
        Dim db As New IxsaLix.Data.Database.Connector
        db.Connect(noSeq)
        db.Execute("delete from SEQ")
        db.Close()
        Dim newSgt As SipServerSegment = Nothing
        Assert.True(New LocalSegmentReader(noSeq).AddSegment(50, "First", newSgt))
        Assert.True(New LocalSegmentReader(noSeq).GetSegmentList().ContainsKey(newSgt.Id))

        ' A stored-search list the server cannot give: the details offer no search.
        fx.Server.BrokenSearchList = True
        Dim status As String = ""
        Dim srchItf As New InGlobSearch.Itf
        srchItf.Init("", fx.User.Id)
        Assert.Null(srchItf.OpenSearchList6(status))
        Assert.NotEqual("", status)
        Dim offered As Integer = -1
        Answer(Of FormSegmentDetails)(Function(f) f.Controls.Find("btnSearchList", True)(0).Text = "<None>",
            Sub(f)
                offered = CType(f.Controls.Find("btnSearchList", True)(0), IxsaLix.Controls.SipDropDownButton).Items.Count
                Click(f.Controls.Find("btnCancel", True)(0))
            End Sub)
        Try
            CType(Menu(SegmentServer.Archive).Items("4"), ToolStripMenuItem).PerformClick()
        Finally
            fx.Server.BrokenSearchList = False
        End Try
        Assert.Equal(1, offered)
        CloseTree()
    End Sub

    <Fact>
    Public Sub G_PortableFileWithoutSequence_EachNewFolderGetsItsOwnId()
        Dim noSeq As String = IO.Path.Combine(IO.Path.GetDirectoryName(fx.PortableDb), "noseq2.db")
        TreeFixture.CreatePortableDb(noSeq)
        Dim db As New IxsaLix.Data.Database.Connector
        db.Connect(noSeq)
        db.Execute("delete from SEQ")
        db.Close()
        Dim first As SipServerSegment = Nothing
        Dim second As SipServerSegment = Nothing
        Assert.True(New LocalSegmentReader(noSeq).AddSegment(50, "First", first))
        Assert.True(New LocalSegmentReader(noSeq).AddSegment(50, "Second", second))
        Assert.NotEqual(first.Id, second.Id)
    End Sub

End Class
