' Keeps a client-side tree of Segment nodes that mirrors the segments the server reports, and runs
' the server calls that change them: add, delete, move, copy, detail edits and member assignment.
' RebuildLocalTree first shows a placeholder node. A worker thread then builds the tree from
' Glob.Server.SipServerSegmentList, sorts it, swaps it into SegmentList and reapplies the
' selection highlighting. Every node is also indexed by id in m_FastAccessList, which the lookup,
' selection and edit methods use instead of walking the tree. Server-changing operations run on
' their own threads and, when the server call succeeds, patch the local tree and raise
' SegmentListChanged.
Imports System.Threading
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Threading

Imports WPFCommon

Imports LngSelect
Imports GlobalSettings
Imports IxsaLix
Imports IxsaLix.Dialogs
Imports IxsaLix.Diagnostics
Imports Styling

Imports SipServerComm
Imports Styling.WPFDialog
Imports IxsaLix.Handlers


''' <summary>
''' Exposes the tree through SegmentList for binding; BaseViewModel supplies OnPropertyChanged,
''' which each property setter calls with its own property name.
''' </summary>
Public Class SegmentTree
    Inherits BaseViewModel

#Region "Memberbased segmentlisting needs further expanded segments than used for the others"
    'we defined two lists for the segment tree GUI; one for selecting members, the other for assigning
    'selecting of members implies less privilege of expanded segments (look at method SegmentHasChild())
    Public AssignExpandedList As New List(Of Long)
    ''' <summary>
    ''' Same role for SelectExpanded in EnableAllSegs, skipped while SelectDisableAll is True.
    ''' </summary>
    Public SelectExpandedList As New List(Of Long)

#End Region


#Region "Members & Ctors, Set accessors and Events"

    ''' <summary>
    ''' Raised on every SegmentList assignment and after successful edits, deletes, adds, selection
    ''' passes and default changes; it can fire on worker threads.
    ''' </summary>
    Public Event SegmentListChanged() ' if SegmentTree has been built
    Public Event VisiblityChanged() ' if visibility is changed

    ''' <summary>
    ''' Id-to-node index over the whole tree. It is reset in RebuildLocalTree and filled while
    ''' building and by AddSegmentToTree; an id already present keeps its first node.
    ''' </summary>
    Private m_FastAccessList As New Dictionary(Of Long, Segment)
    ''' <summary>
    ''' Reused by GetListOfAllSegments; each call clears it, so a list returned earlier changes with
    ''' the next call.
    ''' </summary>
    Private m_allSegmentList As New List(Of Segment)
    ''' <summary>
    ''' Reused by GetListOfCheckedSegments in the same way: the next call clears the list an earlier
    ''' caller received.
    ''' </summary>
    Private m_checkedSegmentList As New List(Of Segment)
    ''' <summary>
    ''' Ids to highlight, set by SetSelList and applied by SetSegmentSelection, including after each
    ''' rebuild.
    ''' </summary>
    Private m_selList As List(Of Long) = New List(Of Long)()

    Private m_TreeVisibility As Visibility = Visibility.Visible

    ''' <summary>
    ''' False from the start of RebuildLocalTree until the worker has swapped in the built tree;
    ''' GetTopSgtId and GetPubNodeList poll it.
    ''' </summary>
    Private m_SegmentTreeReady As Boolean = False

    ''' <summary>
    ''' Guards m_RebuildRunning and m_RebuildPending so only one build thread runs at a time; a
    ''' request during a build sets pending, and the finishing build then starts one more.
    ''' </summary>
    Private m_RebuildLock As New Object()
    Private m_RebuildRunning As Boolean = False
    Private m_RebuildPending As Boolean = False

    Public ReadOnly Property SegmentTreeReady As Boolean
        Get
            Return m_SegmentTreeReady
        End Get
    End Property

    ''' <summary>
    ''' Top-level nodes only; each node holds its children in its own SegmentList.
    ''' </summary>
    Private m_segmentList As New ThreadsafeObservableCollection(Of Segment)

    ''' <summary>
    ''' Source node for PasteSegment, cleared after a confirmed paste; m_SegmentStructToCopy plays
    ''' the same role for PasteStructSegment.
    ''' </summary>
    Private m_SegmentToCopy As Segment = Nothing
    Private m_SegmentStructToCopy As Segment = Nothing
    ''' <summary>
    ''' When set, disableAllSegs collapses every node in the assign view and SelectSgt shows only
    ''' the selected ids there; m_SelectDisableAll does the same for the select view.
    ''' </summary>
    Private m_AssignDisableAll As Boolean = False
    Private m_SelectDisableAll As Boolean = False
#End Region


