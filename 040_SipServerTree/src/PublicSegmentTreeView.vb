' Shows a server's public segment hierarchy as a tree and keeps it in step with a
' PublicSegmentList. The list's ListChanged, DefaultSegmentChanged and SegmentSelectionChanged
' events drive rebuilds, inserts, deletes, moves and recolouring of nodes, while user actions such
' as label edits, segment drags, paste and member drops are sent back to the list or the server.
' List events and worker threads can arrive off the UI thread, so tree changes go through method
' pairs named X and INVOKE_X that marshal with Invoke or BeginInvoke; where X checks
' IsHandleCreated, the change is skipped while no window handle exists. InitSegmentList must be
' called before ShowTree, RefreshTree or any handler that reads meSegmentList. Selection and check
' requests made while the list is still loading are parked in fields and applied once the full
' list arrives.
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Imports IxsaLix.Forms
Imports IxsaLix.Handlers
Imports IxsaLix.Controls
Imports IxsaLix.Threading
Imports SipServerComm
Imports LngSelect

''' <summary>
''' The For Each loops over Nodes and node children type their loop variable as PublicSegmentNode,
''' so a node of any other TreeNode type in the tree would fail the cast at run time.
''' </summary>
Public Class PublicSegmentTreeView
    Inherits SipTreeView


    ''' <summary>
    ''' Raised on a newly started thread, not on the UI thread, so handlers must marshal before
    ''' touching controls. It fires on qualifying clicks and from SelectNode.
    ''' </summary>
    Public Event NodeSelect(ByVal nde As PublicSegmentNode, _
                            ByVal mButton As MouseButtons, _
                            ByVal ctrlPressed As Boolean)

    ''' <summary>
    ''' Raised on the assignment worker thread only after AssignMemIds has returned, whether or not
    ''' the server call succeeded.
    ''' </summary>
    Public Event AfterNodeDragDrop(ByVal nde As PublicSegmentNode, ByVal mIds() As Long)
    ''' <summary>
    ''' Raised synchronously from NodeDragDrop with isAssign True. retSuccess arrives as True, so it
    ''' only changes if a handler sets it.
    ''' </summary>
    Public Event BeforeNodeDragDrop(ByVal nde As PublicSegmentNode, _
                              ByVal mIds() As Long, _
                              ByVal isAssign As Boolean, _
                              ByRef retSuccess As Boolean)

    ''' <summary>
    ''' Source of all segment data. Its events are wired by WithEvents, so assigning a new list in
    ''' InitSegmentList rewires the handlers to that list.
    ''' </summary>
    Private WithEvents meSegmentList As PublicSegmentList = Nothing
    ''' <summary>
    ''' The node last chosen by a qualifying click or by SelectNode. The public AssignMemIds and
    ''' DeAssignFamIds overloads act on it, and SelectedId reads it.
    ''' </summary>
    Private meActSelNode As PublicSegmentNode = Nothing
    ''' <summary>
    ''' Assignment mode: changes click handling, mouse-move highlighting, icon choice and hides
    ''' local top nodes in AddTopNode.
    ''' </summary>
    Private meIsAssign As Boolean = False
    Private meIsSelection As Boolean = False
    ''' <summary>
    ''' Id remembered by CopySgt for a later PasteSgt; 0 means nothing has been copied yet.
    ''' </summary>
    Private meSgtIdToCopy As Long = 0

    Private meRefreshThread As System.Threading.Thread = Nothing
    Private meOwningForm As SipSimpleForm = Nothing
    Private meContentMenu As New TreeContextMenu

    ''' <summary>
    ''' Id of the node currently showing a drag icon or forced highlight, 0 when none. Drag handlers
    ''' compare against it so the icon is only redrawn when the pointer reaches a different node,
    ''' and must reset it to 0 after clearing.
    ''' </summary>
    Private actDragOverSgtId As Long = 0
    ''' <summary>
    ''' Selection requested by SelectNode while the list was loading; the ListChanged "all" handler
    ''' replays it, and SelectNode resets it to 0 once a loaded list is available.
    ''' </summary>
    Private selSgtAfterLoad As Long = 0
    ''' <summary>
    ''' Ids to check once the list is loaded, set by SetNodesToCheck while loading or before a list
    ''' is assigned. ShowTree and the ListChanged "all" handler apply them.
    ''' </summary>
    Private chkSgtAfterLoad As Long() = {}
    ''' <summary>
    ''' Whether applying chkSgtAfterLoad unchecks nodes outside it. ShowTree honours this flag, but
    ''' the ListChanged "all" path always clears via the one-argument SetTreeCheck.
    ''' </summary>
    Private clearChkAfterLoad As Boolean = True

    Public Sub New()
        ' With OwnerDrawAll the DrawNode event fires for every node; ME_DrawNode decides between
        ' default and custom drawing.
        Me.DrawMode = TreeViewDrawMode.OwnerDrawAll
        Me.Font = New Font("Verdana", 9)
    End Sub

#Region " THREAD EVENT "
    ''' <summary>
    ''' Thread.Start accepts a single object, so the arguments are packed into an array and unpacked
    ''' by position in the THREAD_ method. The event therefore reaches handlers on a fresh
    ''' background thread and this call returns at once.
    ''' </summary>
    Private Sub RaiseAfterNodeDragDrop(ByVal nde As PublicSegmentNode, ByVal mids() As Long)
        Dim th As New Threading.Thread(AddressOf THREAD_RaiseAfterNodeDragDrop)
        th.Name = "RaiseAfterNodeDragDrop"
        th.Start(New Object() {nde, mids})
    End Sub
    ''' <summary>
    ''' Same packing scheme as RaiseAfterNodeDragDrop: index 0 is the node, 1 the mouse button, 2
    ''' the Ctrl state. Click handling never waits for NodeSelect handlers.
    ''' </summary>
    Private Sub RaiseNodeSelectEvent(ByVal nde As PublicSegmentNode, _
                                     ByVal mButton As MouseButtons, _
                                     ByVal ctrlPressed As Boolean)
        Dim th As New Threading.Thread(AddressOf THREAD_RaiseNodeSelectEvent)
        th.Name = "RaiseNodeSelectEvent"
        th.Start(New Object() {nde, mButton, ctrlPressed})
    End Sub

    Private Sub THREAD_RaiseAfterNodeDragDrop(ByVal par() As Object)
        RaiseEvent AfterNodeDragDrop(par(0), par(1))
    End Sub
    Private Sub THREAD_RaiseNodeSelectEvent(ByVal par() As Object)
        RaiseEvent NodeSelect(par(0), par(1), par(2))
    End Sub
#End Region

#Region " INIT SEGMENTS "
    ''' <summary>
    ''' Only stores the list and mode; nothing is drawn until ShowTree or RefreshTree. PasteSgt
    ''' calls this again with isAssign False before reloading.
    ''' </summary>
    Public Sub InitSegmentList(ByVal inSegmentList As PublicSegmentList, _
                               ByVal isAssign As Boolean)
        meSegmentList = inSegmentList
        meIsAssign = isAssign

    End Sub
    ''' <summary>
    ''' Chooses by load state: a loaded list is drawn straight away together with any parked checks;
    ''' an unloaded list starts a background refresh; a list still loading gets the "Initialize ..."
    ''' placeholder and the later ListChanged "all" event fills the tree.
    ''' </summary>
    Public Sub ShowTree()
        If meSegmentList.Status = PublicSegmentList.LoadStatus.listLoaded Then
            AddTopNode()
            Me.SetTreeCheck(chkSgtAfterLoad, clearChkAfterLoad)
        ElseIf meSegmentList.Status = PublicSegmentList.LoadStatus.nothingLoaded Then
            RefreshTree()
        ElseIf meSegmentList.Status = PublicSegmentList.LoadStatus.loadingList Then
            AddInitNode()
        End If
    End Sub

