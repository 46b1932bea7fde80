' Builds a dialog with two trees: one shows the nodes of a UserAssGroupView (groups and the
' entries under them), and the other shows an AssView loaded for a result id. Both views share one
' UserAss object. Each view loads on its own worker thread, which marshals back with Invoke to
' build the tree or show an error label. A loader skips the rebuild if its captured view has since
' been replaced. Double-clicking an entry copies it into the group view, and menus and buttons
' create, delete, rename and set permissions on groups or remove entries from them. OpenDialog
' keeps one shared instance and reuses it until it is disposed.
Imports SipServerComm
Imports ModelInterfaces
Imports SipControls2
Imports LngSelect.LocalisationDb
Imports Rating
Imports IxsaLix.Diagnostics
''' <summary>
''' Reached only through OpenDialog, since the constructor is private; the SetUserId and SetResultId
''' paths reload one side in place instead of building a new form.
''' </summary>
Public Class AssignApplicantToGroupDialog

    ''' <summary>
    ''' Kept equal to m_userass.UserId; OpenDialog compares it with the requested user id to decide
    ''' whether SetUserId must run.
    ''' </summary>
    Protected m_userid As Integer
    ''' <summary>
    ''' The same instance is handed to both views and used for every server-side group change
    ''' (create, delete, rename, remove entries).
    ''' </summary>
    Protected m_userass As UserAss
    ''' <summary>
    ''' Read by loadAssThread when it runs; a value of zero or less means no entry list is loaded.
    ''' </summary>
    Protected m_resultId As Integer

    ''' <summary>
    ''' The UserAss object is built before either view, because both views take it in their
    ''' constructors. Both view fields are set before any thread starts, because the threads read
    ''' those fields.
    ''' </summary>
    Private Sub New(ByVal userid As Integer, ByVal resultId As Integer)


        'Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        m_userass = New UserAss()
        m_userass.UserId = userid
        m_userid = userid
        m_resultId = resultId

        m_groupView = New UserAssGroupView(m_userass)
        m_assView = New AssView(m_userass)

        ' The window handle must exist before the worker threads call Invoke.
        Dim hwnd As IntPtr = Me.Handle
        ' The group list is loaded for every user id, independent of whether a result id was
        ' given.
        Dim loadGroupsThread As New Threading.Thread(AddressOf Me.loadGroupsThread)
        loadGroupsThread.Start()
        ' For example, OpenDialog(5, 0) starts no entry load, and the entry panel shows "Error No
        ' resultset selected".
        If (m_resultId > 0) Then
            Dim loadAssThread As New Threading.Thread(AddressOf Me.loadAssThread)
            loadAssThread.Start()
        Else
            m_assLoadedError = New System.Exception("No resultset selected")
            ' Called directly because the constructor already runs on the UI thread, so no Invoke
            ' is needed here.
            AfterAssLoadedError()

        End If

        ' Runs after the threads start, so it can overlap with loading; its texts come from GetLng
        ' by numeric key.
        Translate()

    End Sub

    ''' <summary>
    ''' A new view object makes any load still running on the old view fail the Equals check in
    ''' loadGroupsThread, so that load never rebuilds the tree. m_assView keeps the same UserAss,
    ''' whose UserId is updated here.
    ''' </summary>
    Public Sub SetUserId(ByVal userid As Integer)
        m_userid = userid
        m_userass.UserId = userid
        m_groupView = New UserAssGroupView(m_userass)
        Dim hwnd As IntPtr = Me.Handle
        Dim loadGroupsThread As New Threading.Thread(AddressOf Me.loadGroupsThread)
        loadGroupsThread.Start()

    End Sub

    ''' <summary>
    ''' The view is replaced even when resultId is zero or less, which also discards any running
    ''' load of the previous view through the Equals check. A new load starts only for a positive
    ''' id.
    ''' </summary>
    Public Sub SetResultId(ByVal resultId As Integer)
        m_resultId = resultId
        m_assView = New AssView(m_userass)
        If (m_resultId > 0) Then

            Dim hwnd As IntPtr = Me.Handle
            Dim loadAssThread As New Threading.Thread(AddressOf Me.loadAssThread)

            loadAssThread.Start()
        End If

    End Sub

    ''' <summary>
    ''' Single shared instance; after it is closed and disposed, the next OpenDialog builds a fresh
    ''' one.
    ''' </summary>
    Private Shared g_defaultDialog As AssignApplicantToGroupDialog
    ''' <summary>
    ''' Declared without an As clause, so the form comes back as Object. For example, calling (7, 3)
    ''' and then (8, 3) returns the same form and runs only SetUserId(8).
    ''' </summary>
    Public Shared Function OpenDialog(ByVal userid As Integer, ByVal resultId As Integer)

        If g_defaultDialog Is Nothing OrElse g_defaultDialog.IsDisposed Then
            g_defaultDialog = New AssignApplicantToGroupDialog(userid, resultId)

        Else
            If g_defaultDialog.m_userid <> userid Then
                g_defaultDialog.SetUserId(userid)
            End If
            If g_defaultDialog.m_resultId <> resultId Then
                g_defaultDialog.SetResultId(resultId)
            End If
        End If

        Return g_defaultDialog


    End Function

    ''' <summary>
    ''' Replaced by SetUserId; the worker thread compares its captured copy with this field to
    ''' detect that replacement.
    ''' </summary>
    Protected m_groupView As UserAssGroupView

    ''' <summary>
    ''' Text is assigned twice with the same key; Icon comes from the project resources.
    ''' </summary>
    Private Sub Translate()

        Text = GetLng(2734L)
        NewGroupToolStripMenuItem.Text = GetLng(2706L)
        DeleteGroupToolStripMenuItem.Text = GetLng(106L)
        EditPermissionsToolStripMenuItem.Text = GetLng(2699L)
        Me.RenameToolStripMenuItem.Text = GetLng(1164L)
        Me.tsmRemoveAppFromGrp.Text = GetLng(2825L)
        Text = GetLng(2734L)
        Icon = My.Resources.appl

    End Sub


    Protected m_assView As AssView

    '_________________________________________________________________________________________________________
    Protected m_groupsLoadError As Exception

    ''' <summary>
    ''' Runs on a worker thread, so every UI change goes through Invoke. The error path stores the
    ''' exception for AfterGroupsLoadError to read.
    ''' </summary>
    Public Sub loadGroupsThread()
        Try
            ' Captured into a local first, so that after the slow load the reference can be
            ' compared with whatever m_groupView holds by then.
            Dim groupView As UserAssGroupView = m_groupView

            groupView.LoadAssGroups()

            ' If SetUserId swapped the view during loading, the result is dropped silently and the
            ' newer thread does the rebuild.
            If groupView.Equals(m_groupView) Then
                Me.Invoke(New AfterGroupsLoadedDelegate(AddressOf AfterGroupsLoaded))
            End If
        Catch ex As Exception
            ' The error path has no staleness check, so a failure of a replaced view still puts
            ' its error label in the panel.
            ErrorReporting.ReportError(ex)
            m_groupsLoadError = ex
            Try
                ' Guarded separately because Invoke throws once the form's handle is gone, for
                ' example after the dialog was closed during loading.
                Me.Invoke(New AfterGroupsLoadedDelegate(AddressOf AfterGroupsLoadError))
            Catch ex2 As Exception
                ErrorReporting.ReportError(ex2)
            End Try
        End Try

    End Sub


    ''' <summary>
    ''' Parameterless signature shared by AfterGroupsLoaded and AfterGroupsLoadError, so either can
    ''' be passed to Invoke.
    ''' </summary>
    Public Delegate Sub AfterGroupsLoadedDelegate()

    ''' <summary>
    ''' Runs on the UI thread. It builds a fresh Tree over the current m_groupView each time,
    ''' removing and disposing any earlier tree, so a reload after SetUserId does not stack trees in
    ''' the panel.
    ''' </summary>
    Public Sub AfterGroupsLoaded()
        pbGroups.Visible = False
        Me.txtFilterGroups.Enabled = True
        Me.txtSearchGroups.Enabled = True
        Me.cmdCreateNewGroup.Enabled = True
        Me.cmdDeleteGroups.Enabled = True
        If Me.groupTree IsNot Nothing Then
            panelAssGroups.Controls.Remove(Me.groupTree)
            Me.groupTree.Dispose()
        End If
        Me.groupTree = New Tree(m_groupView)
        Me.groupTree.Dock = DockStyle.Fill
        ' False gives the group tree only the single name column.
        AddColumns(groupTree, False)
        panelAssGroups.Controls.Add(groupTree)
        ' Sorts ascending on column 0, the name column added just above.
        Me.groupTree.Sort(0, SortingDirection.Asc)

        ' Set on every new tree, because the tree object is recreated on each load.
        groupTree.ContextMenuStrip = Me.cmsGroups
    End Sub

    ''' <summary>
    ''' Shows "Error " followed by the stored message; the label fills the group panel.
    ''' </summary>
    Public Sub AfterGroupsLoadError()

        pbGroups.Visible = False
        Dim errLabel As New Label
        errLabel.Dock = DockStyle.Fill
        errLabel.Text = "Error "
        If (m_groupsLoadError IsNot Nothing) Then
            errLabel.Text &= m_groupsLoadError.Message
        End If
        panelAssGroups.Controls.Add(errLabel)
    End Sub

    Protected m_assLoadedError As Exception
    ''' <summary>
    ''' Mirrors loadGroupsThread, but for m_assView. It passes m_resultId as read when the load
    ''' begins.
    ''' </summary>
    Public Sub loadAssThread()
        Try
            Dim view As AssView = m_assView

            view.LoadAss(m_resultId)

            ' Same staleness rule as the group loader: a view replaced by SetResultId is not
            ' shown.
            If view.Equals(m_assView) Then
                Me.Invoke(New AfterAssLoadedDelegate(AddressOf AfterAssLoaded))
            End If
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            m_assLoadedError = ex
            Try
                Me.Invoke(New AfterAssLoadedDelegate(AddressOf AfterAssLoadedError))
            Catch ex2 As Exception
                ErrorReporting.ReportError(ex2)
            End Try
        End Try

    End Sub


    Public Delegate Sub AfterAssLoadedDelegate()
    ''' <summary>
    ''' txtFilterAss and cbHideAssignedApplicant are enabled only here, so RebuildAssFilter always
    ''' finds assTree set.
    ''' </summary>
    Public Sub AfterAssLoaded()
        ' Hides the progress indicator and enables the two entry-filter controls, then replaces
        ' any earlier entry tree with one over the current m_assView.
        pbAss.Visible = False
        Me.txtFilterAss.Enabled = True
        Me.cbHideAssignedApplicant.Enabled = True
        If Me.assTree IsNot Nothing Then
            panelAss.Controls.Remove(Me.assTree)
            Me.assTree.Dispose()
        End If
        Me.assTree = New Tree(m_assView)
        Me.assTree.Dock = DockStyle.Fill
        ' True adds the two numeric columns on top of the name column.
        AddColumns(assTree, True)
        panelAss.Controls.Add(assTree)
    End Sub

    ''' <summary>
    ''' Reached either through Invoke from loadAssThread or directly from the constructor when no
    ''' result id was given.
    ''' </summary>
    Public Sub AfterAssLoadedError()
        pbAss.Visible = False
        Dim errLabel As New Label
        errLabel.Text = "Error "
        If (m_assLoadedError IsNot Nothing) Then
            errLabel.Text &= m_assLoadedError.Message
        End If

        errLabel.Dock = DockStyle.Fill
        panelAss.Controls.Add(errLabel)
    End Sub

    ''' <summary>
    ''' Both trees get a first column on SipStdNode.Applicant, 300 wide, with a header text that
    ''' depends on the tree, and SetColH is applied to that column. Only the entry tree gets
    ''' FamResult and FamTotal, each 90 wide and drawn with a NumberCellDesign in the tree's font
    ''' and color.
    ''' </summary>
    Private Sub AddColumns(ByVal targetTree As Tree, ByVal isAssList As Boolean)
        Dim col As Column

        If (isAssList) Then
            col = targetTree.Columns.AddColumn(GetLng(2729L), SipStdNode.Applicant, 300, True)
            targetTree.SetColH(col, True)
        Else
            col = targetTree.Columns.AddColumn(GetLng(2730L), SipStdNode.Applicant, 300, True)
            targetTree.SetColH(col, True)
        End If

        If (isAssList) Then
            col = targetTree.Columns.AddColumn(GetLng(4999L), SipStdNode.FamResult, 90, True)
            col.CellDesign = New NumberCellDesign(targetTree.Font, targetTree.ForeColor)

            col = targetTree.Columns.AddColumn(GetLng(5000L), SipStdNode.FamTotal, 90, True)
            col.CellDesign = New NumberCellDesign(targetTree.Font, targetTree.ForeColor)

        End If

    End Sub

    ''' <summary>
    ''' An exception while filtering turns the box red instead of escaping the event; the next
    ''' successful change resets it to white.
    ''' </summary>
    Private Sub txtFilterAss_TextChanged(sender As Object, e As EventArgs) Handles txtFilterAss.TextChanged
        Try


            RebuildAssFilter()

            txtFilterAss.BackColor = System.Drawing.Color.White

        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            txtFilterAss.BackColor = System.Drawing.Color.Red
        End Try
    End Sub

    ''' <summary>
    ''' This box is enabled in AfterGroupsLoaded right after groupTree exists. It filters on the
    ''' Applicant value with 0 as the third argument, while the search path uses Integer.MaxValue.
    ''' </summary>
    Private Sub txtFilterGroups_TextChanged(sender As Object, e As EventArgs) Handles txtFilterGroups.TextChanged
        Try

            groupTree.Filter(SipStdNode.Applicant, txtFilterGroups.Text, 0)
            txtFilterGroups.BackColor = System.Drawing.Color.White

        Catch ex As Exception
            ErrorReporting.ReportError(ex)

            txtFilterGroups.BackColor = System.Drawing.Color.Red
        End Try
    End Sub


    ''' <summary>
    ''' On Enter, LoadSearch runs even for empty text, unlike the picture click, which skips it for
    ''' blank text. The rows are rebuilt before SetSelected, so the tree contains what the search
    ''' added to the view, and then the tree is filtered to the text.
    ''' </summary>
    Private Sub txtSearchGroups_KeyDown(sender As Object, e As KeyEventArgs) Handles txtSearchGroups.KeyDown
        Try
            If (e.KeyCode = Keys.Enter) Then

                Dim searchText As String = txtSearchGroups.Text

                Dim searchResults As New List(Of ModelInterfaces.Node)

                For Each foundNode As UserAssGrpNode In m_groupView.LoadSearch(searchText)
                    searchResults.Add(foundNode)
                Next
                groupTree.RebuildAndReloadRows()

                groupTree.SetSelected(searchResults.ToArray())

                If (String.IsNullOrWhiteSpace(searchText)) Then
                    groupTree.ApplyFilterEnabled(Nothing)
                Else
                    groupTree.ApplyFilterEnabled(New StringNodeFilter(SipStdNode.Applicant, searchText, Integer.MaxValue))
                End If

                txtSearchGroups.BackColor = System.Drawing.Color.White
            End If

        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            txtSearchGroups.BackColor = System.Drawing.Color.Red
        End Try
    End Sub


    ''' <summary>
    ''' Same sequence as pressing Enter, except that blank text skips LoadSearch and the rebuild; it
    ''' then clears the selection and the filter.
    ''' </summary>
    Private Sub pictureSearchGrp_Click(sender As Object, e As EventArgs) Handles pictureSearchGrp.Click
        Try
            Dim searchText As String = txtSearchGroups.Text
            Dim searchResults As New List(Of ModelInterfaces.Node)

            If (Not String.IsNullOrWhiteSpace(searchText)) Then
                For Each foundNode As UserAssGrpNode In m_groupView.LoadSearch(searchText)
                    searchResults.Add(foundNode)
                Next
                groupTree.RebuildAndReloadRows()
            End If

            groupTree.SetSelected(searchResults.ToArray())

            If (String.IsNullOrWhiteSpace(searchText)) Then
                groupTree.ApplyFilterEnabled(Nothing)
            Else
                groupTree.ApplyFilterEnabled(New StringNodeFilter(SipStdNode.Applicant, searchText, Integer.MaxValue))
            End If

            txtSearchGroups.BackColor = System.Drawing.Color.White

        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            txtSearchGroups.BackColor = System.Drawing.Color.Red
        End Try
    End Sub

    ''' <summary>
    ''' Typing only changes the filter; loading search results from the view happens on Enter or on
    ''' the picture click.
    ''' </summary>
    Private Sub txtSearchGroups_TextChanged(sender As Object, e As EventArgs) Handles txtSearchGroups.TextChanged
        Try
            Dim searchText As String = txtSearchGroups.Text

            If (String.IsNullOrWhiteSpace(searchText)) Then
                groupTree.ApplyFilterEnabled(Nothing)
            Else
                groupTree.ApplyFilterEnabled(New StringNodeFilter(SipStdNode.Applicant, searchText, Integer.MaxValue))
            End If

            txtSearchGroups.BackColor = System.Drawing.Color.White

        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            txtSearchGroups.BackColor = System.Drawing.Color.Red
        End Try
    End Sub


    ''' <summary>
    ''' WithEvents rewires the Handles clauses each time AfterAssLoaded assigns a new Tree, so the
    ''' handlers follow the current instance.
    ''' </summary>
    Friend WithEvents assTree As Tree
    Friend WithEvents groupTree As Tree

    ''' <summary>
    ''' Copies the clicked entry into the group view (Nothing as target, NODE_COPY, m_assView as
    ''' source) and rebuilds the group tree. handled is set only when that succeeds.
    ''' </summary>
    Private Sub assTree_NodeDoubleClicked(ByVal nde As Node, ByRef handled As Boolean) Handles assTree.NodeDoubleClicked
        Try
            m_groupView.InsertNodesInto(Nothing, InsertPos.NODE_COPY, New Node() {nde}, m_assView)
            groupTree.RebuildAndReloadRows()
            handled = True
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Collects relation ids from each selected node, taken from Term for SipStdNode and from Ass
    ''' for AssNode when IsRel is set. It passes them to HighlightRel and redraws the group tree.
    ''' This is skipped before the groups are loaded or while cbHideAssignedApplicant is checked.
    ''' </summary>
    Private Sub assTree_SelectionChanged() Handles assTree.SelectionChanged

        If Me.groupTree Is Nothing Then Exit Sub
        If Me.cbHideAssignedApplicant.Checked = True Then Exit Sub

        Dim relList As New List(Of Integer)

        For Each selNode As Node In assTree.GetSelected()
            Dim ss As SipStdNode
            Dim ass As AssNode
            ss = TryCast(selNode, SipStdNode)
            If ss IsNot Nothing Then
                If ss.Term.IsRel = True Then
                    ss.Term.CopyAgidRelToList(relList)
                End If
            Else
                ass = TryCast(selNode, AssNode)
                If ass IsNot Nothing Then
                    If ass.Ass.IsRel = True Then
                        ass.Ass.CopyAgidRelToList(relList)
                    End If
                End If
            End If
        Next

        m_groupView.HighlightRel(relList)
        groupTree.ReloadRows()
    End Sub

    Private Sub cmdCreateNewGroup_Click(sender As Object, e As EventArgs) Handles cmdCreateNewGroup.Click
        Try
            CreateNewGroup()
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Group id 0 is passed in create mode. After OK, the server returns the new id, which becomes
    ''' a local UserAssGroup under the view root, and the tree scrolls to it. On cancel nothing
    ''' changes, and Using disposes the dialog either way.
    ''' </summary>
    Private Sub CreateNewGroup()
        Using dlg As New EditGroupDialog(m_userass.UserId, EditGroupDialog.EditOption.create, 0)
            If dlg.ShowDialog() = DialogResult.OK Then
                Dim newid As Long = m_userass.CreateNew(dlg.GroupName, dlg.NetwPms, New List(Of Long))
                Dim userAssGrp As New UserAss.UserAssGroup(newid, dlg.IsPublic, dlg.GroupName, m_userass)
                Dim newNode As New UserAssGrpNode(userAssGrp)
                m_groupView.AddNode(newNode, m_groupView.Root)
                groupTree.AddAndScrollToNode(newNode)
            End If
        End Using
    End Sub

    Private Sub cmdDeleteGroups_Click(sender As Object, e As EventArgs) Handles cmdDeleteGroups.Click
        Try
            DeleteGroups()
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' The count and the empty check use the whole selection, but only group nodes are deleted. For
    ''' example, two groups and one entry selected give a prompt with 3 and delete 2 groups. Each
    ''' group is deleted on the server and then reported to m_assView. A failing group shows a
    ''' message and the rest continue, and only the succeeded nodes leave both trees.
    ''' </summary>
    Private Sub DeleteGroups()
        Dim assToDelete As New List(Of UserAssGrpNode)
        Dim selection As Node() = groupTree.GetSelected()
        For Each selNode As Node In selection
            Dim groupNode As UserAssGrpNode = TryCast(selNode, UserAssGrpNode)
            If groupNode IsNot Nothing Then
                assToDelete.Add(groupNode)
            End If
        Next

        If selection.Length = 0 Then
            MsgBox(GetLng(4975L), MsgBoxStyle.Information)
            Exit Sub
        End If

        If MsgBox(GetLng(4974L).Replace("%CNT%", selection.Length.ToString()), MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = vbYes Then
            Dim removedNodes As New List(Of Node)
            For Each groupNode As UserAssGrpNode In assToDelete
                Try
                    Dim groupid As Long = groupNode.Group.ID
                    m_userass.DeleteAssGroup(groupid)
                    m_assView.onGroupDeleted(groupid)
                    removedNodes.Add(groupNode)

                Catch ex As Exception
                    ErrorReporting.ReportError(ex)
                    MsgBox(GetLng(5092L).Replace("%NAME%", groupNode.Group.Name) & ex.Message, MsgBoxStyle.Critical)
                End Try
            Next
            ' Nodes are taken out of the tree before the view, then both trees are rebuilt,
            ' because onGroupDeleted may have changed m_assView's rows.
            groupTree.RemoveNodes(removedNodes.ToArray())
            m_groupView.RemoveNodes(removedNodes.ToArray())
            groupTree.RebuildAndReloadRows()
            If Me.assTree IsNot Nothing Then
                Me.assTree.RebuildAndReloadRows()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Delete needs at least one group, rename and permissions need exactly one, and removal needs
    ''' at least one entry row; mixed selections are counted by type.
    ''' </summary>
    Private Sub groupTree_SelectionChanged() Handles groupTree.SelectionChanged
        Dim groups As New List(Of UserAssGrpNode)
        Dim itms As New List(Of AssNode)
        For Each selNode As Node In groupTree.GetSelected()
            Dim groupNode As UserAssGrpNode = TryCast(selNode, UserAssGrpNode)
            If groupNode IsNot Nothing Then
                groups.Add(groupNode)
            Else
                Dim itmNode As AssNode = TryCast(selNode, AssNode)
                If itmNode IsNot Nothing Then
                    itms.Add(itmNode)
                End If
            End If
        Next

        If groups.Count > 0 Then
            Me.cmdDeleteGroups.Enabled = True
            DeleteGroupToolStripMenuItem.Enabled = True
        Else
            Me.cmdDeleteGroups.Enabled = False
            DeleteGroupToolStripMenuItem.Enabled = False
        End If

        If groups.Count = 1 Then
            EditPermissionsToolStripMenuItem.Enabled = True
            Me.RenameToolStripMenuItem.Enabled = True
        Else
            EditPermissionsToolStripMenuItem.Enabled = False
            Me.RenameToolStripMenuItem.Enabled = False
        End If

        If itms.Count > 0 Then
            tsmRemoveAppFromGrp.Enabled = True
        Else
            tsmRemoveAppFromGrp.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Entries whose parent is not a group node are skipped, and the rest are bucketed by parent
    ''' group id. For example, rows a and b under group 4 plus row c under group 9 give two server
    ''' calls, (4, [a, b]) and (9, [c]). A failing group keeps its nodes and shows its name with the
    ''' error.
    ''' </summary>
    Private Sub tsmRemoveAppFromGrp_Click(sender As Object, e As EventArgs) Handles tsmRemoveAppFromGrp.Click
        Try
            Dim itms As New List(Of AssNode)
            For Each selNode As Node In groupTree.GetSelected()
                Dim itmNode As AssNode = TryCast(selNode, AssNode)
                If itmNode IsNot Nothing Then
                    itms.Add(itmNode)
                End If
            Next

            Dim AuidsInGrp As New Dictionary(Of Integer, List(Of Long))
            Dim NodesInGrp As New Dictionary(Of Integer, List(Of AssNode))
            Dim NamesInGrp As New Dictionary(Of Integer, String)
            For Each itm As AssNode In itms
                Dim grpNode As UserAssGrpNode = TryCast(itm.Parent, UserAssGrpNode)
                If grpNode Is Nothing Then Continue For
                Dim AsUId As Long = itm.Ass.AuId
                Dim GrpId As Long = grpNode.Group.ID
                If Not AuidsInGrp.ContainsKey(GrpId) Then
                    AuidsInGrp.Add(GrpId, New List(Of Long))
                    NodesInGrp.Add(GrpId, New List(Of AssNode))
                    NamesInGrp.Add(GrpId, grpNode.Group.Name)
                End If
                AuidsInGrp(GrpId).Add(AsUId)
                NodesInGrp(GrpId).Add(itm)
            Next
            For Each KV As KeyValuePair(Of Integer, List(Of Long)) In AuidsInGrp
                Try
                    m_userass.RemoveAuidsFromGrp(KV.Key, KV.Value)

                    groupTree.RemoveNodes(NodesInGrp(KV.Key).ToArray)
                    m_groupView.RemoveNodes(NodesInGrp(KV.Key).ToArray)
                Catch ex As Exception
                    ErrorReporting.ReportError(ex)
                    MsgBox(GetLng(2826L).Replace("%NAME%", NamesInGrp(KV.Key)) & ex.Message, MsgBoxStyle.OkOnly)
                End Try
            Next
            If Me.assTree IsNot Nothing Then
                Me.assTree.RebuildAndReloadRows()
            End If
            groupTree.RebuildAndReloadRows()

        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub cbHideAssignedApplicant_CheckedChanged(sender As Object, e As EventArgs) Handles cbHideAssignedApplicant.CheckedChanged
        RebuildAssFilter()
    End Sub
    ''' <summary>
    ''' Empty text gives no string filter. When the box is checked, the string filter, or Nothing,
    ''' is wrapped as Filter2 of an OnlyUnrelatedFilter. For example, unchecked with empty text
    ''' passes Nothing and clears the filter, and checked with text "x" passes the wrapper holding
    ''' the StringNodeFilter.
    ''' </summary>
    Private Sub RebuildAssFilter()

        Dim assFilter As NodeFilter = Nothing

        If Not String.IsNullOrEmpty(txtFilterAss.Text) Then
            assFilter = New StringNodeFilter(SipStdNode.Applicant, txtFilterAss.Text, 0)
        End If

        If Me.cbHideAssignedApplicant.Checked Then
            Dim assFilter2 As New OnlyUnrelatedFilter()
            assFilter2.Filter2 = assFilter
            assFilter = assFilter2
        End If


        ' Uses ApplyFilter, while the group search paths use ApplyFilterEnabled.
        assTree.ApplyFilter(assFilter)

    End Sub

    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub NewGroupToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles NewGroupToolStripMenuItem.Click
        Try
            CreateNewGroup()
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub DeleteGroupToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DeleteGroupToolStripMenuItem.Click
        Try
            DeleteGroups()
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub EditPermissionsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EditPermissionsToolStripMenuItem.Click
        Try
            EditPermissions()
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' The menu is enabled only for exactly one selected group, which applicant rows may stand
    ''' beside; only the group nodes of the selection count, which makes the CType cast hold.
    ''' </summary>
    Private Sub EditPermissions()
        Dim selection As Node() = groupTree.GetSelected().OfType(Of UserAssGrpNode)().ToArray()
        If selection.Count = 1 Then

            ' A Permissions object for the pms_ApplGrp type, tied to the current user, drives the
            ' permission dialog.
            Dim SipSrvComm As New Permissions(ServerObject.Type.pms_ApplGrp)
            SipSrvComm.UserId = m_userass.UserId
            Using frmPmsMg As New FrmPermissionManager(SipSrvComm)
                'Sets the param we use
                frmPmsMg.ObjectId = CType(selection(0), UserAssGrpNode).Group.ID
                ' The three permission types are registered between BeginUpdate and EndUpdate,
                ' with LoadPms called both before and after that block; the object name shown is
                ' the group's Applicant value.
                frmPmsMg.BeginUpdate()
                frmPmsMg.PmsObjectName = CStr(selection(0).GetValue(SipStdNode.Applicant))
                frmPmsMg.LoadPms()
                frmPmsMg.AddPmsType(Permissions.Permission.pread, 2722L)
                frmPmsMg.AddPmsType(Permissions.Permission.pwrite, 2723L)
                frmPmsMg.AddPmsType(Permissions.Permission.padmin, 2724L)
                frmPmsMg.EndUpdate()
                frmPmsMg.LoadPms()
                frmPmsMg.ShowDialog()
            End Using
        End If
    End Sub

    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click
        ShowHelp()
    End Sub

    Private Sub AssignApplicantToGroupDialog_HelpRequested(sender As Object, hlpevent As HelpEventArgs) Handles MyBase.HelpRequested
        ShowHelp()
    End Sub

    ''' <summary>
    ''' Opens the help entry by a fixed key; a failure is reported and shown rather than thrown.
    ''' </summary>
    Protected Sub ShowHelp()
        Try

            SipServerComm.HelpLink.OpenHelp("G_Lnk_Help_ApplicantGrp_")

        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            MsgBox(ex.Message)
        End Try


    End Sub

    Private Sub RenameToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RenameToolStripMenuItem.Click
        Try
            Dim dlg As EditGroupDialog
            Dim selection As Node() = groupTree.GetSelected()

            ' An empty selection is handled here. A selection without exactly one group throws,
            ' and the catch below shows the message.
            If selection.Length = 0 Then
                MsgBox(GetLng(4975L), MsgBoxStyle.Information)
                Exit Sub
            End If

            Dim grpNode As UserAssGrpNode = Nothing
            Dim grpCount As Integer = 0
            For Each selNode As Node In selection
                Dim candidate As UserAssGrpNode = TryCast(selNode, UserAssGrpNode)
                If candidate IsNot Nothing Then
                    grpNode = candidate
                    grpCount += 1
                End If
            Next
            If grpCount <> 1 Then
                Throw New Exception("No group selected")
            End If

            ' Opens the edit dialog in update mode with the group's id and prefills it through
            ' SetGroup.
            dlg = New EditGroupDialog(m_userid, EditGroupDialog.EditOption.update, grpNode.Group.ID)
            dlg.SetGroup(grpNode.Group)
            ' For a public group, the current network permission is read from the server first, so
            ' that the dialog starts from the stored value.
            If dlg.IsPublic Then
                'Public ?
                Dim pmsObj As Permissions.PmsObject
                Dim pms As New Permissions(ServerObject.Type.pms_ApplGrp)
                pmsObj = pms.GetPmsObject(grpNode.Group.ID)
                dlg.NetwPms = pmsObj.GetNetworkPermission(grpNode.Group.ID)
            End If

            Try
                If dlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    m_userass.RenameGroup(grpNode.Group.ID, dlg.GroupName, dlg.NetwPms)
                    ' Updates the local group after the server rename, so ReloadRows can show the
                    ' new name without loading the group list again.
                    grpNode.Group.onRenamed(dlg.GroupName)
                End If
            Finally
                ' Disposed in Finally, so the dialog is released even if ShowDialog or the rename
                ' throws; the rows are reloaded whether or not OK was pressed.
                dlg.Dispose()
            End Try
            groupTree.ReloadRows()

        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            MsgBox(ex.Message)
        End Try


    End Sub
End Class