#Region "Accessors"
    Public Property TreeVisibility As Visibility

        Get
            Return Me.m_TreeVisibility
        End Get

        Set(ByVal value As Visibility)
            Me.m_TreeVisibility = value
            OnPropertyChanged("TreeVisibility")
        End Set

    End Property

    ''' <summary>
    ''' The setter raises both PropertyChanged and SegmentListChanged, so swapping the whole
    ''' collection refreshes bindings; adding to or clearing the collection does not go through this
    ''' setter.
    ''' </summary>
    Public Property SegmentList As ThreadsafeObservableCollection(Of Segment)
        Get
            Return m_segmentList
        End Get
        Set(value As ThreadsafeObservableCollection(Of Segment))
            m_segmentList = value
            OnPropertyChanged("SegmentList")
            RaiseEvent SegmentListChanged() ' if SegmentTree has been built 
        End Set
    End Property

    Public Property SegmentToCopy As Segment
        Get
            Return m_SegmentToCopy
        End Get
        Set(value As Segment)
            m_SegmentToCopy = value
            OnPropertyChanged("SegmentToCopy")
        End Set
    End Property

    Public Property SegmentStructToCopy As Segment
        Get
            Return m_SegmentStructToCopy
        End Get
        Set(value As Segment)
            m_SegmentStructToCopy = value
            OnPropertyChanged("SegmentStructToCopy")
        End Set
    End Property

    Public Property AssignDisableAll As Boolean
        Get
            Return m_AssignDisableAll
        End Get
        Set(ByVal value As Boolean)
            m_AssignDisableAll = value
            OnPropertyChanged("AssignDisableAll")
        End Set
    End Property
    Public Property SelectDisableAll As Boolean
        Get
            Return m_SelectDisableAll
        End Get
        Set(ByVal value As Boolean)
            m_SelectDisableAll = value
            OnPropertyChanged("SelectDisableAll")
        End Set
    End Property

#End Region


#Region "Build tree from server segments"

    'rebuild the collection
    Public Sub RebuildLocalTree()

        ' Cleared first, so pollers in GetTopSgtId and GetPubNodeList wait until a build thread
        ' sets it again.
        m_SegmentTreeReady = False

        ' A rebuild asked for while one is running is started when that one ends.
        SyncLock m_RebuildLock
            If m_RebuildRunning Then
                m_RebuildPending = True
                Return
            End If
            m_RebuildRunning = True
        End SyncLock

        'building list could take some time, so set a "loading information" - segment to the collection
        Dim infoSgt As New Segment()
        infoSgt.Name = "Loading information ..."

        ' A fresh collection holding only the placeholder replaces the old tree at once.
        ' m_FastAccessList is emptied here, on the calling thread, because BuildSegmentList
        ' refills it on the worker.
        SegmentList = New ThreadsafeObservableCollection(Of Segment)()
        m_FastAccessList = New Dictionary(Of Long, Segment)()
        ' BuildSegmentTreeFromServer renames the node at index 0, so this placeholder must be in
        ' place before the thread starts.
        SegmentList.Add(infoSgt)

        Dim t As New Thread(AddressOf THREAD_RebuildLocalTree)
        t.Name = "RebuildLocalTree"
        t.Start()

    End Sub
    ''' <summary>
    ''' Worker body: builds, swaps in the result, marks the tree ready, reapplies the selection and
    ''' then honours any rebuild requested meanwhile.
    ''' </summary>
    Private Sub THREAD_RebuildLocalTree()

        ' The build goes into a separate collection, so the placeholder stays visible until the
        ' whole tree is ready.
        Dim tmpSegmentList As ThreadsafeObservableCollection(Of Segment) = BuildSegmentTreeFromServer()

        ' Clearing the placeholder list and then assigning the built one raises SegmentListChanged
        ' through the setter, from this worker thread.
        SegmentList.Clear()

        SegmentList = tmpSegmentList

        ' Pollers waiting on this flag can resume here while SetSegmentSelection is still
        ' recoloring nodes.
        Me.m_SegmentTreeReady = True

        ' Reapplies m_selList to the new nodes, which have replaced the ones colored before the
        ' rebuild.
        SetSegmentSelection()

        Dim rerun As Boolean
        ' Reading and resetting pending inside the lock means a request arriving after this block
        ' sees running False and starts its own thread, so it is not lost.
        SyncLock m_RebuildLock
            m_RebuildRunning = False
            rerun = m_RebuildPending
            m_RebuildPending = False
        End SyncLock
        If rerun Then
            ' The rerun is started from this worker thread; RebuildLocalTree then spawns yet
            ' another thread for the build.
            RebuildLocalTree()
        End If

    End Sub

    ''' <summary>
    ''' Reads the server's segment dictionary, builds nodes through BuildSegmentList, orders the top
    ''' level and sorts every level below it with SegmentComparer. It expects SegmentList(0) to be
    ''' the placeholder that RebuildLocalTree put there.
    ''' </summary>
    Public Function BuildSegmentTreeFromServer() As ThreadsafeObservableCollection(Of Segment)

        Dim parList As List(Of Long) = New List(Of Long)()
        Dim SgtList As Dictionary(Of Long, SipServerSegment) = Glob.Server.SipServerSegmentList


        'set Text to "building tree" ..
        SegmentList(0).Name = "Building tree ..."


        'BuildSegmentList(...) returns a collection of toplevel segments, including they're complete subtree
        Dim tempSegmentList As ThreadsafeObservableCollection(Of Segment) = BuildSegmentList(SgtList)

        'sort toplevel nodes
        'First Messages, Second SIP Accounts
        If tempSegmentList.Count > 1 Then

            ' The nodes are copied out before clearing, so the collection can be refilled in the
            ' new order.
            Dim sortLst As List(Of Segment) = New List(Of Segment)()
            For Each sgt As Segment In tempSegmentList
                sortLst.Add(sgt)
            Next
            tempSegmentList.Clear()

            ' Of the first two top-level segments, the one whose ParId is 0 goes second. The
            ' others follow in their order.
            If sortLst(0).ParId = 0 Then
                tempSegmentList.Add(sortLst(1))
                tempSegmentList.Add(sortLst(0))
            Else
                tempSegmentList.Add(sortLst(0))
                tempSegmentList.Add(sortLst(1))
            End If
            For i As Integer = 2 To sortLst.Count - 1
                tempSegmentList.Add(sortLst(i))
            Next

        End If

        ''Sort childs
        For Each sgt As Segment In tempSegmentList
            ' Sort recurses, so each subtree is ordered; the top-level order chosen above is left
            ' untouched.
            Sort(sgt.SegmentList)
        Next

        Return tempSegmentList

    End Function

    ''' <summary>
    ''' Build complete SegmentTree from SegementList
    ''' </summary>
    ''' <param name="lst">Segmentlist from Server</param>
    ''' <returns>Complete SegmentTree</returns>
    ''' <remarks></remarks>
    Private Function BuildSegmentList(lst As Dictionary(Of Long, SipServerSegment)) As ThreadsafeObservableCollection(Of Segment)

        ' Works in two passes. First, every server segment whose ParId is not a key of lst becomes
        ' a top-level node, expanded in both views. Second, every other segment is hung under its
        ' parent, adding any missing ancestors first.
        Dim tempSegmentList As ThreadsafeObservableCollection(Of Segment) = New ThreadsafeObservableCollection(Of Segment)()
        Dim usedIdList As List(Of Long) = New List(Of Long)()

        'create Toplevel nodes
        For Each sgt As SipServerSegment In lst.Values()
            If Not lst.ContainsKey(sgt.ParId) Then
                Dim segment As Segment = New Segment()
                segment.FromSipServerSegment(sgt)
                segment.AssignExpanded = True
                segment.SelectExpanded = True

                tempSegmentList.Add(segment)
                If Not Me.m_FastAccessList.ContainsKey(segment.Id) Then
                    Me.m_FastAccessList.Add(segment.Id, segment)
                End If

                ' usedIdList records which ids already have a node; the second pass skips those
                ' ids, and AddPar checks it to decide whether an ancestor still needs adding.
                usedIdList.Add(sgt.Id)

            End If
        Next

        'build subservers
        For Each sgt As SipServerSegment In lst.Values()
            ' Example: lst {1: ParId 0, 5: ParId 1, 9: ParId 5} with 0 not a key makes 1 top
            ' level. If 9 comes before 5, its parent 5 is unused, so AddPar adds 5 under 1 and
            ' AddSeg adds 9 under 5. When 5 comes up later it is already used and skipped.
            If Not usedIdList.Contains(sgt.Id) Then
                If Not usedIdList.Contains(sgt.ParId) Then
                    'Possibility of being in Exception:
                    'If the IvId was changed and the User has created a New Segment on base of this Id (later than the changes), but the changes are not in the permission
                    AddPar(tempSegmentList, lst, usedIdList, sgt)
                End If
                AddSeg(tempSegmentList, usedIdList, sgt)
            End If
        Next

        Return tempSegmentList
    End Function

    ''' <summary>
    ''' Walks up from sgt through its ancestors in serverSegmentList until it reaches one whose
    ''' parent already has a node, then adds them top-down, so each AddSeg call finds its parent in
    ''' the tree. A ParId absent from the dictionary ends the walk with nothing added.
    ''' </summary>
    Private Sub AddPar(ByRef segmentList As ThreadsafeObservableCollection(Of Segment), ByRef serverSegmentList As Dictionary(Of Long, SipServerSegment), ByRef usedIdList As List(Of Long), sgt As SipServerSegment)

        If serverSegmentList.ContainsKey(sgt.ParId) Then
            Dim par As SipServerSegment = serverSegmentList(sgt.ParId)
            If Not usedIdList.Contains(par.ParId) Then
                AddPar(segmentList, serverSegmentList, usedIdList, par)
            End If
            AddSeg(segmentList, usedIdList, par)
        End If

    End Sub

    ''' <summary>
    ''' Searches the whole tree depth-first and adds a new node for sgt under every node whose Id
    ''' equals sgt.ParId. If no node matches, nothing is added and sgt's id is not marked as used.
    ''' </summary>
    Private Sub AddSeg(ByRef segmentList As ThreadsafeObservableCollection(Of Segment), ByRef usedIdList As List(Of Long), sgt As SipServerSegment)
        For Each segment As Segment In segmentList
            If segment.Id = sgt.ParId Then
                Dim ns As New Segment
                ns.FromSipServerSegment(sgt)
                segment.SegmentList.Add(ns)
                If Not Me.m_FastAccessList.ContainsKey(ns.Id) Then
                    Me.m_FastAccessList.Add(ns.Id, ns)
                End If
                usedIdList.Add(sgt.Id)
            End If
            ' The recursion also descends into the child just added; that call finds an empty list
            ' and returns.
            AddSeg(segment.SegmentList, usedIdList, sgt)
        Next
    End Sub

    ''' <summary>
    ''' recursivly sort alphabeticaly
    ''' </summary>
    ''' <param name="lst"></param>
    ''' <remarks></remarks>
    Private Sub Sort(ByRef lst As ThreadsafeObservableCollection(Of Segment))

        'sort childs
        For Each seg As Segment In lst
            ' Children are sorted before their parent's level, so the deepest levels are ordered
            ' first.
            Sort(seg.SegmentList)
        Next

        'sort items
        Dim sortLst As List(Of Segment) = New List(Of Segment)()
        For Each sgt As Segment In lst
            sortLst.Add(sgt)
        Next

        ' The order comes from SegmentComparer. The collection is then cleared and refilled rather
        ' than replaced, so each node keeps its own SegmentList instance.
        sortLst.Sort(New SegmentComparer())

        lst.Clear()

        For Each sgt As Segment In sortLst
            lst.Add(sgt)
        Next

    End Sub