#End Region

#Region " SEGMENT TREE "
    ''' <summary>
    ''' The state check and thread start happen between LockThread and ReleaseThread on
    ''' Glob.RefreshMutex, so concurrent callers are serialised here. A refresh is skipped while the
    ''' list reports loadingList or while a previous refresh thread is still alive.
    ''' </summary>
    Public Sub RefreshTree()
        LockThread(Glob.RefreshMutex)
        If meSegmentList.Status <> PublicSegmentList.LoadStatus.loadingList AndAlso _
            (meRefreshThread Is Nothing OrElse Not meRefreshThread.IsAlive) Then
            ' The placeholder node is shown first; the real nodes replace it when the refreshed
            ' list raises ListChanged with action "all".
            AddInitNode()
            StartRefreshNodes()
        End If
        ReleaseThread(Glob.RefreshMutex)
    End Sub

    ''' <summary>
    ''' Returns 0 when no node has been chosen yet, so 0 stands for "no selection".
    ''' </summary>
    Public ReadOnly Property SelectedId() As Long
        Get
            If Not meActSelNode Is Nothing Then
                Return meActSelNode.SegmentId
            End If
            Return 0
        End Get
    End Property

#Region " SEGMENT INIT SUCCESSFULL; SET TREE AND REFRESH ASYNCRONOUS "
    ''' <summary>
    ''' Only the icons of the two nodes involved are recomputed; an id not present in the tree
    ''' yields Nothing from GetNode and is skipped.
    ''' </summary>
    Private Sub meSegmentList_DefaultSegmentChanged(ByVal oldSgt As Integer, ByVal newSgt As Integer) Handles meSegmentList.DefaultSegmentChanged
        Dim oldNde As PublicSegmentNode = GetNode(oldSgt)
        Dim newNde As PublicSegmentNode = GetNode(newSgt)

        If Not oldNde Is Nothing Then oldNde.UpdateIconIndexes(meIsAssign)
        If Not newNde Is Nothing Then newNde.UpdateIconIndexes(meIsAssign)
    End Sub
    ''' <summary>
    ''' Dispatches list changes to the matching tree operation. For sgtMove the ids array holds the
    ''' moved segment at index 0 and its new parent at index 1. The "all" case rebuilds everything
    ''' and then replays the parked selection and checks.
    ''' </summary>
    Private Sub SvrSgtLst_ListChanged(ByVal ids() As Long, _
                                      ByVal action As PublicSegmentList.ListChangeType) Handles meSegmentList.ListChanged

        If action = PublicSegmentList.ListChangeType.all Then
            AddTopNode()
            ' A parked id of 0 is ignored by SelectNode, so this is harmless when nothing was
            ' requested during loading.
            Me.SelectNode(selSgtAfterLoad)

            Me.SetTreeCheck(chkSgtAfterLoad)
        ElseIf action = PublicSegmentList.ListChangeType.single Or _
            action = PublicSegmentList.ListChangeType.multiple Then
            For Each id As Long In ids
                UpdateTreeNode(id)
            Next

        ElseIf action = PublicSegmentList.ListChangeType.sgtAdd Then
            For Each id As Long In ids
                ' Each added id is looked up in the list and wrapped in a new node before being
                ' attached beneath its parent.
                AddChildNode(PublicSegmentNode.FromSipServerSegment( _
                             meSegmentList(id), Me, meIsAssign))
            Next

        ElseIf action = PublicSegmentList.ListChangeType.sgtDel Then
            For Each id As Long In ids
                DeleteNode(id)
            Next

        ElseIf action = PublicSegmentList.ListChangeType.sgtMove Then
            MoveNode(GetNode(ids(0)), GetNode(ids(1)))
        End If

    End Sub


#Region " DELETE NODES "
    ''' <summary>
    ''' Invoke blocks the calling thread until the UI thread has removed the node, so the tree is
    ''' current when this returns.
    ''' </summary>
    Private Sub DeleteNode(ByVal sgtId As Long)
        If Me.IsHandleCreated Then
            Me.Invoke(New OneParameterHandler(AddressOf INVOKE_DeleteNode), sgtId)
        End If

    End Sub
    Private Sub INVOKE_DeleteNode(ByVal sgtId As Long)
        Dim myNde As PublicSegmentNode
        ' Every top-level node is searched, even after a match, because DeleteChildNode's result
        ' is not used here.
        If Me.Nodes.Count > 0 Then
            For Each myNde In Me.Nodes
                DeleteChildNode(myNde, sgtId)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Depth-first search below parNde. A direct child with the id is removed from parNde after the
    ''' loop ends, since removing while enumerating would break the For Each; a match deeper down is
    ''' removed by the recursive call, which then returns True straight up the chain. Example:
    ''' deleting 9 under 4 under the top node removes 9 from node 4's children and returns True to
    ''' both levels.
    ''' </summary>
    Private Function DeleteChildNode(ByVal parNde As PublicSegmentNode, _
                                     ByVal sgtId As Long) As Boolean
        Dim hasFound As Boolean = False
        Dim delNode As PublicSegmentNode = Nothing
        For Each childNde As PublicSegmentNode In parNde.Nodes
            If childNde.SegmentId = sgtId Then
                delNode = childNde
                hasFound = True
                Exit For
            End If

            hasFound = DeleteChildNode(childNde, sgtId)
            If hasFound Then Return hasFound
        Next

        If hasFound Then
            parNde.Nodes.Remove(delNode)
        End If

        Return hasFound
    End Function
#End Region

#Region " ADD NODES "
    ''' <summary>
    ''' Uses blocking Invoke, like the other structural changes, so successive sgtAdd ids are
    ''' attached in order.
    ''' </summary>
    Private Sub AddChildNode(ByVal nde As PublicSegmentNode)
        If Me.IsHandleCreated Then
            Me.Invoke(New OneParameterHandler(AddressOf INVOKE_AddChildNode), nde)
        End If
    End Sub
    ''' <summary>
    ''' Stops at the first top-level subtree that accepts the node; if no node has the new segment's
    ''' parent id, the node is silently not added.
    ''' </summary>
    Private Sub INVOKE_AddChildNode(ByVal nde As PublicSegmentNode)
        Dim myNde As PublicSegmentNode
        If Me.Nodes.Count > 0 Then
            For Each myNde In Me.Nodes
                If AddChildToNode(myNde, nde) Then Exit For
            Next
        End If
    End Sub
    ''' <summary>
    ''' Depth-first search for the node whose SegmentId equals nde.ParentId. Example: a new segment
    ''' 12 with ParentId 4 is appended under node 4, and the -99 placeholder left by AddNewNode
    ''' under node 4 is removed first, so the edited placeholder is replaced by the real server
    ''' node.
    ''' </summary>
    Private Function AddChildToNode(ByVal parNde As PublicSegmentNode, _
                                    ByVal nde As PublicSegmentNode) As Boolean
        Dim retValue As Boolean = False
        Dim delNde As PublicSegmentNode = Nothing
        If parNde.SegmentId = nde.ParentId Then
            If FindNode(parNde.Nodes, -99, delNde) Then parNde.Nodes.Remove(delNde)
            parNde.Nodes.Add(nde)
            retValue = True
        End If
        If Not retValue Then
            For Each myChildNde As PublicSegmentNode In parNde.Nodes
                retValue = AddChildToNode(myChildNde, nde)
                If retValue Then Exit For
            Next
        End If
        Return retValue
    End Function

