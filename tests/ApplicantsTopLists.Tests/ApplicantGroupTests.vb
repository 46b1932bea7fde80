Imports IxsaLix.Data.XML
Imports SipServerComm
Imports ApplicantClass2

''' <summary>
''' The applicant groups (010): the applicants of a result set assigned to a new group, a group
''' renamed and shared, and the load errors shown in the dialog. The server's side (UserAss) is an
''' intern server object that answers once the dialog is open.
''' </summary>
Public Class ApplicantGroupTests

    ''' <summary>
    ''' The user's group 1 "Pumps" (private), and 3 "Pump sets" found by a search; in result set 55
    ''' ACME CORP (atid 301), BETA AG (302, already in group 1) and GAMMA SA (303); a new group gets
    ''' id 9.
    ''' </summary>
    Friend Shared Function UserAssAnswer(ByVal req As String) As String
        Dim r As New Manager(req)
        r.SetTable("info")
        Dim x As New Manager
        Select Case r.ValNum("action")
            Case 15
                InternServer.AddTable(x, "groups", {"id", "name", "pms"}, New Object() {1, "Pumps", 0}, New Object() {2, "Valves", 0})
            Case 16
                InternServer.AddTable(x, "Terms", {"atid", "name", "cnt", "rcnt"}, New Object() {301, "ACME CORP", 40, 12}, New Object() {302, "BETA AG", 10, 3}, New Object() {303, "GAMMA SA", 7, 1})
                InternServer.AddTable(x, "relations", {"atid", "agid"}, New Object() {302, 1})
            Case 3
                InternServer.AddTable(x, "assgroup", {"id", "status"}, New Object() {9, "CREATED"})
            Case 7
                InternServer.AddTable(x, "status", {"status"}, New Object() {"OK"})
            Case 10
                InternServer.AddTable(x, "status", {"status"}, New Object() {"RENAMED"})
            Case 19
                InternServer.AddTable(x, "groups", {"id", "name", "pms"}, New Object() {1, "Pumps", 0}, New Object() {3, "Pump sets", 0})
                InternServer.AddTable(x, "assa", {"agid", "auid", "assa"})
        End Select
        Return x.Source
    End Function

    Friend Shared Function TreeIn(ByVal frm As Form, ByVal panel As String) As SipControls2.Tree
        Return InternServer.Find(Of Panel)(frm, panel).Controls.OfType(Of SipControls2.Tree).FirstOrDefault()
    End Function

    Friend Shared Function GridOf(ByVal tree As SipControls2.Tree) As DataGridView
        Return tree.Controls.OfType(Of DataGridView).Single()
    End Function

    ''' <summary>The rows as "value|value|..."; the level marks (+, -) of the first column left out.</summary>
    Friend Shared Function Rows(ByVal tree As SipControls2.Tree) As String()
        Return GridOf(tree).Rows.Cast(Of DataGridViewRow).Select(
            Function(r) String.Join("|", r.Cells.Cast(Of DataGridViewCell).Select(
                Function(c) CStr(c.Value).TrimStart(" "c, "+"c, "-"c).Trim()))).ToArray()
    End Function

    Private Shared Sub DoubleClickRow(ByVal tree As SipControls2.Tree, ByVal row As Integer)
        GetType(DataGridView).GetMethod("OnCellDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(
            GridOf(tree), New Object() {New DataGridViewCellEventArgs(0, row)})
    End Sub

    <Fact>
    Public Sub ApplicantIsAssignedToANewGroupAndAssignedOnesAreHidden()
        Dim shown As New Threading.ManualResetEvent(False)
        Dim svr As InternServer = InternServer.Register(Function(procNo, req)
                                                            shown.WaitOne(20000)
                                                            Return UserAssAnswer(req)
                                                        End Function, CInt(ServerObject.Type.UserAss))
        Dim dlg As AssignApplicantToGroupDialog = AssignApplicantToGroupDialog.OpenDialog(7, 55)
        dlg.Show()
        shown.Set()
        Try
            InternServer.WaitFor(Function() TreeIn(dlg, "panelAss") IsNot Nothing AndAlso TreeIn(dlg, "panelAssGroups") IsNot Nothing)
            Dim assTree As SipControls2.Tree = TreeIn(dlg, "panelAss")
            Dim groupTree As SipControls2.Tree = TreeIn(dlg, "panelAssGroups")
            ' name, families in the result set, families in all
            Assert.Equal({"ACME CORP|12|40", "BETA AG|3|10", "GAMMA SA|1|7"}, Rows(assTree))
            Assert.Equal({"Pumps", "Valves"}, Rows(groupTree))

            ' a double click makes a group of the applicant, named after it
            DoubleClickRow(assTree, 0)
            Dim created As Manager = svr.RequestsWith("info", "action", "3").Single()
            Assert.Equal("ACME CORP", created.ValStr("grpNme"))
            Dim added As Manager = svr.RequestsWith("info", "action", "7").Single()
            Assert.Equal("9", added.ValStr("agid"))
            added.SetTable("assterm")
            Assert.Equal(301, added.ValNum("atid"))
            Assert.Equal({"ACME CORP", "Pumps", "Valves"}, Rows(groupTree))

            ' the applicants now in a group are hidden
            InternServer.Find(Of CheckBox)(dlg, "cbHideAssignedApplicant").Checked = True
            Assert.Equal({"GAMMA SA|1|7"}, Rows(assTree))
        Finally
            dlg.Close()
        End Try
    End Sub

    <Fact>
    Public Sub GroupIsRenamedAndSharedWithTheNetwork()
        Dim shown As New Threading.ManualResetEvent(False)
        Dim svr As InternServer = InternServer.Register(Function(procNo, req)
                                                            shown.WaitOne(20000)
                                                            Return UserAssAnswer(req)
                                                        End Function, CInt(ServerObject.Type.UserAss))
        Dim dlg As AssignApplicantToGroupDialog = AssignApplicantToGroupDialog.OpenDialog(7, 55)
        dlg.Show()
        shown.Set()
        Dim tm As Timer = InternServer.Answering(Of EditGroupDialog)(
            Sub(f)
                InternServer.Find(Of TextBox)(f, "txtGroupName").Text = "Pumps and valves"
                InternServer.Find(Of CheckBox)(f, "cbPublic").Checked = True
                InternServer.Find(Of CheckBox)(f, "cbPublicEdit").Checked = True
                InternServer.Find(Of Button)(f, "cmdOk").PerformClick()
            End Sub)
        Try
            InternServer.WaitFor(Function() TreeIn(dlg, "panelAssGroups") IsNot Nothing)
            Dim groupTree As SipControls2.Tree = TreeIn(dlg, "panelAssGroups")
            GridOf(groupTree).Rows(0).Selected = True
            groupTree.ContextMenuStrip.Items("RenameToolStripMenuItem").PerformClick()

            Dim renamed As Manager = svr.RequestsWith("info", "action", "10").Single()
            renamed.SetTable("RenameG")
            Assert.Equal(1, renamed.ValNum("agid"))
            Assert.Equal("Pumps and valves", renamed.ValStr("newName"))
            ' visible to the network (read 1) and editable by it (write 4)
            Assert.Equal(5, renamed.ValNum("netwPms"))
            Assert.Equal({"Pumps and valves", "Valves"}, Rows(groupTree))
        Finally
            tm.Stop()
            dlg.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Enter in the group search box of either group dialog selects the groups that the server
    ''' finds, also "Pump sets", made since the dialog loaded its groups.
    ''' </summary>
    <Fact>
    Public Sub EnterInTheGroupSearchSelectsTheFoundGroups()
        Dim shown As New Threading.ManualResetEvent(False)
        InternServer.Register(Function(procNo, req)
                                  shown.WaitOne(20000)
                                  Return UserAssAnswer(req)
                              End Function, CInt(ServerObject.Type.UserAss))
        For Each dlg As Form In {New SelectUserAssGroupDialog(7), AssignApplicantToGroupDialog.OpenDialog(7, 55)}
            dlg.Show()
            shown.Set()
            Try
                InternServer.WaitFor(Function() TreeIn(dlg, "panelAssGroups") IsNot Nothing)
                Dim tree As SipControls2.Tree = TreeIn(dlg, "panelAssGroups")
                Dim search As TextBox = InternServer.Find(Of TextBox)(dlg, "txtSearchGroups")
                search.Text = "Pump"
                GetType(TextBox).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(
                    search, New Object() {New KeyEventArgs(Keys.Enter)})
                Assert.Equal({"Pump sets", "Pumps"}, GridOf(tree).SelectedRows.Cast(Of DataGridViewRow).Select(
                             Function(r) Rows(tree)(r.Index).Split("|"c).Last()).OrderBy(Function(n) n, StringComparer.Ordinal).ToArray())
            Finally
                shown.Reset()
                dlg.Close()
            End Try
        Next
    End Sub

    ''' <summary>
    ''' A reply that is no XML leaves the groups' panel with the error; without a result set the
    ''' applicants' panel says so at once.
    ''' </summary>
    <Fact>
    Public Sub LoadErrorsAreShownInThePanels()
        Dim shown As New Threading.ManualResetEvent(False)
        InternServer.Register(Function(procNo, req)
                                  shown.WaitOne(20000)
                                  Return "no network permission"
                              End Function, CInt(ServerObject.Type.UserAss))
        Dim dlg As AssignApplicantToGroupDialog = AssignApplicantToGroupDialog.OpenDialog(7, 0)
        dlg.Show()
        shown.Set()
        Try
            Dim groupsPanel As Panel = InternServer.Find(Of Panel)(dlg, "panelAssGroups")
            InternServer.WaitFor(Function() groupsPanel.Controls.OfType(Of Label).Any())
            Assert.Equal("Error Server returned invalid xml no network permission", groupsPanel.Controls.OfType(Of Label).Single().Text)
            Assert.Null(TreeIn(dlg, "panelAssGroups"))
            Assert.Equal("Error No resultset selected", InternServer.Find(Of Panel)(dlg, "panelAss").Controls.OfType(Of Label).Single().Text)
        Finally
            dlg.Close()
        End Try
    End Sub

End Class