#End Region

#Region "Segment-GUI-Methods"

    ''' <summary>
    ''' Sends edited details for one segment to the server and, on success, copies name,
    ''' description, comment and search id into the node's ServerSegment; an unknown id returns
    ''' False. Filter, family observer, mail flag and observer user go to the server only. The title
    ''' and comment/description flags are merged into one flag for the server call.
    ''' </summary>
    Public Function SetSegmentDetails(sgtId As Long, userChanged As Boolean, titleChanged As Boolean, cmtDscChanged As Boolean, filterChanged As Boolean, searchChanged As Boolean, _
                                      famObs As Boolean, title As String, mailFlag As Boolean, cmt As String, dsc As String, filterId As Long, searchId As Long, _
                                      Optional ByVal obsUsrId As Long = 0, _
                                      Optional ByRef errMsg As String = "") As Boolean

        If Not m_FastAccessList.ContainsKey(sgtId) Then
            Return False
        End If

        Dim sgt As Segment = GetSegment(sgtId)
        If sgt Is Nothing Then
            Return False
        End If
        Dim svrSgt As SipServerSegment = sgt.ServerSegment

        Dim rslt As Boolean = False

        ' Ids below 100000000 skip the server call and leave rslt False, so nothing changes
        ' locally and False is returned.
        If (sgtId >= 100000000) Then
            Dim TextOrCmtDscChanged As Boolean = titleChanged Or cmtDscChanged
            rslt = Glob.Server.SetSegmentDetails(sgtId, userChanged, TextOrCmtDscChanged, filterChanged, searchChanged, famObs, mailFlag, title, cmt, dsc, filterId, searchId, obsUsrId, errMsg)
        End If

        If rslt Then

            If titleChanged Then
                svrSgt.Name = title
            End If

            If cmtDscChanged Then
                svrSgt.Description = dsc
                svrSgt.Comment = cmt
            End If

            If searchChanged Then
                svrSgt.SearchId = searchId
            End If

            ' Raised only when the server accepted the change.
            RaiseEvent SegmentListChanged()

        End If

        Return rslt

    End Function

    ''' <summary>
    ''' Fire and forget: the Boolean from DeleteServerSegment is discarded, and exceptions surface
    ''' only through ErrorReporting.
    ''' </summary>
    Public Sub DeleteServerSegmentAsync(sgt As Segment)
        Dim t As New Thread(AddressOf DeleteServerSegment)
        t.Name = "DeleteServerSegment"
        t.Start(sgt)
    End Sub

    Private Function DeleteServerSegment(sgt As Segment) As Boolean
        Try
            Dim rslt As Boolean = False
           
            rslt = Glob.Server.DeleteServerSegemnt(sgt.Id)

            If (rslt) Then
                DeleteSegmentFromTree(sgt)
            End If

            ' Raised whether or not the server deleted the segment.
            RaiseEvent SegmentListChanged()

            Return rslt

        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Detaches sgt from its parent's child list, drops its id from m_FastAccessList and then
    ''' reloads family counts. A top-level node, whose parent is not in the map, is left in place.
    ''' </summary>
    Private Sub DeleteSegmentFromTree(sgt As Segment)

        Dim found As Boolean = False

        'remove from collection()
        If m_FastAccessList.ContainsKey(sgt.ParId) Then
            If m_FastAccessList(sgt.ParId).SegmentList.Contains(sgt) Then
                m_FastAccessList(sgt.ParId).SegmentList.Remove(sgt)

                'remove from collection (build on start)
                If m_FastAccessList.ContainsKey(sgt.Id) Then
                    ' The id is removed from the map only when the node was found under its
                    ' parent, so the forced count update runs only in that case.
                    m_FastAccessList.Remove(sgt.Id)

                    'reset TreeInfo ..
                    UpdateSegment(sgt, "", True)
                End If
            End If
        End If
    End Sub

    'Add a new segment
    Public Sub AddSegment(sgt As Segment, sgtName As String, isMemberbased As Boolean)

        ' The server call runs on a new thread, and the tree insert is marshalled back to the
        ' dispatcher of the thread that called AddSegment.
        Dim t As New Thread(AddressOf THREAD_AddServerSegment)
        t.Name = "AddServerSegment"
        ' Layout read by THREAD_AddServerSegment: parent segment, parent id, name, description,
        ' comment, member-based flag, dispatcher of the calling thread. The new segment goes
        ' under sgt.
        t.Start(New Object() {sgt, sgt.Id, sgtName, "", "", isMemberbased, Dispatcher.CurrentDispatcher})
    End Sub

    ''' <summary>
    ''' Unpacks the array built in AddSegment, creates the segment on the server, builds a node from
    ''' the returned server segment and inserts it under the parent id.
    ''' </summary>
    Private Sub THREAD_AddServerSegment(par As Object())

        Try

            'create new svrSgt() instance
            Dim svrSgt As New SipServerSegment()

            If AddServerSegment(CType(par(0), Segment), CType(par(1), Long), CType(par(2), String), CType(par(3), String), CType(par(4), String), CType(par(5), Boolean), svrSgt) Then

                'create segment from svrSgt()
                Dim sgt As New Segment()
                sgt.FromSipServerSegment(svrSgt)
                ' The member-based flag comes from the caller's argument, not from the server
                ' segment.
                sgt.IsMemBased = CBool(par(5))

                'add new segment to tree
                Try
                    ' The dispatcher captured in AddSegment runs AddSegmentToTree on the calling
                    ' thread.
                    CType(par(6), Dispatcher).Invoke(New TwoParameterHandler(AddressOf AddSegmentToTree), New Object() {sgt, par(1)})
                Catch ex As Exception
                    ErrorReporting.ReportError(ex)
                End Try

                ' Raised even if the dispatcher call threw, because that exception is caught just
                ' above.
                RaiseEvent SegmentListChanged()

            End If

        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try

    End Sub

    'create a new serverSegment
    Private Function AddServerSegment(parSgt As Segment, parId As Long, txt As String, dsc As String, cmt As String, isMemberBased As Boolean, ByRef svrSgt As SipServerSegment) As Boolean

        Dim rslt As Boolean = False
        ' svrSgt is filled by the server call through ByRef. On success it inherits the parent's
        ' Pms, so a new child starts with its parent's rights.
        rslt = Glob.Server.AddServerSegment(parId, txt, dsc, cmt, svrSgt, isMemberBased)

        If rslt Then
            svrSgt.Pms = parSgt.Pms
        End If

        Return rslt

    End Function

    ''' <summary>
    ''' A parent id missing from the map leaves the tree unchanged and the node unindexed; the new
    ''' id is indexed only if it is not already present.
    ''' </summary>
    Private Sub AddSegmentToTree(sgt As Segment, parId As Long)

        Dim found As Boolean = False

        'add to collection ()
        If m_FastAccessList.ContainsKey(parId) Then
            m_FastAccessList(parId).SegmentList.Add(sgt)

            If Not m_FastAccessList.ContainsKey(sgt.Id) Then
                m_FastAccessList.Add(sgt.Id, sgt)
            End If
        End If
    End Sub