#End Region

#Region " MOVE NODES "
    ''' <summary>
    ''' Called from the sgtMove branch with nodes found by GetNode; both are looked up before
    ''' marshalling to the UI thread.
    ''' </summary>
    Private Sub MoveNode(ByVal nde As PublicSegmentNode, ByVal newParNode As PublicSegmentNode)
        If Me.IsHandleCreated Then
            Me.Invoke(New TwoParameterHandler(AddressOf INVOKE_MoveNode), nde, newParNode)
        End If
    End Sub
    ''' <summary>
    ''' The node object itself is reparented, so its children and state travel with it. UpdateNode
    ''' with a count change of 0 asks the list to refresh the segment and clears any progress
    ''' indicator.
    ''' </summary>
    Private Sub INVOKE_MoveNode(ByVal nde As PublicSegmentNode, ByVal newParNode As PublicSegmentNode)
        Dim parNode As PublicSegmentNode = nde.Parent
        parNode.Nodes.Remove(nde)
        newParNode.Nodes.Add(nde)
        UpdateNode(nde, 0)
    End Sub
#End Region

#End Region

#End Region

#Region " SET NODES SELECTION "
    ''' <summary>
    ''' The list reports the full set of selected ids; every top-level subtree is recoloured, with
    ''' the top node itself skipped inside INVOKE_SetSegmentSelection.
    ''' </summary>
    Private Sub SegmentSelectionChanged(ByVal newSgtIds() As Long, _
                                        ByVal clearSelection As Boolean) Handles meSegmentList.SegmentSelectionChanged
        If Me.Nodes.Count > 0 Then
            For Each myNde As PublicSegmentNode In Me.Nodes
                SetSegmentSelection(myNde, newSgtIds, clearSelection, False)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Shared by list selection changes (isCheck False, colours nodes) and check requests (isCheck
    ''' True, sets checkboxes). Marshals only when needed, so it can be called from either thread.
    ''' Exceptions raised while applying are caught here and not passed to the caller.
    ''' </summary>
    Private Sub SetSegmentSelection(ByVal parNode As TreeNode, _
                                    ByVal newSgtIds() As Long, _
                                    ByVal clearSelection As Boolean, _
                                    ByVal isCheck As Boolean)
        Try
            If Not Me.IsHandleCreated Then Exit Sub
            If Me.InvokeRequired Then
                Me.Invoke(New FourParameterHandler(AddressOf INVOKE_SetSegmentSelection), parNode, newSgtIds, clearSelection, isCheck)
            Else
                INVOKE_SetSegmentSelection(parNode, newSgtIds, clearSelection, isCheck)
            End If
        Catch ex As Exception

        End Try
   End Sub
    ''' <summary>
    ''' Recurses through the whole subtree. Example with newSgtIds {5} and clearSelection True: when
    ''' colouring, node 5 turns blue and every other node black, or gray in assignment mode if its
    ''' permission is below Assign; when checking, node 5 is checked and scrolled into view, others
    ''' are unchecked, and colours end up black while IsSelection is on. With clearSelection False,
    ''' unmatched nodes keep their check state but are still coloured black.
    ''' </summary>
    Private Sub INVOKE_SetSegmentSelection(ByVal parNode As PublicSegmentNode, _
                                           ByVal newSgtIds() As Long, _
                                           ByVal clearSelection As Boolean, _
                                           ByVal isCheck As Boolean)
        If TypeOf parNode Is PublicSegmentNode Then
            Dim pb As PublicSegmentNode = parNode

            Dim hasFound As Boolean = False
            Dim customColor As Color

            ' The first top-level node is never coloured or checked, but its children are still
            ' visited below.
            If Not parNode Is Me.Nodes(0) Then
                For Each segId As Long In newSgtIds
                    If pb.SegmentId = segId Then
                        hasFound = True
                        Exit For
                    End If
                Next
                customColor = Color.Black
                If hasFound Then
                    If isCheck Then
                        parNode.Checked = True
                        parNode.EnsureVisible()
                    Else
                        customColor = Color.Blue
                    End If
                ElseIf clearSelection Then
                    If isCheck Then
                        parNode.Checked = False
                    Else
                        customColor = Color.Black
                    End If

                    If parNode.Pms < SegmentPermission.Assign And meIsAssign Then customColor = Color.Gray
                End If
                If isCheck And Me.IsSelection Then customColor = Color.Black
                parNode.SetSegmentColor(customColor)
            End If

            If parNode.Nodes.Count > 0 Then
                For Each myChildNde As PublicSegmentNode In parNode.Nodes
                    INVOKE_SetSegmentSelection(myChildNde, newSgtIds, clearSelection, isCheck)
                Next
            End If
        End If
        ' Repaints after every recursive level so the owner-drawn colours become visible.
        Me.Invalidate()


    End Sub
#End Region

#Region " REFRESH NODES "
    ''' <summary>
    ''' SetThread is given meRefreshThread by reference; the thread stored there is the one
    ''' RefreshTree later tests with IsAlive. The list's Refresh runs on that thread and reports
    ''' back through ListChanged.
    ''' </summary>
    Private Sub StartRefreshNodes()
        SetThread(meRefreshThread, AddressOf meSegmentList.Refresh)
        meRefreshThread.Name = "RefreshSgtNodes"
        meRefreshThread.Start()
    End Sub


#End Region

