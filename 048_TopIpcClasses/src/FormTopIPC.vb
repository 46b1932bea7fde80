' Shows a classification tree drawn from Glob.IpcData and a ranked list grid, and raises events
' that hand the checked or selected ids to a search or ask for a new top list. The tree starts
' from id 10, whose only child is 100000. Each node gets a "-99" dummy child while its real
' children are unloaded, and expanding the node replaces that dummy with the children. Tree
' checks, id strings and highlight requests all meet in the shared checkedNodes list, and the
' doNotCheck flag keeps code-driven check changes from cascading. Callers set the public fields
' and SetParams before the first show, and Load applies them.
Imports GlobModule.Glob
Imports IxsaLix.Data
Imports LngSelect.LocalisationDb
Imports SipServerComm
Imports IxsaLix.Diagnostics
Imports IxsaLix.Data.XML
Imports System.ComponentModel
Imports IxsaLix.Forms

Public Class FormTopIpc : Inherits SipSimpleForm
    ''' <summary>
    ''' Ids of checked items, held even for nodes not yet loaded into the tree. No id appears twice,
    ''' because each Add is guarded by Contains, and CheckNodes depends on that when it fills a
    ''' dictionary.
    ''' </summary>
    Public checkedNodes As New List(Of Integer)
    ''' <summary>
    ''' Preset values that Load copies into the check boxes. Load runs only on the first show, and
    ''' closing only hides the form.
    ''' </summary>
    Public smartSelect As Boolean
    Public ipcSelected As Boolean
    Public eclaSelected As Boolean
    Public icoSelected As Boolean
    Public cpcSelected As Boolean
    ''' <summary>
    ''' When True, Load creates the window handle before filling the tree.
    ''' </summary>
    Public doInit As Boolean = True
    Public isOK As Boolean
    ''' <summary>
    ''' Id string in fixed six-character fields. It is parsed into checkedNodes at the next tree
    ''' build and then emptied.
    ''' </summary>
    Public inIdStr As String = ""
    ''' <summary>
    ''' Set by SetParams and passed on unchanged in the level events that cmdChange raises.
    ''' </summary>
    Private mMemLst() As Long
    Private mSvrTabId As Long
    Private _isIpc As Boolean
    Private mIsMemLst As Boolean = False
    ''' <summary>
    ''' While True, AfterCheck only records ids and does not cascade, and the type check boxes do
    ''' not refresh the tree.
    ''' </summary>
    Private doNotCheck As Boolean
    ''' <summary>
    ''' Maps an id to its TreeNode for each node now in the tree. It is cleared on each rebuild, and
    ''' RemoveAddedNodes drops pruned subtrees from it.
    ''' </summary>
    Private addedNodes As New Dictionary(Of Integer, TreeNode)
    ''' <summary>
    ''' Ids parsed from inIdStr whose ancestors CheckMarkNodes expands so that those nodes are
    ''' visible.
    ''' </summary>
    Private nodesToExpand As New List(Of Integer)
    Public Event addToSearch(ByVal ipcLst() As Long, ByVal eclaChk As Boolean, ByVal cpcChk As Boolean, ByVal icoChk As Boolean, ByVal ipcChk As Boolean, ByVal smrtChk As Boolean)
    Public Event ipcLvlChanged(ByVal lvl As Short, ByVal svrTabId As Long, ByVal range As Long)
    Public Event ipcLvlChangedMemLst(ByVal lvl As Short, ByVal memLst() As Long, ByVal svrTabId As Long, ByVal range As Long)

    ''' <summary>
    ''' The caption is the given title plus a localised suffix. isIpc is only passed on to the Excel
    ''' export.
    ''' </summary>
    Public Sub New(ByVal title As String, ByVal isIpc As Boolean)
        InitializeComponent()
        Me.Text = title
        Me.Text += " "
        Me.Text += GetLng(2862)
        _isIpc = isIpc
    End Sub

    ''' <summary>
    ''' Chooses which level event cmdChange raises. The member list is stored only for True, and the
    ''' table id only for False.
    ''' </summary>
    Public Sub SetParams(ByVal isMemLst As Boolean, Optional ByVal svrTabId As Long = 0, Optional ByVal memLst() As Long = Nothing)
        If isMemLst = True Then
            mIsMemLst = True
            mMemLst = memLst
        ElseIf isMemLst = False Then
            mIsMemLst = False
            mSvrTabId = svrTabId
        End If
    End Sub

    Private Sub frmSelectIPC_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' GetHicon creates a native icon handle. The form keeps a clone, so the temporary icon and
        ' the handle can both be released.
        Dim hIcon As IntPtr = My.Resources.diagram4.GetHicon
        Using tmpIcon As System.Drawing.Icon = System.Drawing.Icon.FromHandle(hIcon)
            Me.Icon = CType(tmpIcon.Clone(), System.Drawing.Icon)
        End Using
        IxsaLix.WindowsAPI.User32.DestroyIcon(hIcon)
        ' Check boxes and premium controls are adjusted only when a user is set.
        If Glob.User IsNot Nothing Then

            If LicenceInfo.LicenceInfo.IsStandard Then
                Me.chkIpc.Visible = False
                Me.chkIco.Visible = False
                Me.chkEcla.Visible = False
                Me.chkCpc.Visible = False
            End If

            If LicenceInfo.LicenceInfo.IsPremium Then
                Me.cmdChange.Visible = True
                Me.cmbIpcLvl.Visible = True
                Me.chkUseLvl.Visible = True
                Me.cmbTop.Visible = True
                Me.btnExcelExport.Visible = True
            Else
                Me.cmdChange.Visible = False
                Me.cmbIpcLvl.Visible = False
                Me.chkUseLvl.Visible = False
                Me.cmbTop.Visible = False
                Me.btnExcelExport.Visible = False
            End If

        End If

        Me.btnHelp.Text = "?"
        Me.btnHelp.Font = New System.Drawing.Font(Me.btnHelp.Font, FontStyle.Bold)
        Me.btnHelp.ForeColor = Color.Blue
        Me.btnHelp.ToolTip = GetLng(2511)
        Me.btnHelp.ButtonStyle = IxsaLix.Controls.SipSimpleButton.SipSimpleButtonStyle.SipDefaultButton

        isOK = False
        checkedNodes.Clear()
        ' The flag stays on while the type boxes are restored. Without it their handlers would
        ' call ShowMissingNodes on the still empty tree, and Nodes(0) would fail.
        doNotCheck = True

        Me.chkIpc.Checked = ipcSelected
        Me.chkEcla.Checked = eclaSelected
        Me.chkIco.Checked = icoSelected
        Me.chkCpc.Checked = cpcSelected
        doNotCheck = False
        Me.chkSmart.Checked = smartSelect

        ' Five levels; cmdChange maps indices 0 to 4 to levels 1 to 5.
        Me.cmbIpcLvl.Items.Add(GetLng(2797))
        Me.cmbIpcLvl.Items.Add(GetLng(2798))
        Me.cmbIpcLvl.Items.Add(GetLng(2799))
        Me.cmbIpcLvl.Items.Add(GetLng(2800))
        Me.cmbIpcLvl.Items.Add(GetLng(2801))
        Me.cmbIpcLvl.SelectedIndex = 0
        ' cmdChange maps indices 0 to 4 to ranges 100, 500, 1000, 5000 and -1.
        Me.cmbTop.Items.Add("Show Top100")
        Me.cmbTop.Items.Add("Show Top500")
        Me.cmbTop.Items.Add("Show Top1000")
        Me.cmbTop.Items.Add("Show Top5000")
        Me.cmbTop.Items.Add("Show All")
        Me.cmbTop.SelectedIndex = 0


        ' The level list stays disabled until chkUseLvl is ticked, and while it is disabled
        ' cmdChange sends level 0.
        Me.cmbIpcLvl.Enabled = False
        Me.cmdChange.Enabled = True
        If doInit = True Then
            Init()
        Else
            ShowTree(True)
        End If
    End Sub

    ''' <summary>
    ''' Creates the handle first, because filling the tree from a worker thread goes through Invoke,
    ''' which needs a window handle.
    ''' </summary>
    Private Sub Init()
        DoCreateHandle()
        ShowTree(True)
    End Sub

    ''' <summary>
    ''' With inThread True, a new thread starts whose only job is to Invoke AddIPCNodes back on the
    ''' tree's thread. The build therefore always runs on the UI thread, but the caller returns at
    ''' once.
    ''' </summary>
    Private Sub ShowTree(ByVal inThread As Boolean)
        Dim pointer As New Threading.ThreadStart(AddressOf Me.StartAddIPCNode)
        Dim newThread As New Threading.Thread(pointer)
        If inThread = True Then
            newThread.Start()
        Else
            StartAddIPCNode()
        End If
    End Sub

    Private Sub StartAddIPCNode()
        If Me.ipcTree.InvokeRequired Then
            Me.ipcTree.Invoke(New IxsaLix.Handlers.NoParameterHandler(AddressOf AddIPCNodes))
        Else
            AddIPCNodes()
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the tree from scratch. A pending id string replaces checkedNodes; an empty one
    ''' keeps the current checks. The 100000 node is added and its children loaded right away, and
    ''' then the stored ids are ticked.
    ''' </summary>
    Private Sub AddIPCNodes()
        If inIdStr.Trim.Length > 0 Then
            SetCheckNodesFromString(inIdStr, False)
        End If

        inIdStr = ""
        addedNodes.Clear()
        Me.ipcTree.Nodes.Clear()
        AddIPCNode(10, Nothing)
        If addedNodes.ContainsKey(100000) Then
            AddIPCNode(100000, addedNodes(100000))
        End If
        If ipcTree.Nodes.Count > 0 Then
            ipcTree.Nodes(0).Expand()
        End If
        CheckNodes()
    End Sub

    ''' <summary>
    ''' Adds the flags of the ticked type boxes into one mask. Adding works like Or only while each
    ''' flag is a distinct bit. With no box ticked the mask is 0, and only the 100000 node passes
    ''' the filter.
    ''' </summary>
    Private Function GetCheckedTypes() As IPCSelect.IPCItemType
        Dim returnValue As IPCSelect.IPCItemType = 0

        If Me.chkIpc.Checked Then returnValue += IPCSelect.IPCItemType.IPC
        If Me.chkEcla.Checked Then returnValue += IPCSelect.IPCItemType.ECLA
        If Me.chkIco.Checked Then returnValue += IPCSelect.IPCItemType.Ico
        If Me.chkCpc.Checked Then returnValue += IPCSelect.IPCItemType.CPC

        Return returnValue
    End Function

    ''' <summary>
    ''' For id 10 the only child is 100000; otherwise the children come from IpcData. The dummy
    ''' child is removed before the real children are merged in, so a later expand does not load
    ''' them again. Any failure is reported, and the branch may stay partly filled.
    ''' </summary>
    Private Sub AddIPCNode(ByVal id As Long, ByRef pNde As TreeNode)
        Try
            Dim ipcNde As IPCSelect.IPCItem = Nothing
            Dim ipcNdeLst() As IPCSelect.IPCItem = {}
            Dim ipcList() As Integer = {}

            If id = 10 Then
                ipcList = {100000}
            Else
                ipcNde = Glob.IpcData.GetNode(CInt(id))
                ipcList = ipcNde.ChildList.ToArray
            End If

            If pNde IsNot Nothing Then pNde.Nodes.RemoveByKey("-99")
            ipcNdeLst = GetSortedNodeList(ipcList)
            If pNde Is Nothing Then
                AddNodesToList(ipcTree.Nodes, ipcNdeLst)
            Else
                AddNodesToList(pNde.Nodes, ipcNdeLst)
            End If
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Merges items into one collection, using the id text as the key. A node already present stays
    ''' if its type matches the mask. If not, it is removed, and its subtree is dropped from
    ''' addedNodes and checkedNodes. A missing item is added if its type matches, or if it is
    ''' 100000. Each item has its own Try, so one failure does not stop the rest.
    ''' </summary>
    Public Sub AddNodesToList(ByVal nodeList As TreeNodeCollection, ByVal ipcLst() As IPCSelect.IPCItem)
        Dim t As IPCSelect.IPCItemType = GetCheckedTypes()
        Dim hasChildren As Boolean = False
        Dim nde As IPCSelect.IPCItem
        For i As Integer = 0 To ipcLst.Length - 1
            Try
                nde = ipcLst(i)

                If nodeList.ContainsKey(nde.Id.ToString) Then
                    If (nde.Type And t) <> 0 Then
                    Else
                        RemoveAddedNodes(nodeList(nde.Id.ToString))
                        nodeList.RemoveByKey(nde.Id.ToString)
                    End If
                Else
                    If CInt(nde.Type And t) > 0 Or nde.Id = 100000 Then
                        nde.Text = EntityConverter.RemoveXMLTags(nde.Text)
                        Dim nn As TreeNode = nodeList.Add(nde.Id, nde.Text)

                        ' The dummy child gives an expand arrow only when at least one child would
                        ' pass the filter.
                        If (ContainsValidChild(nde, t)) Then
                            nn.Nodes.Add("-99", GetLng(2310))
                        End If
                        If DoCheckNode(nn) = True Then
                            ' The flag is set so this check only records the id and does not
                            ' cascade to children or parents.
                            doNotCheck = True
                            nn.Checked = True
                            doNotCheck = False
                        End If

                        addedNodes.Add(nde.Id, nn)
                        ' Colours need an exact type match, so a combined type not listed here is
                        ' drawn black.
                        If nde.Type = IPCSelect.IPCItemType.Cpc Or nde.Type = IPCSelect.IPCItemType.CpcAndIpc Then
                            nn.ForeColor = Color.Blue
                        ElseIf nde.Type = IPCSelect.IPCItemType.Eclasigs Then
                            nn.ForeColor = Color.DarkViolet
                        ElseIf nde.Type = IPCSelect.IPCItemType.Ico Then
                            nn.ForeColor = Color.Green
                        Else
                            nn.ForeColor = Color.Black
                        End If
                    End If
                End If
            Catch ex As Exception
                ErrorReporting.ReportError(ex)
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Checked if the id is stored, or if smart select is on and the parent is checked. The dummy
    ''' name "-99" parses to -99, which is never stored.
    ''' </summary>
    Private Function DoCheckNode(ByVal nde As TreeNode) As Boolean
        DoCheckNode = False
        If checkedNodes.Contains(Convert.ToInt32(nde.Name)) Then DoCheckNode = True
        If nde.Parent IsNot Nothing Then
            If nde.Parent.Checked And chkSmart.Checked Then DoCheckNode = True
        End If
    End Function

    ''' <summary>
    ''' Walks the whole subtree, dummy children included, and clears each id from both tracking
    ''' collections.
    ''' </summary>
    Private Sub RemoveAddedNodes(ByVal nde As TreeNode)
        Dim id As Integer = Convert.ToInt32(nde.Name)
        If addedNodes.ContainsKey(id) Then addedNodes.Remove(id)
        If checkedNodes.Contains(id) Then checkedNodes.Remove(id)
        For Each n As TreeNode In nde.Nodes
            RemoveAddedNodes(n)
        Next
    End Sub

    ''' <summary>
    ''' Answers at the first decisive child. It returns False as soon as a child id is missing from
    ''' IpcData, even if a later child would match, and True at the first child whose type meets the
    ''' mask.
    ''' </summary>
    Private Function ContainsValidChild(ByVal ipc As IPCSelect.IPCItem, ByVal t As IPCSelect.IPCItemType) As Boolean
        For Each child As Integer In ipc.ChildList
            If Glob.IpcData.GetNode(child) Is Nothing Then
                Return False
            End If
            If CInt(Glob.IpcData.GetNode(child).Type And t) > 0 Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Ids missing from IpcData are skipped. IPCItemSorter sets the order of the rest.
    ''' </summary>
    Private Function GetSortedNodeList(ByVal idLst() As Integer) As IPCSelect.IPCItem()
        Dim ipcLst As New List(Of IPCSelect.IPCItem)
        Dim sorter As New IPCSelect.IPCItemSorter
        Dim sorted() As IPCSelect.IPCItem = {}
        For Each id As Integer In idLst
            If Glob.IpcData.ContainsKey(id) Then
                ipcLst.Add(Glob.IpcData.GetNode(id))
            End If
        Next
        sorted = ipcLst.ToArray
        sorter.SortIPCList(sorted)
        Return sorted
    End Function

    Private Sub ipcTree_BeforeExpand(ByVal sender As Object, ByVal e As TreeViewCancelEventArgs) Handles ipcTree.BeforeExpand
        ExpandNode(e.Node)
    End Sub

    ''' <summary>
    ''' Loads children only while the dummy child is still present. CheckMarkNodes also calls this
    ''' to fill each level of a path before looking for the next one.
    ''' </summary>
    Private Sub ExpandNode(ByVal nde As TreeNode)
        If MustLoadChildNodes(nde) Then
            AddIPCNode(Convert.ToInt32(nde.Name), nde)
        End If
    End Sub

    Private Sub ipcTree_ItemDrag(ByVal sender As Object, ByVal e As ItemDragEventArgs) Handles ipcTree.ItemDrag
        Try
            Dim ddo As New DataObject
            ' The drag data, in format "ipclist", is a one-element integer array holding the
            ' dragged node's id.
            Dim lst() As Integer = {Convert.ToInt32(e.Item.Name)}
            ddo.SetData("ipclist", lst)
            DoDragDrop(ddo, DragDropEffects.All)
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try
    End Sub

    Private Sub ipcTree_AfterCheck(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles ipcTree.AfterCheck
        ' Every check change records the id, code-driven ones included. id > 0 leaves out the -99
        ' dummy.
        Dim id As Integer = Convert.ToInt32(e.Node.Name)
        If id > 0 Then
            If e.Node.Checked = True Then
                If checkedNodes.Contains(id) = False Then
                    checkedNodes.Add(id)
                End If
            Else
                If checkedNodes.Contains(id) Then checkedNodes.Remove(id)
            End If
        End If

        ' Only a change that does not come from code cascades. With smart select on, the loaded
        ' subtree follows the node. Unchecking also clears the node and every ancestor, because a
        ' checked parent would imply its children. Nested events raised here still update
        ' checkedNodes but do not cascade again.
        If doNotCheck = False Then

            doNotCheck = True
            If chkSmart.Checked = True Then
                CheckChildNodes(e.Node, e.Node.Checked)
                If e.Node.Checked = False Then UncheckParent(e.Node)
            End If
            doNotCheck = False
        End If
    End Sub

    ''' <summary>
    ''' Starts with the node itself and climbs to the top node, unchecking each one.
    ''' </summary>
    Private Sub UncheckParent(ByVal inNode As TreeNode)
        Dim child As TreeNode = inNode
        While Not child Is Nothing
            child.Checked = False
            child = child.Parent
        End While
    End Sub

    ''' <summary>
    ''' Reaches only loaded nodes. Unloaded descendants are ticked later by DoCheckNode when their
    ''' parent is expanded.
    ''' </summary>
    Private Sub CheckChildNodes(ByVal nde As TreeNode, ByVal checked As Boolean)
        nde.Checked = checked
        For Each n As TreeNode In nde.Nodes
            If n IsNot Nothing Then
                CheckChildNodes(n, checked)
            End If
        Next
    End Sub

    ''' <summary>
    ''' True if and only if a dummy "-99" child is still present, meaning the real children are not
    ''' loaded yet.
    ''' </summary>
    Private Function MustLoadChildNodes(ByRef nde As TreeNode) As Boolean
        MustLoadChildNodes = False
        For Each n As TreeNode In nde.Nodes
            If n.Name = "-99" Then
                Return True
            End If
        Next
    End Function


    ''' <summary>
    ''' Clears both lists first, so an empty or Nothing string empties the selection. The loop steps
    ''' by 2, and at each multiple of 6 above 0 it reads the six characters before it. Example: with
    ''' "100001100002", i=6 gives 100001 and i=12 gives 100002. A shorter tail is ignored: with
    ''' length 14, the last read is still at i=12. Ids missing from IpcData are skipped.
    ''' </summary>
    Private Sub SetCheckNodesFromString(ByVal idStr As String, ByVal checkChildNodes As Boolean)
        Dim checkIpcId As Long
        checkedNodes.Clear()
        nodesToExpand.Clear()
        If idStr Is Nothing Then Exit Sub
        If idStr.Trim.Length = 0 Then Exit Sub
        For i As Integer = 0 To idStr.Length Step 2
            If i Mod 6 = 0 And i > 0 Then
                checkIpcId = Convert.ToInt32(idStr.Substring(i - 6, 6))
                If Glob.IpcData.ContainsKey(checkIpcId) Then

                    If Not nodesToExpand.Contains(checkIpcId) Then nodesToExpand.Add(checkIpcId)

                    If Not checkedNodes.Contains(checkIpcId) Then
                        checkedNodes.Add(checkIpcId)
                        If checkChildNodes Then
                            AddChildNodes(checkIpcId)
                        End If
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Adds each descendant depth first. The Contains test keeps an id from being added or walked
    ''' twice.
    ''' </summary>
    Private Sub AddChildNodes(ByVal parId As Long)
        If Glob.IpcData.ContainsKey(parId) Then
            For Each nde As Integer In Glob.IpcData.GetNode(parId).ChildList.ToArray
                If Not checkedNodes.Contains(nde) Then
                    checkedNodes.Add(nde)
                    AddChildNodes(nde)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Turns the stored ids into items and ticks them in the tree (mode 2).
    ''' </summary>
    Private Sub CheckNodes()
        Dim checkedipcs As New Dictionary(Of Long, IPCSelect.IPCItem)
        For Each id As Integer In checkedNodes
            checkedipcs.Add(id, Glob.IpcData.GetNode(id))
        Next
        CheckMarkNodes(checkedipcs, 2)
    End Sub

    Private Sub DoCreateHandle()
        Try
            CreateHandle()
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' First ticks any ECLA, ICO or CPC box the item's type needs. Each newly ticked box fires its
    ''' handler, which loads matching nodes into expanded branches. The item is then highlighted
    ''' (mode 1). The IPC box is not changed here.
    ''' </summary>
    Private Sub mFormSearch_ItemSelected(ByVal itm As IPCSelect.IPCItem)
        Dim ipcLst As New Dictionary(Of Long, IPCSelect.IPCItem)
        If (itm.Type And IPCSelect.IPCItemType.ECLA) = IPCSelect.IPCItemType.ECLA And chkEcla.Checked = False Then chkEcla.Checked = True
        If (itm.Type And IPCSelect.IPCItemType.Ico) = IPCSelect.IPCItemType.Ico And chkIco.Checked = False Then chkIco.Checked = True
        If (itm.Type And IPCSelect.IPCItemType.CPC) = IPCSelect.IPCItemType.CPC And chkCpc.Checked = False Then chkCpc.Checked = True
        ipcLst.Add(itm.Id, itm)
        Try
            CheckMarkNodes(ipcLst, 1)
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub MarkNodes(ByVal srchStr As String, ByVal clr As Color)

        Dim ipcLst As New Dictionary(Of Long, IPCSelect.IPCItem)
        Dim plist() As IPCSelect.IPCItem
        Dim dbg1 As Date = Date.Now
        Dim ts As TimeSpan
        ' Looks up all items for the search term and highlights every one of them.
        plist = Glob.IpcData.GetItemsByTerm(srchStr)
        ts = Date.Now - dbg1
        For Each ipc As IPCSelect.IPCItem In plist

            ipcLst.Add(ipc.Id, ipc)
        Next
        ' The tree is hidden during marking, so it is not redrawn for each node that is expanded
        ' or coloured.
        ipcTree.Visible = False
        dbg1 = Date.Now
        CheckMarkNodes(ipcLst, 1)
        ts = Date.Now - dbg1
        ipcTree.Visible = True
    End Sub

    ''' <summary>
    ''' For each item, builds the path of ids from the item up to 100000 and walks it from the top
    ''' down, loading each level as it goes. Mode 1 paints found nodes yellow and expands the path.
    ''' Mode 2 ticks found nodes while doNotCheck is set, so their ids are recorded without
    ''' cascading. A path stops at the first node not in the tree, for example one hidden by the
    ''' type filter.
    ''' </summary>
    Private Sub CheckMarkNodes(ByVal foundNodes As Dictionary(Of Long, IPCSelect.IPCItem), ByVal act As Integer)
        Dim nodeCnt As Integer = 0
        Dim obj As TreeNode = Nothing
        doNotCheck = True
        For Each o As IPCSelect.IPCItem In foundNodes.Values
            Dim i As Long = o.Id
            Dim ptLst As New List(Of Long)
            Dim partList(-1) As Long
            ptLst.Add(i)

            ' The climb also stops when an id is missing from IpcData. In that case the path holds
            ' only what was gathered, and the top lookup fails.
            While i <> 100000
                If Glob.IpcData.GetNode(i) Is Nothing Then
                    Exit While
                End If
                i = Glob.IpcData.GetNode(i).ParId
                ptLst.Add(i)
            End While

            partList = ptLst.ToArray
            ' Example: item 100123 with parent 100045 under 100000 gives the path [100123, 100045,
            ' 100000]. idx 2 finds the 100000 node and loads its children, idx 1 finds 100045 and
            ' loads its children, and idx 0 finds the item.
            For idx As Integer = partList.Length - 1 To 0 Step -1
                ' zuerst die Parents bearbeiten
                If obj Is Nothing Then
                    obj = ipcTree.Nodes(partList(idx).ToString)
                Else
                    obj = obj.Nodes(partList(idx).ToString)
                End If
                If obj Is Nothing Then

                    Exit For
                End If

                ' Ancestors on the path are marked as well if they are among the found items.
                If foundNodes.ContainsKey(partList(idx)) Then
                    If act = 1 Then
                        obj.BackColor = Color.Yellow
                    ElseIf act = 2 Then
                        obj.Checked = True
                        nodeCnt += 1
                    End If
                End If
                ' The item itself (idx 0) is not expanded. Only its ancestors are loaded, and with
                ' mode 1 also opened.
                If idx <> 0 Then
                    ExpandNode(obj)
                    If act = 1 Then
                        obj.Expand()
                    End If
                End If

            Next
            ' Ids that came from the id string get their ancestors opened, since mode 2 loads the
            ' path without expanding it.
            If addedNodes.ContainsKey(o.Id) AndAlso nodesToExpand.Contains(o.Id) Then
                ExpandAllParents(addedNodes(o.Id))
            End If
            ' Selects the last node reached on the path. If the top lookup failed, this is
            ' Nothing.
            ipcTree.SelectedNode = obj
            obj = Nothing
        Next
        doNotCheck = False
    End Sub

    ''' <summary>
    ''' Opens each ancestor up to the top; the node itself stays as it is.
    ''' </summary>
    Private Sub ExpandAllParents(ByVal inNode As TreeNode)
        Dim parent As TreeNode = inNode.Parent
        While Not parent Is Nothing
            parent.Expand()
            parent = parent.Parent
        End While
    End Sub

    ''' <summary>
    ''' Drops the whole selection and rebuilds the tree through a worker thread.
    ''' </summary>
    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click
        inIdStr = ""
        checkedNodes.Clear()
        ShowTree(True)
    End Sub

    ''' <summary>
    ''' Refuses an empty selection. Otherwise it sends the ids in the order they were checked, with
    ''' the type and smart flags. The form stays open.
    ''' </summary>
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        If checkedNodes.Count < 1 Then
            Dim inf As New DialogBox
            inf.ShowError(GetLng(1065))
            Exit Sub
        End If
        Dim ipcLst(checkedNodes.Count - 1) As Long
        For i As Integer = 0 To checkedNodes.Count - 1
            ipcLst(i) = checkedNodes(i)
        Next

        RaiseEvent addToSearch(ipcLst, chkEcla.Checked, chkCpc.Checked, chkIco.Checked, chkIpc.Checked, chkSmart.Checked)
    End Sub

    ''' <summary>
    ''' Removes ids whose type no longer meets the ticked-type mask. It walks backwards so RemoveAt
    ''' does not skip entries.
    ''' </summary>
    Private Sub SetNodeSelection()
        Dim checkTyp As IPCSelect.IPCItemType = GetCheckedTypes()
        Dim checkId As Integer = 0

        Try
            For i As Integer = checkedNodes.Count - 1 To 0 Step -1
                checkId = checkedNodes.Item(i)
                If (Not (Glob.IpcData.GetNode(checkedNodes.Item(i)).Type And checkTyp) > 0) Then checkedNodes.RemoveAt(i)
            Next
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Leaves only the top-most checked ids: an id is removed if any ancestor is checked. The climb
    ''' ends once the parent id is 10 or less. Example: if 100045 and its child 100123 are both
    ''' checked, 100123 is removed.
    ''' </summary>
    Private Sub SetSmartSelect()
        Dim checkTyp As IPCSelect.IPCItemType = GetCheckedTypes()
        Dim nodeId As Integer = 0
        Dim parId As Integer = 0
        Dim removeThis As Boolean = False
        For i As Integer = checkedNodes.Count - 1 To 0 Step -1
            nodeId = checkedNodes.Item(i)
            parId = Glob.IpcData.GetNode(nodeId).ParId
            removeThis = False
            While parId > 10
                If checkedNodes.Contains(parId) Then
                    removeThis = True
                    Exit While
                Else
                    parId = Glob.IpcData.GetNode(parId).ParId
                End If
            End While
            If removeThis Then checkedNodes.Remove(nodeId)
        Next
    End Sub

    ''' <summary>
    ''' Closing is cancelled and the form is only hidden, so its tree and checks remain for the next
    ''' show.
    ''' </summary>
    Private Sub FormSelectIPC_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        e.Cancel = True
        Me.Visible = False
    End Sub

    Private Sub Stat(ByVal msg As String)
        Me.lblStat.Text = msg
        Me.lblStat.Refresh()
    End Sub
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        isOK = False
        Me.Visible = False
    End Sub

    ''' <summary>
    ''' A user change to a type box refreshes the expanded branches. This handler needs the tree to
    ''' already have a top node.
    ''' </summary>
    Private Sub chkIco_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkIco.CheckedChanged
        If doNotCheck = False Then
            ShowMissingNodes(ipcTree.Nodes(0))
        End If
    End Sub

    Private Sub chkIpc_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkIpc.CheckedChanged
        If doNotCheck = False Then
            ShowMissingNodes(ipcTree.Nodes(0))
        End If
    End Sub

    Private Sub chkEcla_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkEcla.CheckedChanged
        If doNotCheck = False Then
            ShowMissingNodes(ipcTree.Nodes(0))
        End If
    End Sub

    Private Sub chkCpc_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCpc.CheckedChanged
        If doNotCheck = False Then
            ShowMissingNodes(ipcTree.Nodes(0))
        End If
    End Sub

    ''' <summary>
    ''' Only expanded branches are refreshed. Re-running AddIPCNode for the parent prunes children
    ''' that no longer match and adds new matches. Further calls in the loop find those nodes
    ''' already present, and the refresh then goes down into each child that is still there.
    ''' </summary>
    Private Sub ShowMissingNodes(ByVal parNode As TreeNode)
        If parNode.IsExpanded = True Then
            Dim parId As Integer = Convert.ToInt32(parNode.Name)
            Dim cIpc As IPCSelect.IPCItem = Glob.IpcData.GetNode(parId)
            For Each id As Integer In cIpc.ChildList

                AddIPCNode(parId, parNode)

                If parNode.Nodes.ContainsKey(id.ToString) Then
                    ShowMissingNodes(parNode.Nodes.Item(id.ToString))
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Header clicks (row -1) and rows whose column 1 is "0" are ignored. The row key is taken as
    ''' the item id and highlighted in the tree.
    ''' </summary>
    Private Sub lstTopIpc_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles lstTopIpc.CellDoubleClick
        Dim itf As New IPCSelect.Itf
        Dim ipcItm As IPCSelect.IPCItem

        If e.RowIndex = -1 Then Exit Sub
        If lstTopIpc.RowsOrg(e.RowIndex).Cells(1).Value = "0" Then Exit Sub
        ipcItm = itf.GetItemById(lstTopIpc.Rows.ItemByIndex(e.RowIndex).Key)
        mFormSearch_ItemSelected(ipcItm)
    End Sub

    ''' <summary>
    ''' While the columns are narrower than the form minus 20 pixels, column 2 fills the spare width
    ''' during the resize.
    ''' </summary>
    Private Sub FormTopIPC_ResizeBegin(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.ResizeBegin
        Dim colWidthSum As Integer = 0
        For Each col As DataGridViewColumn In lstTopIpc.Columns
            colWidthSum += col.Width
        Next
        If colWidthSum < (Me.Width - 20) And lstTopIpc.ColumnCount > 1 Then
            lstTopIpc.Columns(2).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        End If
    End Sub

    ''' <summary>
    ''' Turns fill off again, so column 2 keeps the width it had when resizing ended.
    ''' </summary>
    Private Sub FormTopIPC_ResizeEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.ResizeEnd
        If lstTopIpc.ColumnCount > 1 Then
            lstTopIpc.Columns(2).AutoSizeMode = DataGridViewAutoSizeColumnMode.None
        End If
    End Sub

    Private Sub FormTopIPC_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Dim colWidthSum As Integer = 0

        If lstTopIpc.Columns.Count > 0 Then
            For Each col As DataGridViewColumn In lstTopIpc.Columns
                colWidthSum += col.Width
            Next
            If colWidthSum < (Me.Width - 20) And lstTopIpc.ColumnCount > 1 Then
                lstTopIpc.Columns(2).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            End If
        End If
    End Sub

    ''' <summary>
    ''' Handles both the help button and the F1 help request.
    ''' </summary>
    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click, Me.HelpRequested
        Try
            HelpLink.OpenHelp("G_Lnk_Help_TopIpcCpc_")
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub chkUseLvl_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkUseLvl.CheckedChanged
        If chkUseLvl.Checked = True Then
            Me.cmbIpcLvl.Enabled = True
        ElseIf chkUseLvl.Checked = False Then
            Me.cmbIpcLvl.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Turns the two lists into a range (-1 for all) and a level (0 when levels are off). The event
    ''' handlers do the loading. Which event is raised depends on SetParams.
    ''' </summary>
    Private Sub cmdChange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdChange.Click
        Dim lvl As Int16 : Dim range As Long = 0

        If cmbTop.SelectedIndex = 0 Then
            range = 100
        ElseIf cmbTop.SelectedIndex = 1 Then
            range = 500
        ElseIf cmbTop.SelectedIndex = 2 Then
            range = 1000
        ElseIf cmbTop.SelectedIndex = 3 Then
            range = 5000
        ElseIf cmbTop.SelectedIndex = 4 Then
            range = -1
        End If

        If cmbIpcLvl.Enabled Then
            If cmbIpcLvl.SelectedIndex = 0 Then
                lvl = 1
            ElseIf cmbIpcLvl.SelectedIndex = 1 Then
                lvl = 2
            ElseIf cmbIpcLvl.SelectedIndex = 2 Then
                lvl = 3
            ElseIf cmbIpcLvl.SelectedIndex = 3 Then
                lvl = 4
            ElseIf cmbIpcLvl.SelectedIndex = 4 Then
                lvl = 5
            ElseIf cmbIpcLvl.SelectedIndex = 5 Then
                lvl = 6
            End If
        Else
            lvl = 0
        End If


        If mIsMemLst = False Then
            RaiseEvent ipcLvlChanged(lvl, mSvrTabId, range)
        Else
            RaiseEvent ipcLvlChangedMemLst(lvl, mMemLst, mSvrTabId, range)
        End If

    End Sub

    ''' <summary>
    ''' Copies grid columns 1 to 4 of each row into export records. The total count is read from the
    ''' tooltip text of column 4, not from its value.
    ''' </summary>
    Private Sub btnExcelExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExcelExport.Click
        Dim rowContent As New List(Of IxsaLix.Types.Analyse.ClassificationExport)
        Dim res As New InExport.Analyse.ClassificationExport
        Dim ret As String = ""
        Dim toAdd As IxsaLix.Types.Analyse.ClassificationExport
        For Each row As IxsaLix.Controls.SipViewRow In lstTopIpc.Rows
            toAdd = New IxsaLix.Types.Analyse.ClassificationExport
            toAdd.Cls = row.Cells(1).Value
            toAdd.Dsc = row.Cells(2).Value
            toAdd.Cnt = row.Cells(3).Value
            toAdd.TotalCnt = row.Cells(4).ToolTipText 'Buggy wegen springender Spaltenanordnung
            rowContent.Add(toAdd)
        Next
        res.Start(rowContent, ret, _isIpc)
    End Sub

    ''' <summary>
    ''' The grid's selected keys are sent as item ids, together with the current type and smart
    ''' flags.
    ''' </summary>
    Private Sub cmdLstAddToSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLstAddToSearch.Click
        If lstTopIpc.SelectedRows.Count > 0 Then
            Dim idCol As New List(Of Long)
            For Each rowIdx As Long In Me.lstTopIpc.SelectedKeys
                idCol.Add(rowIdx)
            Next
            RaiseEvent addToSearch(idCol.ToArray, chkEcla.Checked, chkCpc.Checked, chkIco.Checked, chkIpc.Checked, chkSmart.Checked)
        End If
    End Sub

    ''' <summary>
    ''' Works only with exactly one selected row, and skips rows whose column 1 is "0". The row key
    ''' is highlighted the same way as a double click.
    ''' </summary>
    Private Sub cmdShowInTree_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdShowInTree.Click
        Dim itf As New IPCSelect.Itf
        Dim ipcItm As IPCSelect.IPCItem
        If Me.lstTopIpc.SelectedRows.Count <> 1 Then Exit Sub
        If Me.lstTopIpc.SelectedRows(0).Cells(1).Value = "0" Then Exit Sub
        ipcItm = itf.GetItemById(lstTopIpc.SelectedKeys(0))
        mFormSearch_ItemSelected(ipcItm)
    End Sub
End Class