#Region "Set segment selection"
    'set list to select
    Public Sub SetSelList(lst As Long())

        'reset list
        m_selList.Clear()

        ' A Nothing list leaves the selection empty, so the next SetSegmentSelection only resets
        ' colors.
        If lst Is Nothing Then
            Return
        End If

        'set to new list
        For Each id As Long In lst
            m_selList.Add(id)
        Next
    End Sub
    'after tree is built and if List has been set, call this func
    Public Sub SetSegmentSelection()

        'reset color
        EnableAllSegs()

        ' Example: with SelectDisableAll True and ids {4, 9}, every node is first reset to visible
        ' and black. All nodes then collapse in the select view, and 4 and 9 reappear expanded and
        ' blue. With an empty list, only the reset runs.
        If (Me.m_selList.Count = 0) Then
            Return
        End If

        'set color
        disableAllSegs()
        Try

            For Each id As Long In m_selList
                SelectSgt(id)
            Next

        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try

        RaiseEvent SegmentListChanged()

    End Sub
    Private Sub EnableAllSegs()

        ' Resets every indexed node to visible and black in both views, then re-expands the
        ' remembered ids unless that view's disable-all flag is set.
        For Each sgt As Segment In m_FastAccessList.Values
            sgt.AssignVisibility = Windows.Visibility.Visible
            sgt.SelectVisibility = Windows.Visibility.Visible
            sgt.AssignForeColor = System.Windows.Media.Brushes.Black
            sgt.SelectForeColor = System.Windows.Media.Brushes.Black
        Next

        If Not AssignDisableAll Then
            For Each id In AssignExpandedList
                If m_FastAccessList.ContainsKey(id) Then m_FastAccessList(id).AssignExpanded = True
            Next
        End If

        If Not SelectDisableAll Then
            For Each id In SelectExpandedList
                If m_FastAccessList.ContainsKey(id) Then m_FastAccessList(id).SelectExpanded = True
            Next
        End If
    End Sub
    Private Sub disableAllSegs()
        ' Only views whose disable-all flag is set are collapsed; the other view keeps the
        ' visibility EnableAllSegs gave it.
        For Each sgt As Segment In m_FastAccessList.Values
            If AssignDisableAll Then
                sgt.AssignVisibility = Windows.Visibility.Collapsed
                sgt.AssignForeColor = System.Windows.Media.Brushes.Black
            End If
            If SelectDisableAll Then
                sgt.SelectVisibility = Windows.Visibility.Collapsed
                sgt.SelectForeColor = System.Windows.Media.Brushes.Black
            End If
        Next
    End Sub
    Private Sub SelectSgt(id As Long)

        Dim found As Boolean = False

        ' Unknown ids are ignored. The blue color is applied in both views regardless of the
        ' flags.
        If m_FastAccessList.ContainsKey(id) Then
            If AssignDisableAll Then
                m_FastAccessList(id).AssignVisibility = Windows.Visibility.Visible
                m_FastAccessList(id).AssignExpanded = True
            End If
            If SelectDisableAll Then
                m_FastAccessList(id).SelectVisibility = Windows.Visibility.Visible
                m_FastAccessList(id).SelectExpanded = True
            End If

            m_FastAccessList(id).AssignForeColor = System.Windows.Media.Brushes.Blue
            m_FastAccessList(id).SelectForeColor = System.Windows.Media.Brushes.Blue
        End If
    End Sub

