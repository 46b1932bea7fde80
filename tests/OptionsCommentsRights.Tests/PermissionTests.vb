Imports IxsaLix.Data.XML
Imports SipServerComm

''' <summary>
''' The permission manager (030) as the applicant groups (010) open it: the rights on one group
''' are loaded from the server, a user's right is changed in the grid and applied.
''' </summary>
Public Class PermissionTests

    ''' <summary>
    ''' Network 1 (users anna and bert) may read (1), group 10 (bert) may write (4), anna may write
    ''' (4) herself.
    ''' </summary>
    Private Shared Function LoadAnswer() As String
        Dim x As New Manager
        x.AddTable("tree") : x.AddField("treeid") : x.AddField("name")
        x.AddNew() : x.ValNum("treeid") = 1 : x.ValStr("name") = "Net A"
        x.AddTable("grp") : x.AddField("grpid") : x.AddField("name") : x.AddField("treeid")
        x.AddNew() : x.ValNum("grpid") = 10 : x.ValStr("name") = "Group X" : x.ValNum("treeid") = 1
        x.AddTable("user") : x.AddField("usrid") : x.AddField("name")
        x.AddNew() : x.ValNum("usrid") = 100 : x.ValStr("name") = "anna"
        x.AddNew() : x.ValNum("usrid") = 101 : x.ValStr("name") = "bert"
        x.AddTable("grprel") : x.AddField("grpid") : x.AddField("usrid")
        x.AddNew() : x.ValNum("grpid") = 10 : x.ValNum("usrid") = 101
        x.AddTable("treerel") : x.AddField("treeid") : x.AddField("usrid")
        x.AddNew() : x.ValNum("treeid") = 1 : x.ValNum("usrid") = 100
        x.AddNew() : x.ValNum("treeid") = 1 : x.ValNum("usrid") = 101
        x.AddTable("treepms") : x.AddField("treeid") : x.AddField("pms")
        x.AddNew() : x.ValNum("treeid") = 1 : x.ValNum("pms") = 1
        x.AddTable("grppms") : x.AddField("grpid") : x.AddField("pms")
        x.AddNew() : x.ValNum("grpid") = 10 : x.ValNum("pms") = 4
        x.AddTable("usrpms") : x.AddField("usrid") : x.AddField("pms")
        x.AddNew() : x.ValNum("usrid") = 100 : x.ValNum("pms") = 4
        Return x.Source
    End Function

    Private Shared Function ApplyAnswer(ByVal status As String) As String
        Dim x As New Manager
        x.AddTable("usrpms") : x.AddField("usrid") : x.AddField("status")
        x.AddNew() : x.ValNum("usrid") = 101 : x.ValStr("status") = status
        Return x.Source
    End Function

    ''' <summary>The checked rights of a grid's rows: "name:read,write,admin".</summary>
    Private Shared Function Rows(ByVal frm As Form, ByVal grid As String) As String
        Dim dgv As DataGridView = CType(frm.Controls.Find(grid, True)(0), DataGridView)
        Return String.Join(" ", dgv.Rows.Cast(Of DataGridViewRow).Select(
            Function(r) r.Cells(0).Value & ":" & String.Join(",", Enumerable.Range(1, r.Cells.Count - 1).Select(Function(i) If(CBool(r.Cells(i).Value), "1", "0")))))
    End Function

    ''' <summary>Opens the manager on group 77 with the three rights of the applicant groups.</summary>
    Private Shared Function OpenManager() As Rating.FrmPermissionManager
        Dim pms As New Permissions(ServerObject.Type.pms_ApplGrp)
        pms.UserId = 7
        Dim frm As New Rating.FrmPermissionManager(pms)
        frm.ObjectId = 77
        frm.BeginUpdate()
        frm.LoadPms()
        frm.AddPmsType(1, 2722L)
        frm.AddPmsType(4, 2723L)
        frm.AddPmsType(64, 2724L)
        frm.EndUpdate()
        frm.Show()
        Return frm
    End Function

    <Fact>
    Public Sub PermissionsAreLoadedAndApplied()
        Dim status As String = "OK"
        Dim svr As InternServer = InternServer.Register(
            Function(procNo, req) If(req.Contains("10001"), LoadAnswer(), ApplyAnswer(status)),
            CInt(ServerObject.Type.pms_ApplGrp))
        Dim frm As Rating.FrmPermissionManager = OpenManager()
        Try
            Assert.Contains("77", svr.Requests(0))
            Assert.Equal("anna:1,1,0", Rows(frm, "dgvUsr"))
            Assert.Equal("Group X:1,1,0", Rows(frm, "dgvGrp"))
            Assert.Equal("Net A:1,0,0", Rows(frm, "dgvNtwrk"))
            ' a right includes the lower ones; network, group and own rights together
            Assert.Equal("anna:1,1,0 bert:1,1,0", Rows(frm, "dgvEffective"))

            ' all users listed; bert gets the admin right
            CType(frm.Controls.Find("ChckAllUsr", True)(0), CheckBox).Checked = True
            Dim dgvUsr As DataGridView = CType(frm.Controls.Find("dgvUsr", True)(0), DataGridView)
            Dim bert As DataGridViewRow = dgvUsr.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells(0).Value) = "bert")
            bert.Cells(3).Value = True
            CType(frm.Controls.Find("BtnApply", True)(0), Button).PerformClick()

            Dim sent As New Manager(svr.Requests(1))
            sent.SetTable("usrpms")
            Assert.Equal(101, sent.ValNum("usrid"))
            Assert.Equal(64, sent.ValNum("newpms"))
            Assert.False(CType(frm.Controls.Find("BtnApply", True)(0), Button).Enabled)
            ' the applied right is in force at the next refresh
            frm.RefreshData()
            Assert.Equal("anna:1,1,0 bert:1,1,1", Rows(frm, "dgvEffective"))
        Finally
            frm.Close()
        End Try
    End Sub

    ''' <summary>
    ''' A refused change throws and leaves the rights in force as they were, the change pending; an
    ''' unreadable answer to the load throws with the server's text.
    ''' </summary>
    <Fact>
    Public Sub RefusedChangeAndUnreadableAnswerThrow()
        Dim loadReply As String = LoadAnswer()
        InternServer.Register(Function(procNo, req) If(req.Contains("10001"), loadReply, ApplyAnswer("no admin rights")),
                              CInt(ServerObject.Type.pms_ApplGrp))
        Dim frm As Rating.FrmPermissionManager = OpenManager()
        Try
            CType(frm.Controls.Find("ChckAllUsr", True)(0), CheckBox).Checked = True
            Dim dgvUsr As DataGridView = CType(frm.Controls.Find("dgvUsr", True)(0), DataGridView)
            dgvUsr.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells(0).Value) = "bert").Cells(3).Value = True

            Assert.Equal("no admin rights", Assert.Throws(Of Exception)(Sub() frm.Apply()).Message)
            ' the change stays pending; the rights in force are unchanged
            frm.RefreshData()
            Assert.Contains("bert:1,1,1", Rows(frm, "dgvUsr"))
            Assert.Equal("anna:1,1,0 bert:1,1,0", Rows(frm, "dgvEffective"))

            loadReply = "no permission"
            Assert.Equal("no permission", Assert.Throws(Of Exception)(Sub() frm.LoadPms()).Message)
        Finally
            frm.Close()
        End Try
    End Sub

End Class