#Region " ADD MEMBERS "
    ''' <summary>
    ''' Only the "memIdList" format is handled; its payload is an array of Long member ids. The
    ''' assignment itself runs on a separate thread so the drop does not block the UI while the
    ''' server is contacted.
    ''' </summary>
    Private Sub NodeDragDrop(ByVal node As PublicSegmentNode, _
                             ByVal data As DataObject)
        If data.GetDataPresent("memIdList") Then
            Dim selMIds() As Long = data.GetData("memIdList")
            Dim retSuccess As Boolean = True
            If Not selMIds Is Nothing Then
                ' Handlers run synchronously on this thread before the assignment thread starts.
                ' A handler that sets retSuccess to False cancels the drop.
                RaiseEvent BeforeNodeDragDrop(node, selMIds, True, retSuccess)

                If retSuccess Then
                    Dim dragThread As New System.Threading.Thread(AddressOf THREAD_AssignMemIds)
                    dragThread.Name = "AssignMemIds"
                    dragThread.Start(New Object() {node, selMIds, True})
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Array layout from NodeDragDrop: node, member ids, isAssign.
    ''' </summary>
    Private Sub THREAD_AssignMemIds(ByVal par() As Object)
        AssignMemIds(par(0), par(1), par(2))
        ' AfterNodeDragDrop is raised only once the server call has finished.
        RaiseAfterNodeDragDrop(par(0), par(1))
    End Sub
    ''' <summary>
    ''' Runs on the UI thread through BeginInvoke so the error dialog has the control's thread as
    ''' owner context while the worker thread carries on.
    ''' </summary>
    Private Sub INVOKE_ShowAssignError(ByVal errMsg As String)
        Dim errDialog As New DialogBox
        errDialog.ShowError(errMsg)
    End Sub

    ''' <summary>
    ''' Acts on meActSelNode; nothing happens if no node has been chosen yet.
    ''' </summary>
    Public Sub AssignMemIds(ByVal ids() As Long)
        AssignMemIds(meActSelNode, ids, True)
    End Sub
    Public Sub DeAssignFamIds(ByVal ids() As Long)
        AssignMemIds(meActSelNode, ids, False)
    End Sub
    ''' <summary>
    ''' Does nothing for a missing node or one whose permission is below Assign. Local nodes count
    ''' as success without contacting the server and keep their count. On success the displayed
    ''' count changes by the number of ids: 3 ids assigned to a node showing 10 gives 13, deassigned
    ''' gives 7. On failure the progress indicator is cleared and the server's message is shown.
    ''' </summary>
    Public Sub AssignMemIds(ByVal node As PublicSegmentNode, _
                            ByVal ids() As Long, _
                            ByVal isAssign As Boolean)
        If node Is Nothing OrElse node.Pms < SegmentPermission.Assign Then Exit Sub
        If ids.Length > 0 And Not node Is Nothing Then

            Dim isSuccess As Boolean = False
            Dim addCount As Long = 0
            ' The progress indicator is set through BeginInvoke, so this may run on a worker
            ' thread such as the one started from NodeDragDrop.
            SetNodeProgress(node, True)

            Dim errMsg As String = ""
            If node.IsLocal Then
                isSuccess = True
            Else
                If isAssign Then
                    isSuccess = meSegmentList.AssignMemIds(node.SegmentId, ids, errMsg)
                    addCount = ids.Length
                Else
                    isSuccess = meSegmentList.DeAssignMemIds(node.SegmentId, ids, errMsg)
                    addCount = -ids.Length
                End If
            End If

            If isSuccess Then
                UpdateNode(node, addCount)
            Else
                SetNodeProgress(node, False)
                Me.BeginInvoke(New OneParameterHandler(AddressOf INVOKE_ShowAssignError), errMsg)
            End If
        End If
    End Sub
#End Region

#Region " UPDATE NODE "
    ''' <summary>
    ''' Ids unknown to the segment list, such as local nodes, are ignored.
    ''' </summary>
    Public Sub UpdateNode(ByVal sgtId As Long)
        If meSegmentList.ContainsKey(sgtId) Then
            'segment exists (ignore local)
            UpdateNode(GetNode(sgtId), 0)
        End If

    End Sub

#End Region

#Region " CHECK SEGMENTS "
    ''' <summary>
    ''' Collects checked nodes depth-first in tree order; local top-level nodes and everything
    ''' beneath them are skipped.
    ''' </summary>
    Public Function GetCheckedSegments() As PublicSegmentNode()
        Dim checkedSgtLst As New List(Of PublicSegmentNode)()
        For Each nde As PublicSegmentNode In Me.Nodes
            If Not nde.IsLocal Then AddCheckedSegment(nde, checkedSgtLst)
        Next
        Return checkedSgtLst.ToArray()
    End Function
    Private Sub AddCheckedSegment(ByVal parNode As PublicSegmentNode, _
                                  ByRef sgtLst As List(Of PublicSegmentNode))
        If parNode.Checked Then sgtLst.Add(parNode)
        For Each nde As PublicSegmentNode In parNode.Nodes
            AddCheckedSegment(nde, sgtLst)
        Next
    End Sub

    ''' <summary>
    ''' Convenience overload that always unchecks nodes not in ids.
    ''' </summary>
    Private Sub SetTreeCheck(ByVal ids() As Long)
        Me.SetTreeCheck(ids, True)
    End Sub
    ''' <summary>
    ''' Local top-level subtrees are left untouched; the others go through SetSegmentSelection in
    ''' check mode.
    ''' </summary>
    Private Sub SetTreeCheck(ByVal ids() As Long, ByVal clearCheck As Boolean)
        If Me.Nodes.Count > 0 Then
            For Each myNde As PublicSegmentNode In Me.Nodes
                If Not myNde.IsLocal Then _
                SetSegmentSelection(myNde, ids, clearCheck, True)
            Next
        End If
    End Sub
#End Region

    ''' <summary>
    ''' When True, nodes are drawn with default drawing and checked nodes stay black; AddTopNode
    ''' also hides local top nodes.
    ''' </summary>
    Public Property IsSelection() As Boolean
        Get
            Return meIsSelection
        End Get
        Set(ByVal value As Boolean)
            meIsSelection = value
        End Set
    End Property

#Region " NODE PROGRESS "
    ''' <summary>
    ''' Looks the node up by id; an id not in the tree is ignored.
    ''' </summary>
    Public Sub SetNodeProgress(ByVal sgtId As Long, ByVal val As Boolean)
        Dim nde As PublicSegmentNode = GetNode(sgtId)
        If Not nde Is Nothing Then nde.SetProgress(val)
    End Sub
#End Region