#End Region

#Region "Member/Family selection"

    'assign/deassign families
    Public Sub AssignOrDeassignToSgt(sgt As Segment, mIds As Long(), isAssign As Boolean, isFromThread As Boolean)

        ' True runs the assignment synchronously on the caller's thread; False hands it to a new
        ' unnamed thread and returns at once.
        If isFromThread Then
            AssignMemIds(sgt, mIds, isAssign)
        Else
            Dim t As New Thread(AddressOf THREAD_AssignMemIds)
            t.Start(New Object() {sgt, mIds, isAssign})
        End If

    End Sub

    Private Sub THREAD_AssignMemIds(par As Object())

        Try

            Dim sgt As Segment = CType(par(0), Segment)
            Dim mIds As Long() = CType(par(1), Long())
            Dim isAssign As Boolean = CType(par(2), Boolean)

            AssignMemIds(sgt, mIds, isAssign)

        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try

    End Sub


    Private Sub AssignMemIds(sgt As Segment, ids As Long(), isAssign As Boolean)

        ' Below Assign permission, the method stops with an error dialog and makes no server call.
        If (sgt.Pms < SegmentPermission.Assign) Then    'Member -> read only
            Dialogs.SipDialog.Show(Glob(2849), "Error", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
            Return
        End If

        Dim isMemberBasedSegment As Boolean = False
        'set isMemberBasedSegment flag
        If sgt.IsMemBased Then
            isMemberBasedSegment = True
        End If


        Dim resStr As String = ""

        ' An empty id array does nothing: no server call, no loading indicator and no count
        ' change.
        If (ids.Length > 0) Then

            sgt.LoadingVisibility = Windows.Visibility.Visible
            Dim count As Long = 0

            Dim res As Boolean = False

            count = 0

            ' Assigning always goes through AssignMemIdsToServer; removal picks the member-based
            ' or plain server call from the segment's IsMemBased flag.
            If isAssign Then
                res = AssignMemIdsToServer(sgt.Id, ids, resStr)
                count = ids.Length
            ElseIf isMemberBasedSegment Then
                res = DeAssignMemIdsFromMembasedSegment(sgt.Id, ids, resStr)
                count = -ids.Length
            Else
                res = DeAssignMemIds(sgt.Id, ids, resStr)
                count = -ids.Length
            End If

            If (res) Then
                ' Example: FamilyCount 10 with three ids assigned gives 13, and with three removed
                ' gives 7. UpdateSegment then overwrites the counts with those the server sent in
                ' resStr for any segment listed there.
                sgt.FamilyCount = sgt.FamilyCount + count
                If isAssign Then
                    sgt.AssignForeColor = System.Windows.Media.Brushes.Blue
                    sgt.SelectForeColor = System.Windows.Media.Brushes.Blue
                Else
                    sgt.AssignForeColor = System.Windows.Media.Brushes.Black
                    sgt.SelectForeColor = System.Windows.Media.Brushes.Black
                End If
                UpdateSegment(sgt, resStr)
            End If
            sgt.LoadingVisibility = Windows.Visibility.Collapsed
        End If
    End Sub

    ''' <summary>
    ''' Sets FamilyCount on each node whose id appears in the group list; ids without a node are
    ''' skipped. The list comes from parsing resStr, or with forceUpdate from
    ''' Glob.Server.SipServerSegmentList indexed by seg.Id.
    ''' </summary>
    Private Sub UpdateSegment(seg As Segment, resStr As String, Optional ByVal forceUpdate As Boolean = False)

        Dim groupList As Dictionary(Of Long, SipServerSegment)
        If forceUpdate Then
            groupList = Glob.Server.SipServerSegmentList(seg.Id) 'update to filter 
        Else
            groupList = CreateSegmentList(resStr) 'update to filter 
        End If

        If groupList IsNot Nothing Then
            For Each sSgt As SipServerSegment In groupList.Values
                Dim sgt As Segment = GetSegment(sSgt.Id)
                If sgt IsNot Nothing Then
                    sgt.FamilyCount = sSgt.FamilyCount
                End If
            Next
        End If

    End Sub

    Private Function CreateSegmentList(inXML As String) As Dictionary(Of Long, SipServerSegment)
        Dim dataMng As New IxsaLix.Data.XML.Manager(inXML)

        Dim groupList As New Dictionary(Of Long, SipServerSegment)()
        Dim countFromUser As Boolean = False
        Dim newFamilyCount As Long = 0

        Try
            ' Reads rows of the table named Semgents, taking sgtid and count from each row;
            ' invalid XML or a missing table yields an empty dictionary.
            If dataMng.IsValid AndAlso dataMng.SetTable("Semgents") Then
                While Not dataMng.EOF
                    Dim sSgt As New SipServerSegment()
                    sSgt.Id = dataMng.ValNum("sgtid")
                    sSgt.FamilyCount = dataMng.ValNum("count")
                    ' A repeated sgtid makes Add throw, and the catch then returns an empty
                    ' dictionary, dropping the rows already read.
                    groupList.Add(sSgt.Id, sSgt)
                    dataMng.MoveNext()
                End While
            End If
        Catch ex As Exception
            Return New Dictionary(Of Long, SipServerSegment)()
        End Try
        Return groupList
    End Function

    Private Function AssignMemIdsToServer(sgtId As Long, mIds As Long(), ByRef resStr As String) As Boolean
        ' Builds one row per member as (sgtId, member id). For example, sgtId 7 and mIds {3, 4}
        ' give {{7, 3}, {7, 4}}.
        Dim ids As Long(,) = New Long(mIds.Length - 1, 1) {}
        For i As Long = 0 To mIds.Length - 1
            ids(CInt(i), 0) = sgtId
            ids(CInt(i), 1) = mIds(CInt(i))
        Next

        Return Glob.Server.AssignMemIdsToSegment(ids, resStr)
    End Function
    Private Function AssignMemIdsToMembasedSegment(sgtId As Long, mIds As Long(), ByRef resStr As String) As Boolean

        Return Glob.Server.AssignMemIdsToMembasedSegment(sgtId, mIds, resStr)
    End Function
    Private Function DeAssignMemIdsFromMembasedSegment(sgtId As Long, memIds As Long(), ByRef resStr As String) As Boolean
        Return Glob.Server.DeAssignMemIdsFromMembasedSegment(sgtId, memIds, resStr)
    End Function
    Private Function DeAssignMemIds(sgtId As Long, famIds As Long(), ByRef resStr As String) As Boolean

        Return Glob.Server.DeAssignMemIdsToSegment(sgtId, famIds, resStr)
    End Function
#End Region

#Region "Move Segment"

    ''' <summary>
    ''' Moves the segment with id sgtIdToMove under sgt after a chain of checks, each ending in a
    ''' return. The checks are, in order: unknown id, node already top level, top-level or my-folder
    ''' node, non-member-based into member-based, target inside the moved subtree, then Write
    ''' permission on both and distinct ids. The server move starts on its own thread only after the
    ''' user confirms.
    ''' </summary>
    Public Sub MoveSegment(sgt As Segment, sgtIdToMove As Long)

        Dim sgtToMove As Segment = GetSegmentFast(sgtIdToMove)
        If sgtToMove Is Nothing Then
            Return
        End If

        'already toplevel
        If SegmentList.Contains(sgtToMove) Then
            Return
        End If

        If sgtToMove.IsTopLevel Or sgtToMove.IsMyFolder Then     'Move Top Level Nodes -> not allowed
            Styling.WPFDialog.Show(Glob(2851), "Error", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
            Return
        End If

        If Not sgtToMove.IsMemBased And sgt.IsMemBased Then
            Styling.WPFDialog.Show(Glob(2852), "Error", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
            Return
        End If

        'Move Segment to a child
        If (ContainsSgt(sgtToMove, sgt)) Then
            Styling.WPFDialog.Show(Glob(2853), "Error", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
            Return
        End If


        ' Failing this check returns silently, with no dialog.
        If (sgt.Pms >= SegmentPermission.Write And sgtToMove.Pms >= SegmentPermission.Write And sgt.Id <> sgtToMove.Id) Then

            If Styling.WPFDialog.Show(String.Format(Glob(2475), sgtToMove.Name, sgt.Name), "", System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.Yes Then
                MoveServerSegmentAsync(sgtToMove.ServerSegment, sgt.Id)
            End If
        End If
    

    End Sub

    ''' <summary>
    ''' Depth-first search of sgt's descendants; sgt itself is never compared, so only nodes below
    ''' it count.
    ''' </summary>
    Private Function ContainsSgt(sgt As Segment, sgtToSearch As Segment) As Boolean
        Dim ret As Boolean = False
        For Each s As Segment In sgt.SegmentList
            ret = ContainsSgt(s, sgtToSearch)
            If ret Then
                Exit For
            End If
            If s Is sgtToSearch Then
                ret = True
                Exit For
            End If
        Next
        Return ret
    End Function

    Private Sub MoveServerSegmentAsync(sgtToMove As SipServerSegment, parId As Long)

        Dim t As New Thread(AddressOf THREAD_MoveServerSegment)
        t.Name = "MoveServerSegment"
        t.Start(New Object() {sgtToMove, parId})

    End Sub

    Private Sub THREAD_MoveServerSegment(par As Object())

        Try

            Dim sgtToMove As SipServerSegment = CType(par(0), SipServerSegment)
            Dim parId As Long = CType(par(1), Long)
            MoveServerSegment(sgtToMove, parId)

        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try

    End Sub


    Private Function MoveServerSegment(sgtToMove As SipServerSegment, parId As Long) As Boolean
        Dim rslt As Boolean = False

        ' Sends the segment's current name, description and comment along with the new parent id.
        rslt = Glob.Server.MoveServerSegment(sgtToMove.Id, parId, sgtToMove.Name, sgtToMove.Description, sgtToMove.Comment)

        If (rslt) Then
            'remove segment from old location
            'add segment to new location

            Dim sgt As Segment = GetSegmentFast(sgtToMove.Id)
            If sgt IsNot Nothing Then
                ' On success, the same node object is detached, re-parented and re-added under
                ' parId, so its children move with it. This runs on the worker thread, not through
                ' a dispatcher as AddSegment does.
                DeleteSegmentFromTree(sgt)

                If sgt.ParId <> parId Then
                    sgt.ParId = parId
                End If

                AddSegmentToTree(sgt, parId)
            End If

        End If

        Return rslt

    End Function

#End Region
    ''' <summary>
    ''' Stores sgtId as the default in Glob.Options. The previous default, if it is non-zero and
    ''' still in the tree, is told through StandardChanged, and then SegmentListChanged is raised.
    ''' </summary>
    Public Sub SetDefaultSegment(sgtId As Long)
        Dim old As Long = Glob.Options.DefaultPublicSegment
        Glob.Options.DefaultPublicSegment = sgtId
        If old <> 0 Then
            Dim old_sgt As Segment = GetSegmentFast(old)
            If old_sgt IsNot Nothing Then
                old_sgt.StandardChanged()
            End If
        End If
        RaiseEvent SegmentListChanged()
    End Sub

#Region "SegmentCopy/Paste"

    ''' <summary>
    ''' Every node is notified through PasteChanged so it can re-evaluate whether pasting is
    ''' possible.
    ''' </summary>
    Public Sub SetCopySegment(copySegment As Segment)
        SegmentToCopy = copySegment
        SetPasteEnabled(SegmentList)
    End Sub

    Public Sub SetCopyStructSegment(copyStructSegment As Segment)
        SegmentStructToCopy = copyStructSegment
        SetPasteStructEnabled(SegmentList)
    End Sub

    ''' <summary>
    ''' Copies the structure source under pasteSegment after confirmation, with the server's copy
    ''' flag True, and performs no member-based check. The whole tree is then rebuilt, the source
    ''' cleared and every node notified.
    ''' </summary>
    Public Sub PasteStructSegment(pasteSegment As Segment)
        If SegmentStructToCopy Is Nothing Then
            Return
        End If


        Dim res As System.Windows.Forms.DialogResult = Styling.WPFDialog.Show(LocalisationDb.GetLng(2822) & Chr(13) & Chr(10) & SegmentStructToCopy.Name & " in " & pasteSegment.Name, "", System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Question)
        If res = System.Windows.Forms.DialogResult.Yes Then
            Glob.Server.CopyServerSegment(SegmentStructToCopy.Id, pasteSegment.Id, True)
            RebuildLocalTree()
            SegmentStructToCopy = Nothing
            SetPasteStructEnabled(SegmentList)
        End If
    End Sub

    Public Sub PasteSegment(pasteSegment As Segment)
        If SegmentToCopy Is Nothing Then
            Return
        End If

        ' A copy must match the target in IsMemBased; either kind of mismatch is refused with a
        ' dialog.
        If Not SegmentToCopy.IsMemBased And pasteSegment.IsMemBased Then
            Styling.WPFDialog.Show("Ein familienbasiertes Segment kann nicht in ein memberbasiertes Segment kopiert werden!", "Error", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
            Return
        End If

        If SegmentToCopy.IsMemBased And Not pasteSegment.IsMemBased Then
            Styling.WPFDialog.Show("Ein memberbasiertes Segment kann nicht in ein familienbasiertes Segment kopiert werden!", "Error", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
            Return
        End If


        Dim res As System.Windows.Forms.DialogResult = Styling.WPFDialog.Show(LocalisationDb.GetLng(2822) & Chr(13) & Chr(10) & SegmentToCopy.Name & " in " & pasteSegment.Name, "", System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Question)
        If res = System.Windows.Forms.DialogResult.Yes Then
            ' False as the last argument marks this as a plain copy, unlike PasteStructSegment;
            ' the result is not checked before the rebuild.
            Glob.Server.CopyServerSegment(SegmentToCopy.Id, pasteSegment.Id, False)
            RebuildLocalTree()
            SegmentToCopy = Nothing
            SetPasteEnabled(SegmentList)
        End If
    End Sub

    ''' <summary>
    ''' Post-order walk over the whole tree: children are notified before their parent.
    ''' </summary>
    Private Sub SetPasteEnabled(lst As ThreadsafeObservableCollection(Of Segment))
        For Each sgt As Segment In lst
            SetPasteEnabled(sgt.SegmentList)
            sgt.PasteChanged()
        Next
    End Sub
    Private Sub SetPasteStructEnabled(lst As ThreadsafeObservableCollection(Of Segment))
        For Each sgt As Segment In lst
            SetPasteStructEnabled(sgt.SegmentList)
            sgt.PasteStructChanged()
        Next
    End Sub

#End Region

#Region "Get Segment help funtions"

    ''' <summary>
    ''' Returns Nothing for an id not in the tree.
    ''' </summary>
    Public Function GetSipSvrSegment(sgtId As Long) As SipServerSegment
        Dim sgt As Segment = GetSegmentFast(sgtId)
        If sgt IsNot Nothing Then
            Return sgt.ServerSegment
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Starts a rebuild if the tree is empty, then blocks the calling thread, polling every 500 ms
    ''' until the ready flag is set, before reading the top-level ids.
    ''' </summary>
    Public Sub GetTopSgtId(usrId As Long, ByRef outPubTopSgt As Long, ByRef outUserDefSgt As Long, ByRef outLclTopSgt As Long, ByRef outMemBasedSgt As Long)

        If SegmentList.Count = 0 Then
            RebuildLocalTree()
        End If

        ' The wait ends once SegmentTreeReady tells that the built tree is in place. If the
        ' server delivers no segments, the built tree is empty and the wait still ends.
        While Not m_SegmentTreeReady
            Thread.Sleep(500)
        End While

        GetTopSgtId(outPubTopSgt, outUserDefSgt, outLclTopSgt)

    End Sub

    ''' <summary>
    ''' Scans top-level nodes only: ParId 100000001 sets the public top id, ParId 10 the local top
    ''' id and IsMyFolder the user folder id. When several nodes match, the last one wins; when none
    ''' does, the caller's value stays unchanged.
    ''' </summary>
    Private Sub GetTopSgtId(ByRef outPubTopSgt As Long, ByRef outUserDefSgt As Long, ByRef outLclTopSgt As Long)
        For Each sgt As Segment In SegmentList
            If sgt.ParId = 100000001 Then
                outPubTopSgt = sgt.Id
            End If
            If sgt.ParId = 10 Then
                outLclTopSgt = sgt.Id
            End If
            If sgt.IsMyFolder Then
                outUserDefSgt = sgt.Id

            End If
        Next
    End Sub

    ''' <summary>
    ''' Get correct Node Id List (for PublicSegmentList in AddTreeList)
    ''' </summary>
    ''' <param name="isAssign">If True only Nodes with pms>=1 and not the Public Top Node are taken</param>
    ''' <returns>Dictionary with ReleaseServerNodes, that are correct</returns>
    ''' <remarks></remarks>
    Public Function GetPubNodeList(isAssign As Boolean) As Dictionary(Of Long, SipServerSegment)

        ' Uses the same rebuild-and-wait as GetTopSgtId, then filters through CorrectNodes.
        If SegmentList.Count = 0 Then
            RebuildLocalTree()
        End If

        While Not m_SegmentTreeReady
            Thread.Sleep(500)
        End While

        Return CorrectNodes(isAssign)

    End Function

    ''' <summary>
    ''' Do the complete checking actions for deliverList and deliverTree
    ''' </summary>
    ''' <param name="isAssign">If the function-calling method is SipAddTree, than isAssign is True</param>
    ''' <returns>Dictionary with allowed SeverSegments</returns>
    ''' <remarks></remarks>
    Public Function CorrectNodes(isAssign As Boolean) As Dictionary(Of Long, SipServerSegment)
        ' Keeps every segment with Pms at least minPms (Read when assigning, otherwise 0), except
        ' the public top node, plus the user folder. When assigning, a Read-only segment stays
        ' only if some descendant has Assign permission. Entries whose parent was filtered out are
        ' hung under the public top id, except the public and local top nodes, and the user folder
        ' entry is removed last.
        Dim publicTopNodeId As Long
        Dim userDefNodeId As Long
        Dim localTopNodeId As Long
        Dim retDic As New Dictionary(Of Long, SipServerSegment)

        Dim minPms As Long = 0

        GetTopSgtId(publicTopNodeId, userDefNodeId, localTopNodeId)

        If isAssign Then minPms = SegmentPermission.Read

        Dim allSeg As List(Of Segment) = GetListOfAllSegments()


        For Each sgt As Segment In allSeg
            ' Example with isAssign True: segment 40 at Read whose child 41 has Assign permission
            ' is kept, and so is 41; a Read segment with only Read descendants is dropped.
            If (sgt.Pms >= minPms And sgt.Id <> publicTopNodeId) Or sgt.IsMyFolder Then

                If sgt.Pms = SegmentPermission.Read And isAssign Then
                    If Not SegmentHasChild(allSeg, sgt, SegmentPermission.Assign) Then Continue For
                End If
                'first Filter out all >= minPms
                retDic.Add(sgt.Id, sgt.CloneServerSegment())
            End If
        Next

        ' The parent rewriting acts on the objects returned by CloneServerSegment and stored in
        ' retDic.
        For Each svrSgt As SipServerSegment In retDic.Values
            If Not retDic.ContainsKey(svrSgt.ParId) Then
                If (svrSgt.Id <> publicTopNodeId) And (svrSgt.Id <> localTopNodeId) Then svrSgt.ParId = publicTopNodeId
            End If
        Next

        ' Removed after the re-parenting pass, so children of the user folder keep it as their
        ' ParId even though it is no longer in the result.
        If retDic.ContainsKey(userDefNodeId) Then retDic.Remove(userDefNodeId)

        Return retDic

    End Function

    ''' <summary>
    ''' Searches through the whole sub the found child has at least the given pms
    ''' </summary>
    ''' <param name="svrSegLst"></param>
    ''' <param name="sgt"></param>
    ''' <param name="minPms"></param>
    ''' <returns>True if found otherwise False</returns>
    ''' <remarks></remarks>
    Private Function SegmentHasChild(svrSegLst As List(Of Segment), sgt As Segment, minPms As Integer) As Boolean
        ' Finds direct children in the flat list by ParId. A child meeting minPms ends the search;
        ' otherwise that child's own children are searched, so any descendant counts. Each level
        ' scans the whole list.
        Dim ret As Boolean = False
        For Each s As Segment In svrSegLst
            If s.ParId = sgt.Id Then
                If s.Pms >= minPms Then
                    ret = True
                    Exit For
                Else
                    ret = SegmentHasChild(svrSegLst, s, minPms)
                    If ret Then Exit For
                End If
            End If
        Next
        Return ret
    End Function

    ''' <summary>
    ''' Flattens the tree post-order into the shared m_allSegmentList; the same instance is returned
    ''' and cleared on every call.
    ''' </summary>
    Public Function GetListOfAllSegments() As List(Of Segment)
        m_allSegmentList.Clear()
        AddToAllSegmentList(SegmentList)
        Return m_allSegmentList
    End Function

    Private Sub AddToAllSegmentList(lst As ThreadsafeObservableCollection(Of Segment))
        For Each sgt As Segment In lst
            AddToAllSegmentList(sgt.SegmentList)
            m_allSegmentList.Add(sgt)
        Next
    End Sub

    Public Function GetCheckedSegments() As List(Of Segment)
        Return GetListOfCheckedSegments()
    End Function

    ''' <summary>
    ''' Reads IsChecked from the id index rather than the tree, into a shared list that the next
    ''' call clears.
    ''' </summary>
    Private Function GetListOfCheckedSegments() As List(Of Segment)
        m_checkedSegmentList.Clear()

        For Each sgt As Segment In m_FastAccessList.Values
            If sgt.IsChecked Then
                m_checkedSegmentList.Add(sgt)
            End If
        Next

        Return m_checkedSegmentList

    End Function

#End Region

#Region "is VIP Functions"

    Public Function GetSegment(sgtId As Long) As Segment
        Return GetSegmentFast(sgtId)
    End Function
    'check all in List
    Public Sub CheckAllIds(sgtIds As Long())
        ' Unchecks every indexed node, then checks the listed ones; ids without a node are
        ' ignored, and an empty array leaves everything unchecked.
        For Each sgt As Segment In m_FastAccessList.Values
            sgt.IsChecked = False
        Next
        For Each id As Long In sgtIds
            If m_FastAccessList.ContainsKey(id) Then
                m_FastAccessList(id).IsChecked = True
            End If
        Next
    End Sub


#Region "helper methods"

    ''' <summary>
    ''' Returns Nothing for an unknown id; GetSegment and GetSipSvrSegment both resolve ids through
    ''' here.
    ''' </summary>
    Private Function GetSegmentFast(id As Long) As Segment
        If Me.m_FastAccessList.ContainsKey(id) Then
            Return Me.m_FastAccessList(id)
        End If

        Return Nothing

    End Function

#End Region
#End Region
#End Region

End Class