#Region " EDIT SEGMENTS "
    ''' <summary>
    ''' Returns Nothing when the id is not in the tree.
    ''' </summary>
    Private Function GetNode(ByVal id As Long) As PublicSegmentNode
        Dim nde As PublicSegmentNode = Nothing
        FindNode(Me.Nodes, id, nde)
        Return nde
    End Function
    ''' <summary>
    ''' Depth-first search over the given collection and all descendants; stops at the first match
    ''' and returns whether one was found.
    ''' </summary>
    Private Function FindNode(ByVal ndeCol As TreeNodeCollection, _
                              ByVal id As Long, _
                              ByRef outNde As PublicSegmentNode) As Boolean
        Dim hasFound As Boolean = False
        For Each nde As PublicSegmentNode In ndeCol
            If nde.SegmentId = id Then
                outNde = nde
                hasFound = True
                Exit For
            End If
            hasFound = FindNode(nde.Nodes, id, outNde)
            If hasFound Then Exit For
        Next
        Return hasFound
    End Function

    ''' <summary>
    ''' LabelEdit is switched on only for this edit; AfterLabelEdit switches it off again, so the
    ''' user cannot start edits directly.
    ''' </summary>
    Public Sub EditNode(ByVal sgtId As Long)
        Dim existingNde As PublicSegmentNode = Nothing
        If FindNode(Me.Nodes, sgtId, existingNde) Then
            Me.LabelEdit = True
            existingNde.SetText(existingNde.SegmentText, True)
            existingNde.EnsureVisible()
            existingNde.BeginEdit()
        End If

    End Sub

    ''' <summary>
    ''' Creates a placeholder child with id -99 and starts editing its label. The parent must exist
    ''' in the tree, since its id and permission are read without a check. The placeholder becomes a
    ''' real segment only when the edited label is committed in AfterLabelEdit.
    ''' </summary>
    Public Sub AddNewNode(ByVal parId As Long)
        Dim parNode As PublicSegmentNode = GetNode(parId)
        Dim sgtTmp As New SipServerComm.SipServerSegment( _
                                    -99, _
                                    parNode.SegmentId, _
                                    "", _
                                    "")
        Dim newNde As PublicSegmentNode = PublicSegmentNode.FromSipServerSegment(sgtTmp, Me, False)

        newNde.Name = "-99"
        newNde.SegmentId = -99
        newNde.Text = ""
        newNde.Pms = parNode.Pms

        parNode.Nodes.Add(newNde)

        Me.LabelEdit = True
        newNde.EnsureVisible()
        newNde.BeginEdit()



    End Sub
    ''' <summary>
    ''' Label is Nothing when the edit is cancelled, and blank text is also rejected. On commit, the
    ''' placeholder id -99 means "create": the server add runs asynchronously and the node keeps its
    ''' progress indicator until the list reports the new segment. Any other id is renamed
    ''' synchronously and its progress cleared. On cancel, the placeholder is removed, or an
    ''' existing segment is reloaded so its displayed text comes from the list again.
    ''' </summary>
    Private Sub PublicSegmentTreeView_AfterLabelEdit(ByVal sender As Object, _
                                                     ByVal e As System.Windows.Forms.NodeLabelEditEventArgs) Handles Me.AfterLabelEdit
        Dim parNde As PublicSegmentNode = e.Node.Parent
        Dim sgtNde As PublicSegmentNode = e.Node
        Dim commitEdit As Boolean = True
        ' Turned off before anything else so no further edit can start while the result is
        ' processed.
        Me.LabelEdit = False

        If e.Label Is Nothing Then
            commitEdit = False
        ElseIf e.Label.Trim().Length = 0 Then
            commitEdit = False
        End If

        If commitEdit Then
            sgtNde.SegmentText = e.Label
            sgtNde.SetProgress(True)

            If sgtNde.SegmentId = -99 Then
                'ADD SEGMENT
                meSegmentList.AddServerSegmentAsync(parNde.SegmentId, e.Label.Trim(), "", "")
            Else
                'UPDATE SEGMENT
                Dim w_segment As SipServerComm.SipServerSegment = meSegmentList.Item(sgtNde.SegmentId)
                ' Only the name is trimmed and written back; comment and description are passed on
                ' unchanged from the list's copy.
                w_segment.Name = e.Label.Trim()
                meSegmentList.SetSegmentDetails(sgtNde.SegmentId, False, True, False, False, False, False, w_segment.Name, False, w_segment.Comment, w_segment.Description, 0, 0, 0, "")
                sgtNde.SetProgress(False)
            End If
        Else
            If sgtNde.SegmentId = -99 Then
                'REMOVE NEW NODE
                parNde.Nodes.Remove(e.Node)

            Else
                'RELOAD SINGLE SEGMENT
                meSegmentList.UpdateSingleSegment(sgtNde.SegmentId)
            End If
        End If

    End Sub


#End Region

#Region " CLICK LOCK "
    ''' <summary>
    ''' Blocks until every node in the tree has been updated on the UI thread.
    ''' </summary>
    Public Sub LockSegmentClick(ByVal isLock As Boolean)
        If Me.IsHandleCreated Then
            Me.Invoke(New OneParameterHandler(AddressOf INVOKE_LockSegmentClick), isLock)
        End If
    End Sub
    Public Sub INVOKE_LockSegmentClick(ByVal isLock As Boolean)
        Me.SetSegmentLock(Me.Nodes, isLock)
    End Sub

    ''' <summary>
    ''' Recurses through the whole tree. Locked nodes are refused by OnSelectNode and ignore left
    ''' clicks in management mode.
    ''' </summary>
    Private Sub SetSegmentLock(ByVal ndeCol As TreeNodeCollection, _
                               ByVal isLock As Boolean)
        For Each pbNde As PublicSegmentNode In ndeCol
            pbNde.LockClick(isLock)
            SetSegmentLock(pbNde.Nodes, isLock)
        Next
    End Sub
#End Region

#Region " COPY SGT "
    ''' <summary>
    ''' Only records the id; nothing is copied until PasteSgt.
    ''' </summary>
    Public Sub CopySgt(ByVal inSgtId As Long)
        meSgtIdToCopy = inSgtId
    End Sub
    ''' <summary>
    ''' Shows an error if nothing was copied. Otherwise both segments must be in the tree, or
    ''' nothing happens. After confirmation the server copies the segment into the target, and the
    ''' list is re-initialised with isAssign False and refreshed from the server.
    ''' </summary>
    Public Sub PasteSgt(ByVal sgtIdToPaste As Long)
        Dim errDialog As DialogBox = Nothing
        If meSgtIdToCopy = 0 Then
            errDialog = New DialogBox
            errDialog.ShowError(LocalisationDb.GetLng(2821))

        Else
            Dim copySgtNde As PublicSegmentNode = Nothing
            Dim pasteSgtNde As PublicSegmentNode = Nothing

            If FindNode(Me.Nodes, meSgtIdToCopy, copySgtNde) And _
            FindNode(Me.Nodes, sgtIdToPaste, pasteSgtNde) Then
                Dim cpyDialog As New DialogBox
                cpyDialog.ShowDialog(LocalisationDb.GetLng(2822) & ControlChars.NewLine & _
                                     copySgtNde.Text & " in " & pasteSgtNde.Text, "", _
                                     {cpyDialog.Buttons.OK, cpyDialog.Buttons.Cancel})
                If cpyDialog.ClickedButton Is cpyDialog.Buttons.OK Then
                    '1. Copy Sgt
                    Glob.Server.CopyServerSegment(meSgtIdToCopy, sgtIdToPaste, False)

                    '2. RELOAD TREE
                    InitSegmentList(meSegmentList, False)
                    ' RefreshTree skips the reload if a refresh thread is still running or the
                    ' list is loading.
                    RefreshTree()



                End If
            Else
                Exit Sub
            End If
        End If
    End Sub
#End Region

#Region " INIT FORM "
    ''' <summary>
    ''' Without an owning form IsCtrlPressed always returns False, so Ctrl-dependent drag icons and
    ''' NodeSelect flags never appear.
    ''' </summary>
    Public Sub InitOwningForm(ByVal inForm As SipSimpleForm)
        meOwningForm = inForm
    End Sub
#End Region

#Region " ADD NODES "
    ''' <summary>
    ''' Blocking Invoke: the tree is fully rebuilt before the caller goes on to apply selection and
    ''' checks.
    ''' </summary>
    Private Sub AddTopNode()
        If Me.IsHandleCreated Then
            Me.Invoke(New NoParameterHandler(AddressOf INVOKE_AddTopNode))
        End If
    End Sub
    ''' <summary>
    ''' Clears and rebuilds the tree from the list's top nodes. Local top nodes are left out in
    ''' selection or assignment mode; each added top node is expanded.
    ''' </summary>
    Private Sub INVOKE_AddTopNode()
        Me.Nodes.Clear()
        For Each mySgt As PublicSegmentNode In meSegmentList.GetTopNode(meIsAssign, Me.IsSelection, Me)
            If Not (mySgt.IsLocal And (Me.IsSelection Or meIsAssign)) Then
                Me.Nodes.Add(mySgt)
                mySgt.Expand()
            End If
        Next
    End Sub

    ''' <summary>
    ''' Replaces the whole tree with a single placeholder while data is loading.
    ''' </summary>
    Private Sub AddInitNode()
        If Me.IsHandleCreated Then
            Me.Invoke(New NoParameterHandler(AddressOf INVOKE_AddInitNode))
        End If
    End Sub
    Private Sub INVOKE_AddInitNode()
        Dim initNode As New PublicSegmentNode
        initNode.ImageIndex = 3
        initNode.SelectedImageIndex = 3
        initNode.ForeColor = Color.Black
        initNode.Text = "Initialize ..."
        initNode.DrawSmallPoint = False
        Me.Nodes.Clear()
        Me.Nodes.Add(initNode)
    End Sub

#End Region

#Region " MOUSE ACTIONS "
    ''' <summary>
    ''' Clears any drag highlight when the pointer leaves the control.
    ''' </summary>
    Private Sub PublicSegmentTreeView_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseLeave
        SetDragIcon(0, actDragOverSgtId, False)
        actDragOverSgtId = 0
    End Sub
    ''' <summary>
    ''' Assignment mode only. MouseEventArgs coordinates are already client coordinates, hence the
    ''' isClientPoint overload. Holding Ctrl over a new node shows its deassign icon; moving to
    ''' another node without Ctrl clears the highlight. Nothing changes while the pointer stays on
    ''' the same node.
    ''' </summary>
    Private Sub PublicSegmentTreeView_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        Dim overNde As PublicSegmentNode = Nothing
        If Not meIsAssign Then Exit Sub

        If GetNodeUnder(e.X, e.Y, True, overNde) Then
            If Not actDragOverSgtId = overNde.SegmentId Then
                If IsCtrlPressed() Then
                    SetDragIcon(overNde.SegmentId, actDragOverSgtId, True)
                    actDragOverSgtId = overNde.SegmentId
                Else
                    SetDragIcon(0, actDragOverSgtId, False)
                    actDragOverSgtId = 0
                End If
            End If
        End If


    End Sub

    ''' <summary>
    ''' Clicks on the plus/minus glyph are ignored. In assignment mode only right clicks select, and
    ''' only non-top-level nodes or the user's own folder. In management mode left clicks select
    ''' under the same rule, excluding click-locked nodes, and right clicks on nodes other than the
    ''' garbage node open the context menu.
    ''' </summary>
    Private Sub Me_NodeMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles MyBase.NodeMouseClick
        If TypeOf e.Node Is PublicSegmentNode AndAlso Not CType(e.Node, SipTreeNode).IsPlusMinusClick(e) Then
            Dim nde As PublicSegmentNode = e.Node
            If meIsAssign Then
                '1. SEGMENT MANAGEMENT IS ASSIGNMENT MODE (NOT VIA MAIN MENUE)
                If e.Button = Windows.Forms.MouseButtons.Right Then
                    'RAISE NODE SELECT
                    If nde.IsMyFolder Or Not nde.IsTopLevel Then
                        meActSelNode = e.Node
                        RaiseNodeSelectEvent(e.Node, e.Button, IsCtrlPressed())
                    End If

                End If
            Else
                '2. SEGMENT MANAGMENT IS VIA MAIN MENUE (NOT VIA POP UP DIALOG)
                If e.Button = Windows.Forms.MouseButtons.Left Then
                    'RAISE NODE SELECT
                    If nde.IsMyFolder Or Not (nde.IsTopLevel Or nde.ClickLocked) Then
                        meActSelNode = e.Node
                        RaiseNodeSelectEvent(e.Node, e.Button, IsCtrlPressed())
                    End If
                ElseIf e.Button = Windows.Forms.MouseButtons.Right AndAlso Not CType(e.Node, PublicSegmentNode).IsGarbageCollector Then
                    'RAISE CONTEXT MENU
                    SetTemporarySelection(nde, True)
                    ' Only positive ids get a menu, so the -99 placeholder and other nodes without
                    ' a positive id are excluded.
                    If nde.SegmentId > 0 Then
                        Me.meContentMenu.Init(Me, meSegmentList, nde.SegmentId)
                        Me.meContentMenu.Show(Me, e.X, e.Y)
                    End If
                End If
            End If
        End If
    End Sub

#End Region

#Region " SET NODE "
    ''' <summary>
    ''' No effect when the id is not in the tree.
    ''' </summary>
    Public Sub SetTemporarySelection(ByVal sgtId As Long, ByVal val As Boolean)
        Dim nde As PublicSegmentNode = Nothing
        If FindNode(Me.Nodes, sgtId, nde) Then SetTemporarySelection(nde, val)
    End Sub
    Public Sub SetTemporarySelection(ByVal inNde As PublicSegmentNode, ByVal val As Boolean)
        inNde.ForceSelection = val
    End Sub
    Public Sub SetNodesToCheck(ByVal ids() As Long)
        Me.SetNodesToCheck(ids, True)
    End Sub
    ''' <summary>
    ''' Depends on load state: with no list yet the ids are parked while the clear flag keeps its
    ''' old value; while loading both are parked; once loaded they are applied at once. In the
    ''' nothingLoaded state the request is dropped.
    ''' </summary>
    Public Sub SetNodesToCheck(ByVal ids() As Long, ByVal clearCheck As Boolean)
        If meSegmentList Is Nothing Then
            chkSgtAfterLoad = ids
        ElseIf meSegmentList.Status = PublicSegmentList.LoadStatus.loadingList Then
            chkSgtAfterLoad = ids
            clearChkAfterLoad = clearCheck
        ElseIf meSegmentList.Status = PublicSegmentList.LoadStatus.listLoaded Then
            SetTreeCheck(ids, clearCheck)
        End If
    End Sub
    ''' <summary>
    ''' Ids of 0 or below are ignored. While loading the id is parked for the ListChanged "all"
    ''' handler. When loaded and the id is not in the tree, NodeSelect still fires with a bare node
    ''' that carries only the id, and meActSelNode is left as it was.
    ''' </summary>
    Public Sub SelectNode(ByVal sgtId As Long)

        If sgtId > 0 Then
            If meSegmentList.Status = PublicSegmentList.LoadStatus.loadingList Then
                selSgtAfterLoad = sgtId
            ElseIf meSegmentList.Status = PublicSegmentList.LoadStatus.listLoaded Then
                Dim pbNde As PublicSegmentNode = GetNode(sgtId)
                If pbNde Is Nothing Then
                    Dim newNde As New PublicSegmentNode
                    newNde.SegmentId = sgtId
                    RaiseNodeSelectEvent(newNde, Windows.Forms.MouseButtons.Left, False)
                Else
                    meActSelNode = pbNde
                    SetSelectedNode(meActSelNode)

                    RaiseNodeSelectEvent(meActSelNode, Windows.Forms.MouseButtons.Left, False)
                End If
                selSgtAfterLoad = 0
            End If
        End If
       
    End Sub
    ''' <summary>
    ''' Blocking Invoke so the node is selected and scrolled into view before NodeSelect is raised.
    ''' </summary>
    Private Sub SetSelectedNode(ByVal nde As PublicSegmentNode)
        If Me.IsHandleCreated Then
            Me.Invoke(New OneParameterHandler(AddressOf INVOKE_SetSelectedNode), nde)
        End If
    End Sub
    Private Sub INVOKE_SetSelectedNode(ByVal nde As PublicSegmentNode)
        Me.SelectedNode = nde
        nde.EnsureVisible()

    End Sub
#End Region

#Region " IS CTRL PRESSED "
    ''' <summary>
    ''' Reads the key state tracked by the owning form rather than the keyboard directly.
    ''' </summary>
    Private Function IsCtrlPressed() As Boolean
        If meOwningForm Is Nothing Then
            Return False
        Else
            Return meOwningForm.KeyInput.ContainsKey( _
            New SipFormKeyInput.KeyCombination(Keys.Control, Keys.None))
        End If
    End Function
#End Region

#Region " DRAG & DROP "


    ''' <summary>
    ''' Handles two payloads: "memIdList" from other controls assigns members, "publicSegment" from
    ''' ME_ItemDrag moves a segment. Member drops need a permission above Read on a non-local node.
    ''' Moves need Write on both nodes, distinct nodes, neither local, and a dragged node that has a
    ''' parent. The tree is changed only later, when the list raises sgtMove after the asynchronous
    ''' server move.
    ''' </summary>
    Private Sub PublicSegmentTreeView_DragDrop(ByVal sender As Object, _
                                               ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragDrop
        Dim nodeUnder As PublicSegmentNode = Nothing
        If e.Data.GetDataPresent("memIdList") Then
            ' DragEventArgs give screen coordinates, so this overload converts them to client
            ' coordinates.
            If GetNodeUnder(e.X, e.Y, nodeUnder) Then
                If nodeUnder.Pms > SegmentPermission.Read And Not nodeUnder.IsLocal Then
                    NodeDragDrop(nodeUnder, e.Data)
                    SetDragIcon(0, actDragOverSgtId, False)
                    actDragOverSgtId = 0
                End If
            End If

        ElseIf e.Data.GetDataPresent("publicSegment") Then
            If GetNodeUnder(e.X, e.Y, nodeUnder) Then
                If nodeUnder.Pms >= SegmentPermission.Write Then
                    'SET NODE UNDER
                    Dim dragId As Long = e.Data.GetData("publicSegment")
                    Dim dragNde As PublicSegmentNode = GetNode(dragId)

                    If nodeUnder.Pms >= SegmentPermission.Write And _
                        dragNde.Pms >= SegmentPermission.Write And _
                        Not nodeUnder.SegmentId = dragNde.SegmentId And _
                        Not dragNde.IsLocal And _
                        Not nodeUnder.IsLocal And _
                        Not dragNde.Parent() Is Nothing Then

                        ' The confirmation dialog is modal, so the drop handler waits for the
                        ' user's answer before deciding.
                        If ShowMoveDialog(dragNde, nodeUnder) Then
                            'MOVE SEGMENT DB
                            meSegmentList.MoveServerSegmentAsync(dragId, nodeUnder.SegmentId)

                        End If
                    End If


                    'ENDE DES DIALOGS
                    SetDragIcon(0, actDragOverSgtId, False)
                    ' The highlight is cleared whether or not the move was confirmed.
                    actDragOverSgtId = 0
                End If
            End If
            
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when the Yes button was clicked; any other close counts as No.
    ''' </summary>
    Private Function ShowMoveDialog(ByVal dragNode As PublicSegmentNode, _
                                    ByVal nodeUnder As PublicSegmentNode) As Boolean
        Dim mvDiag As New DialogBox()
        mvDiag.ShowYesNo(String.Format(LocalisationDb.GetLng(2475), dragNode.SegmentText, nodeUnder.SegmentText), _
                         "Move")

        Return mvDiag.ClickedButton Is mvDiag.Buttons.Yes
    End Function


    ''' <summary>
    ''' The effect starts as None, so any early exit refuses the drop. The first top-level node is
    ''' never a target. For member drags the icon reflects Ctrl; for segment drags only the
    ''' selection highlight is set, not the icon. Redrawing happens only when the target changes.
    ''' </summary>
    Private Sub PublicSegmentTreeView_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragOver
        Dim nodeUnder As PublicSegmentNode = Nothing
        e.Effect = DragDropEffects.None

        If e.Data.GetDataPresent("memIdList") Then
            If GetNodeUnder(e.X, e.Y, nodeUnder) Then
                If nodeUnder Is Me.Nodes(0) Then Exit Sub
                If nodeUnder.Pms > SegmentPermission.Read And Not nodeUnder.IsLocal Then
                    If Not actDragOverSgtId = nodeUnder.SegmentId Then
                        SetDragIcon(nodeUnder.SegmentId, actDragOverSgtId, IsCtrlPressed())
                        actDragOverSgtId = nodeUnder.SegmentId
                    End If
                    e.Effect = DragDropEffects.All
                End If
            End If

        ElseIf e.Data.GetDataPresent("publicSegment") Then
            If GetNodeUnder(e.X, e.Y, nodeUnder) Then
                If nodeUnder Is Me.Nodes(0) Then Exit Sub
                'SET NODE UNDER
                Dim dragId As Long = e.Data.GetData("publicSegment")
                ' The dragged id comes from this tree's ItemDrag, so GetNode is expected to find
                ' it.
                Dim dragNde As PublicSegmentNode = GetNode(dragId)

                If nodeUnder.Pms >= SegmentPermission.Write And _
                    dragNde.Pms >= SegmentPermission.Write And _
                    Not nodeUnder.SegmentId = dragNde.SegmentId And _
                    Not dragNde.IsLocal And _
                    Not nodeUnder.IsLocal Then
                    If Not actDragOverSgtId = nodeUnder.SegmentId Then
                        SetDragIcon(nodeUnder.SegmentId, actDragOverSgtId, False, False, True)
                        actDragOverSgtId = nodeUnder.SegmentId
                    End If
                    e.Effect = DragDropEffects.All
                End If
                'ENDE DES DIALOGS
            End If

        End If


    End Sub
    ''' <summary>
    ''' Same cleanup as MouseLeave so no node stays highlighted after a cancelled drag.
    ''' </summary>
    Private Sub PublicSegmentTreeView_DragLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.DragLeave
        SetDragIcon(0, actDragOverSgtId, False)
        actDragOverSgtId = 0
    End Sub
    ''' <summary>
    ''' Overload that updates both icon and highlight.
    ''' </summary>
    Private Sub SetDragIcon(ByVal newSgtId As Long, _
                            ByVal oldSgtId As Long, _
                            ByVal ctrlPressed As Boolean)
        SetDragIcon(newSgtId, oldSgtId, ctrlPressed, True, True)
    End Sub
    ''' <summary>
    ''' The new node gets the deassign icon when Ctrl is held, otherwise the assign icon, and may be
    ''' force-highlighted; the old node gets its standard icon back and loses the highlight. Ids of
    ''' 0 or below are skipped, so 0 means "none" on either side. Exceptions are caught here and not
    ''' passed on.
    ''' </summary>
    Private Sub SetDragIcon(ByVal newSgtId As Long, _
                            ByVal oldSgtId As Long, _
                            ByVal ctrlPressed As Boolean, _
                            ByVal setIcon As Boolean, _
                            ByVal setSelection As Boolean)
        Try
            If newSgtId > 0 Then
                Dim newNodeToCheck As PublicSegmentNode = GetNode(newSgtId)
                If Not newNodeToCheck Is Nothing Then
                    If setIcon Then
                        If ctrlPressed Then
                            newNodeToCheck.SetIconIndex(newNodeToCheck.DeAssignIconIndex)
                        Else
                            newNodeToCheck.SetIconIndex(newNodeToCheck.AssignIconIndex)
                        End If
                    End If

                    If setSelection Then newNodeToCheck.ForceSelection = True
                End If
            End If

            If oldSgtId > 0 Then
                Dim oldNodeToCheck As PublicSegmentNode = GetNode(oldSgtId)
                If Not oldNodeToCheck Is Nothing Then
                    oldNodeToCheck.SetIconIndex(oldNodeToCheck.StdIconIndex)
                    oldNodeToCheck.ForceSelection = False
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Overload for screen coordinates, as delivered by drag events.
    ''' </summary>
    Private Function GetNodeUnder(ByVal x As Long, _
                                  ByVal y As Long, _
                                  ByRef outNode As PublicSegmentNode) As Boolean
        Return GetNodeUnder(x, y, False, outNode)
    End Function
    ''' <summary>
    ''' Returns False and leaves outNode unchanged when no node, or a node of another type, is under
    ''' the point.
    ''' </summary>
    Private Function GetNodeUnder(ByVal x As Long, _
                                  ByVal y As Long, _
                                  ByVal isClientPoint As Boolean, _
                                  ByRef outNode As PublicSegmentNode) As Boolean

        Dim pnt As New Point
        Dim nodeUnder As TreeNode = Nothing
        Dim retSuccess As Boolean = False

        If isClientPoint Then
            pnt = New Point(x, y)
        Else
            pnt = Me.PointToClient(New Point(x, y))
        End If

        nodeUnder = Me.GetNodeAt(pnt)

        If Not nodeUnder Is Nothing Then
            If TypeOf nodeUnder Is PublicSegmentNode Then
                outNode = nodeUnder
                retSuccess = True
            End If
        End If

        Return retSuccess
    End Function
#End Region

#Region " UPDATE NODE "

    ''' <summary>
    ''' Order matters: the count change and the progress reset are queued with BeginInvoke, while
    ''' the list update runs on the caller's thread in between.
    ''' </summary>
    Private Sub UpdateNode(ByVal nde As PublicSegmentNode, ByVal addCount As Long)
        AddNodeCount(nde, addCount)
        meSegmentList.UpdateSegment(nde.SegmentId)
        SetNodeProgress(nde, False)
    End Sub

    ''' <summary>
    ''' Non-blocking BeginInvoke, so several single or multiple updates can be queued from the
    ''' list's thread without waiting.
    ''' </summary>
    Private Sub UpdateTreeNode(ByVal sgtId As Long)
        If Me.IsHandleCreated Then
            Me.BeginInvoke(New OneParameterHandler(AddressOf INVOKE_UpdateTreeNode), sgtId)
        End If
    End Sub
    ''' <summary>
    ''' Copies name, member count, search, filter and observation state from the list into the node,
    ''' then recomputes its icons. Nothing is changed when the node is missing or the list is empty.
    ''' </summary>
    Private Sub INVOKE_UpdateTreeNode(ByVal sgtId As Long)
        'Return unter updateSgtNde raise error
        Dim ndeToUpdate As PublicSegmentNode = Nothing
        For Each nde As PublicSegmentNode In Me.Nodes
            ndeToUpdate = Me.GetNode(sgtId)
            If Not ndeToUpdate Is Nothing Then
                Exit For
            End If
        Next

        'Update
        If Not ndeToUpdate Is Nothing AndAlso meSegmentList.Count > 0 Then
            ndeToUpdate.SegmentText = meSegmentList(sgtId).Name
            ndeToUpdate.FamilyCount = meSegmentList(sgtId).FamilyCount
            ndeToUpdate.SearchId = meSegmentList(sgtId).SearchId
            ndeToUpdate.FilterId = meSegmentList(sgtId).FilterId
            ndeToUpdate.IsObservated = meSegmentList(sgtId).IsObservated
            ndeToUpdate.UpdateIconIndexes(meIsAssign)
        End If
    End Sub

#Region " ADD NODE "

    ''' <summary>
    ''' Queued with BeginInvoke so the count can be changed from the assignment thread.
    ''' </summary>
    Private Sub AddNodeCount(ByVal nde As PublicSegmentNode, ByVal addCount As Long)
        Me.BeginInvoke(New TwoParameterHandler(AddressOf INVOKE_AddNodeCount), nde, addCount)
    End Sub
    Private Sub INVOKE_AddNodeCount(ByVal nde As PublicSegmentNode, ByVal addCount As Long)
        nde.FamilyCount += addCount
    End Sub

#End Region


#End Region

#Region " SET NODE VISUAL INDICATOR "
    ''' <summary>
    ''' Queued with BeginInvoke, so it is called from worker threads without waiting for the UI.
    ''' </summary>
    Private Sub SetNodeProgress(ByVal nde As PublicSegmentNode, ByVal val As Boolean)
        Me.BeginInvoke(New TwoParameterHandler(AddressOf INVOKE_SetNodeProgress), nde, val)
    End Sub
    Private Sub INVOKE_SetNodeProgress(ByVal nde As PublicSegmentNode, ByVal val As Boolean)
        nde.SetProgress(val)
    End Sub

#End Region


    ''' <summary>
    ''' Packs the segment id and name for DragOver and DragDrop; DoDragDrop blocks until the drag
    ''' ends.
    ''' </summary>
    Private Sub ME_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles Me.ItemDrag
        Dim data As New DataObject
        If TypeOf e.Item Is PublicSegmentNode Then
            Dim dragNde As PublicSegmentNode = e.Item
            data.SetData("publicSegment", dragNde.SegmentId)
            data.SetData("publicSegmentName", dragNde.SegmentText)
            MyBase.DoDragDrop(data, DragDropEffects.All)
        End If

    End Sub

    ''' <summary>
    ''' In selection mode the system draws nodes, including checkboxes; otherwise each node paints
    ''' itself through OnDrawNode.
    ''' </summary>
    Private Sub ME_DrawNode(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawTreeNodeEventArgs) Handles Me.DrawNode
        Dim mNde As PublicSegmentNode = e.Node

        If Me.IsSelection Then
            e.DrawDefault = True
        Else
            e.DrawDefault = False
            mNde.OnDrawNode(e.Graphics)
        End If

    End Sub

    ''' <summary>
    ''' Click-locked nodes never reach the base selection logic.
    ''' </summary>
    Protected Overrides Sub OnSelectNode(ByVal nde As SipTreeNode)
        If TypeOf nde Is PublicSegmentNode AndAlso Not CType(nde, PublicSegmentNode).ClickLocked Then
            MyBase.OnSelectNode(nde)
        End If
    End Sub

End Class
