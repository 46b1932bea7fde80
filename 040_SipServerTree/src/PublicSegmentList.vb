' Holds every known segment, keyed by id, merged from the server segment list and the local
' segment database, and keeps a loading status and a list of selected ids beside it. Refresh
' rebuilds the dictionary through CreateList and AddSegmentsToList. GetSegment, GetPubNodeList and
' the public GetTopSgtId start a load when nothing is loaded, or poll until an ongoing load
' finishes. Adds, deletes and detail changes go to the local reader for ids below 100000000 and to
' Glob.Server otherwise, while moves always go to the server; each updates the dictionary and
' raises ListChanged only on success. Tree nodes are built recursively from the filtered copy
' returned by CorrectNodes, rooted at up to three top segments found by their parent id.
Option Explicit On

Imports System.Runtime.CompilerServices
Imports System.Threading
Imports System.Windows.Forms
Imports IxsaLix.IxsaLix
Imports SipServerComm
Imports LngSelect.LocalisationDb

''' <summary>
''' Derives from Dictionary so callers can look segments up directly by id. The tree exists only
''' through the ParId of each value, with no separate child index, so every child lookup scans all
''' values.
''' </summary>
Public Class PublicSegmentList
    Inherits Dictionary(Of Long, SipServerSegment)

    ''' <summary>
    ''' Refresh moves the status from nothingLoaded through loadingList to listLoaded; a failed load
    ''' falls back to nothingLoaded.
    ''' </summary>
    Public Enum LoadStatus
        nothingLoaded
        loadingList
        listLoaded
    End Enum

    ''' <summary>
    ''' Ids currently selected. SetSelectedSgt keeps this list free of duplicates, and Refresh
    ''' reports it again after a reload.
    ''' </summary>
    Private meSelSgt As New List(Of Long)
    Private meStatus As LoadStatus = LoadStatus.nothingLoaded

    ''' <summary>
    ''' The meaning of the id array depends on action: empty for all, the new or removed root id for
    ''' sgtAdd and sgtDel, the moved id followed by its new parent for sgtMove, and {-99} with
    ''' sgtDel when an asynchronous add failed.
    ''' </summary>
    Public Event ListChanged(ByVal id() As Long, ByVal action As ListChangeType)
    ''' <summary>
    ''' clearSelection is True after Refresh, after SetSegmentSelection, and after any removal of a
    ''' non-empty list, so in those cases the array is the complete selection.
    ''' </summary>
    Public Event SegmentSelectionChanged(ByVal newSelSgt() As Long, ByVal clearSelection As Boolean)
    Public Event DefaultSegmentChanged(ByVal oldSgt As Integer, ByVal newSgt As Integer)

    ''' <summary>
    ''' The values are distinct bits, but every raise in this class passes exactly one of them.
    ''' </summary>
    Public Enum ListChangeType
        [single] = 1 ' only a few locations changed indicated by node text changes
        multiple = 2 'only a few locations changed indicated by node text changes but their parent node must be resorted
        all = 4 ' reload complete list, start at base node again
        sgtAdd = 8
        sgtDel = 16
        sgtMove = 32
    End Enum

    ''' <summary>
    ''' Status is set to loadingList before the list is cleared, so readers that wait until
    ''' listLoaded never see a half-built list as finished. If CreateList throws, Status goes
    ''' back to nothingLoaded and the exception is passed on.
    ''' </summary>
    Public Sub Refresh()
        Try
            Status = LoadStatus.loadingList
            CreateList()
            Status = LoadStatus.listLoaded
            ' An empty id array together with all tells listeners to rebuild from the base node.
            ' The selection is then resent with clear set, so listeners take meSelSgt as the whole
            ' selection.
            RaiseEvent ListChanged(New Long() {}, ListChangeType.all)
            RaiseEvent SegmentSelectionChanged(meSelSgt.ToArray, True)
        Catch ex As Threading.ThreadAbortException
        Catch ex As Exception
            If Status = LoadStatus.loadingList Then Status = LoadStatus.nothingLoaded
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' A plain wrapper around meStatus. GetSegment, GetPubNodeList and GetTopSgtId poll it every
    ''' 500 ms while it reads loadingList.
    ''' </summary>
    Public Property Status() As LoadStatus
        Get
            Status = meStatus
        End Get
        Set(ByVal val As LoadStatus)

            meStatus = val

        End Set
    End Property

    ''' <summary>
    ''' The new default is stored in Glob.Options before the event is raised, so handlers that read
    ''' the option already see sgtId. The old value is read first so it can be reported.
    ''' </summary>
    Public Sub SetDefaultSegment(ByVal sgtId As Integer)
        Dim oldSgt As Integer

        oldSgt = Glob.Options.DefaultPublicSegment
        Glob.Options.DefaultPublicSegment = sgtId
        RaiseEvent DefaultSegmentChanged(oldSgt, sgtId)

    End Sub

    ''' <summary>
    ''' Runs DeleteServerSegment on a new named thread and returns at once. The outcome reaches
    ''' listeners only through the ListChanged event, which is raised on success on that worker
    ''' thread.
    ''' </summary>
    Public Function DeleteServerSegmentAsync(ByVal sgtId As Long) As Boolean
        'used only by user defined
        Dim thrDel As New Threading.Thread(AddressOf DeleteServerSegment)
        thrDel.Name = "DeleteServerSegment"
        thrDel.Start(sgtId)

    End Function
    Public Function DeleteServerSegment(ByVal sgtId As Long) As Boolean
        'used only by user defined
        Dim bolResult As Boolean = False
        Dim lngSgtId As Long
        Dim sgtLst As List(Of Long)
        Dim locReader As LocalSegmentReader

        ' An unknown id returns False without contacting either store.
        If Me.ContainsKey(sgtId) Then
            ' Local ids hand the whole subtree to the reader, children first, because
            ' GetAllSubSegments appends each id after its descendants. For example, 5 -> 6 -> 7
            ' gives {7,6,5}. The server call receives only the root id.
            If Me(sgtId).Id < 100000000 Then
                'local segment
                sgtLst = New List(Of Long)
                Me.GetAllSubSegments(sgtId, sgtLst)
                locReader = New LocalSegmentReader(Glob.LocalOptions.InavPortableDbPath)
                bolResult = locReader.DeleteSegments(sgtLst.ToArray)
            Else
                bolResult = Glob.Server.DeleteServerSegemnt(sgtId)
            End If

            ' The subtree leaves the dictionary only after the store confirms the delete, and the
            ' event carries just the root id.
            If bolResult Then
                DeleteSegment(sgtId)
                RaiseEvent ListChanged(New Long() {sgtId}, ListChangeType.sgtDel)
            End If
        End If

        Return bolResult

    End Function
    ''' <summary>
    ''' Ids are collected into toDel before anything is removed, because GetAllSubSegments
    ''' enumerates Me.Values and removing entries during that walk would break enumeration.
    ''' </summary>
    Private Sub DeleteSegment(ByVal sgtId As Long)
        'deletes the segment itself and all of it's child segments
        Dim toDel As List(Of Long)

        If Me.ContainsKey(sgtId) Then
            toDel = New List(Of Long)
            GetAllSubSegments(sgtId, toDel)

            For Each delSgtId As Long In toDel
                Me.Remove(delSgtId)
            Next
        End If

    End Sub
    ''' <summary>
    ''' Walks ParId links upward, starting with sgtId itself, and stops at the first parent missing
    ''' from the dictionary. For example, 7 with parent 6, whose parent 5 has an absent parent,
    ''' gives {7,6,5}.
    ''' </summary>
    Private Function GetAllParSegments(ByVal sgtId As Long) As Long()
        Dim pars As New List(Of Long)
        Dim curSgt As Long

        curSgt = sgtId
        Do While Me.ContainsKey(curSgt)
            pars.Add(curSgt)
            curSgt = Me(curSgt).ParId

        Loop

        Return pars.ToArray

    End Function
    ''' <summary>
    ''' Depth-first post-order: each child subtree is appended before its parent, so the root comes
    ''' last. An id that is not in the dictionary adds nothing. Each level calls GetChildList, which
    ''' is a full scan of the values.
    ''' </summary>
    Private Sub GetAllSubSegments(ByVal sgtId As Long, ByVal sgtLst As List(Of Long))
        Dim childs() As Long

        If Me.ContainsKey(sgtId) Then
            childs = GetChildList(sgtId)
            For Each subId As Long In childs
                GetAllSubSegments(subId, sgtLst)
            Next

            sgtLst.Add(sgtId)

        End If

    End Sub
    ''' <summary>
    ''' Returns direct children only, found by comparing ParId across all values. Their order
    ''' follows dictionary enumeration.
    ''' </summary>
    Private Function GetChildList(ByVal sgtId As Long) As Long()
        Dim childInf As New List(Of Long)

        For Each sgtInf As SipServerSegment In Me.Values
            If sgtInf.ParId = sgtId Then
                childInf.Add(sgtInf.Id)

            End If
        Next

        Return childInf.ToArray

    End Function
    ''' <summary>
    ''' Both ids are packed into an Object array because Thread.Start passes a single object;
    ''' THREAD_MoveServerSegment unpacks them in the same order.
    ''' </summary>
    Public Function MoveServerSegmentAsync(ByVal sgtId As Long, ByVal parId As Long) As Boolean
        Dim thrMove As New Threading.Thread(AddressOf THREAD_MoveServerSegment)
        thrMove.Name = "MoveServerSegment"
        thrMove.Start(New Object() {sgtId, parId})

    End Function
    ''' <summary>
    ''' Index 0 is the segment and index 1 is the new parent. The move result is discarded, so a
    ''' failed move raises no event.
    ''' </summary>
    Public Function THREAD_MoveServerSegment(ByVal par() As Object) As Boolean
        MoveServerSegment(CLng(par(0)), CLng(par(1)))
    End Function
    ''' <summary>
    ''' The move sends the segment's cached name, description and comment along with it. sgtId must
    ''' already be in the dictionary, since Me(sgtId) is read before any check. Unlike add and
    ''' delete, every id goes to Glob.Server here, with no local-database branch.
    ''' </summary>
    Public Function MoveServerSegment(ByVal sgtId As Long, ByVal parId As Long) As Boolean
        'only used for all sgts
        Dim bolResult As Boolean
        Dim sgtLst As List(Of Long)
        Dim sgtInf As SipServerSegment

        sgtInf = Me(sgtId)

        BolResult = False

        BolResult = Glob.Server.MoveServerSegment(sgtId, parId, _
                                                  sgtInf.Name, sgtInf.Description, sgtInf.Comment)

        ' The cached entry is reparented only after the server accepts. Listeners get both the
        ' moved id and its destination.
        If bolResult Then

            If Me.ContainsKey(sgtId) Then
                Me(sgtId).ParId = parId
            End If

            RaiseEvent ListChanged(New Long() {sgtId, parId}, ListChangeType.sgtMove)

        End If

        Return bolResult

    End Function

    ''' <summary>
    ''' Packs the parent, name, description and comment in that order for THREAD_AddServerSegment.
    ''' </summary>
    Public Sub AddServerSegmentAsync(ByVal parId As Long, _
                                ByVal txt As String, ByVal dsc As String, _
                                ByVal cmt As String)
        'used for all types of segments
        Dim thrAdd As New Threading.Thread(AddressOf THREAD_AddServerSegment)
        thrAdd.Name = "AddServerSegment"
        thrAdd.Start(New Object() {parId, txt, dsc, cmt})

    End Sub
    Public Sub THREAD_AddServerSegment(ByVal par() As Object)
        'used for all types of segments
        Dim bolResult As Boolean

        bolResult = AddServerSegment(CLng(par(0)), CStr(par(1)), CStr(par(2)), CStr(par(3)))

        ' A failed add has no new id to report, so listeners get sgtDel with the id -99. A
        ' successful add is already reported inside AddServerSegment.
        If Not bolResult Then
            RaiseEvent ListChanged(New Long() {-99}, ListChangeType.sgtDel)
        End If

    End Sub
    Public Function AddServerSegment(ByVal parId As Long, _
                                ByVal txt As String, ByVal dsc As String, _
                                ByVal cmt As String) As Boolean
        'used for all types of segments
        Dim newSgtInf As New SipServerSegment
        Dim bolResult As Boolean = False
        Dim locReader As LocalSegmentReader

        ' The parent id selects the store. Below 100000000 the local reader adds the segment and
        ' is not given dsc or cmt; otherwise the server receives all three texts. Either store
        ' fills newSgtInf, which supplies the id used below.
        If parId < 100000000 Then
            locReader = New LocalSegmentReader(Glob.LocalOptions.InavPortableDbPath)
            bolResult = locReader.AddSegment(parId, txt, newSgtInf)
        Else
            bolResult = Glob.Server.AddServerSegment(parId, txt, dsc, cmt, newSgtInf, False)
        End If

        If bolResult Then

            ' Local segments get Pms 8, while server segments copy their parent's Pms. A server
            ' parent must therefore already be in the dictionary.
            If parId < 100000000 Then
                newSgtInf.Pms = 8
            Else
                newSgtInf.Pms = Me(parId).Pms
            End If

            ' If the id is already present, the existing entry is kept, but sgtAdd is still
            ' raised.
            If Not Me.ContainsKey(newSgtInf.Id) Then
                Me.Add(newSgtInf.Id, newSgtInf)
            End If
            RaiseEvent ListChanged(New Long() {newSgtInf.Id}, ListChangeType.sgtAdd)
        End If

        Return bolResult

    End Function

    ''' <summary>
    ''' The three public selection methods differ only in their flags: remove, add, or replace
    ''' (clear, then add).
    ''' </summary>
    Public Sub RemSegmentSelection(ByVal sgtLst() As Long)
        SetSelectedSgt(sgtLst, False, False)
    End Sub
    Public Sub AddSegmentSelection(ByVal sgtLst() As Long)
        SetSelectedSgt(sgtLst, True, False)
    End Sub
    Public Sub SetSegmentSelection(ByVal sgtLst() As Long)
        SetSelectedSgt(sgtLst, True, True)
    End Sub
    ''' <summary>
    ''' Adding skips ids that are already selected. In remove mode, clear is forced to True once any
    ''' id is processed. The event is raised even when nothing changed. Example: from {1,2},
    ''' RemSegmentSelection({2}) leaves {1} and raises ({1}, True); from {1},
    ''' AddSegmentSelection({2,2}) gives {1,2} and raises with False.
    ''' </summary>
    Private Sub SetSelectedSgt(ByVal sgtLst() As Long, ByVal isAdd As Boolean, ByVal clear As Boolean)
        If clear Then
            meSelSgt.Clear()

        End If

        For Each sgtId As Long In sgtLst
            If isAdd Then
                If Not meSelSgt.Contains(sgtId) Then
                    meSelSgt.Add(sgtId)

                End If
            Else
                If meSelSgt.Contains(sgtId) Then
                    meSelSgt.Remove(sgtId)

                End If
                clear = True
            End If
        Next

        RaiseEvent SegmentSelectionChanged(meSelSgt.ToArray, clear)

    End Sub

#Region "List Member stuff"
    ''' <summary>
    ''' Server segments are added before local ones, and AddSegmentsToList keeps the first entry for
    ''' an id, so a server segment wins any id clash with a local one.
    ''' </summary>
    Private Sub CreateList()
        Dim locReader As LocalSegmentReader

        Me.Clear()

        'reads server segment tree
        Me.AddSegmentsToList(Glob.Server.SipServerSegmentList)
        'reads local segment tree
        locReader = New LocalSegmentReader(Glob.LocalOptions.InavPortableDbPath)
        Me.AddSegmentsToList(locReader.GetSegmentList)

    End Sub

    ''' <summary>
    ''' Entries flagged IsMyFolder have their name replaced by localized text 2539 before they are
    ''' stored. Ids already present are skipped, not overwritten.
    ''' </summary>
    Private Sub AddSegmentsToList(ByVal inList As Dictionary(Of Long, SipServerSegment))


        For Each sgtInf As SipServerSegment In inList.Values
            If sgtInf.IsMyFolder Then
                sgtInf.Name = GetLng(2539)

            End If

            If Not Me.ContainsKey(sgtInf.Id) Then
                MyBase.Add(sgtInf.Id, sgtInf)

            End If
        Next
    End Sub

    ''' <summary>
    ''' Builds one tree per top segment, in the order public, user-defined, local, and skips any top
    ''' id that is not found. If none is found, a single node with id -1 and text &lt;empty&gt; is
    ''' returned, so the caller always gets at least one node. This calls the private GetTopSgtId,
    ''' so it neither refreshes nor waits for loading.
    ''' </summary>
    Public Function GetTopNode(ByVal isAssign As Boolean, ByVal isSelection As Boolean, ByVal parCtrl As TreeView) As PublicSegmentNode()
        Dim pubTopSgt As Long = -1
        Dim usrTopSgt As Long = -1
        Dim lclTopSgt As Long = -1
        Dim retLst As New List(Of PublicSegmentNode)
        Dim sgtNode As PublicSegmentNode
        Dim topPubNode As PublicSegmentNode
        Dim topUsrNode As PublicSegmentNode

        GetTopSgtId(pubTopSgt, usrTopSgt, lclTopSgt)

        topPubNode = CreateTopPublicSegment(pubTopSgt, isAssign, parCtrl)
        topUsrNode = CreateTopPublicSegment(usrTopSgt, isAssign, parCtrl)
        sgtNode = CreateTopPublicSegment(lclTopSgt, isAssign, parCtrl)
        If topPubNode IsNot Nothing Then
            retLst.Add(topPubNode)
        End If
        If topUsrNode IsNot Nothing Then
            retLst.Add(topUsrNode)
        End If
        If sgtNode IsNot Nothing Then
            retLst.Add(sgtNode)
        End If

        If retLst.Count = 0 Then
            sgtNode = New PublicSegmentNode
            sgtNode.SegmentId = -1
            sgtNode.SegmentText = "<empty>"
            sgtNode.UpdateIconIndexes(False)
            retLst.Add(sgtNode)
        End If

        ' Unless this is a selection tree, AutoHandleText is switched off on every node of every
        ' returned tree.
        If Not isSelection Then
            For Each topNode As PublicSegmentNode In retLst
                SetAutoHandleText(topNode, False)
            Next
        End If


        Return retLst.ToArray

    End Function

    ''' <summary>
    ''' Recurses through the Nodes collection, so it reaches every node already attached under
    ''' parNode.
    ''' </summary>
    Private Sub SetAutoHandleText(ByVal parNode As PublicSegmentNode, ByVal inVal As Boolean)
        Dim sgtNode As PublicSegmentNode

        parNode.AutoHandleText = inVal

        For Each sgtNode In parNode.Nodes
            SetAutoHandleText(sgtNode, inVal)
        Next


    End Sub
    ''' <summary>
    ''' The root comes from the live dictionary, but its children come from a fresh CorrectNodes
    ''' copy, so they are filtered by isAssign and possibly reparented. IsTopLevel is marked on both
    ''' the live entry and the new node.
    ''' </summary>
    Private Function CreateTopPublicSegment(ByVal sgtId As Long, ByVal isAssign As Boolean, ByVal parCtrl As TreeView) As PublicSegmentNode
        If Me.ContainsKey(sgtId) Then
            CreateTopPublicSegment = CreatePubSgtNode(Me(sgtId), Me.CorrectNodes(isAssign), isAssign, parCtrl)
            Me(sgtId).IsTopLevel = True
            CreateTopPublicSegment.IsTopLevel = True
            Return CreateTopPublicSegment
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' For each node, scans all of inLst for entries whose ParId matches and recurses into them.
    ''' Children therefore appear in dictionary order, and each level costs a full scan.
    ''' </summary>
    Private Function CreatePubSgtNode(ByVal inSgt As SipServerSegment, ByRef inLst As Dictionary(Of Long, SipServerSegment), _
                                      ByVal isAssign As Boolean, ByVal parCtrl As TreeView) As PublicSegmentNode
        Dim hlpNode As PublicSegmentNode

        hlpNode = PublicSegmentNode.FromSipServerSegment(inSgt, parCtrl, isAssign)

        For Each sgtInf As SipServerSegment In inLst.Values
            If sgtInf.ParId = inSgt.Id Then
                hlpNode.Nodes.Add(CreatePubSgtNode(sgtInf, inLst, isAssign, parCtrl))
            End If
        Next

        Return hlpNode

    End Function

    ''' <summary>
    ''' Makes sure the list is loaded, then delegates to the private overload. If nothing is loaded,
    ''' Refresh runs on the calling thread; if another thread is loading, this one sleeps in 500 ms
    ''' steps until the status changes.
    ''' </summary>
    Public Sub GetTopSgtId(ByVal usrId As Long, ByRef outPubTopSgt As Long, ByRef outUserDefSgt As Long, ByRef outLclTopSgt As Long)

        If Me.Status = LoadStatus.nothingLoaded Then
            Me.Refresh()
        ElseIf Me.Status = LoadStatus.loadingList Then
            Do While Me.Status = LoadStatus.loadingList

                Thread.Sleep(500)
            Loop
        End If

        GetTopSgtId(outPubTopSgt, outUserDefSgt, outLclTopSgt)

    End Sub
    ''' <summary>
    ''' For each output, the last match in enumeration order wins. An output with no match keeps
    ''' whatever the caller passed in: -1 from GetTopNode, 0 from CorrectNodes. The public top is
    ''' the segment whose parent is 100000001, the local top the one whose parent is 10, and the
    ''' user top the one flagged IsMyFolder.
    ''' </summary>
    Private Sub GetTopSgtId(ByRef outPubTopSgt As Long, ByRef outUserDefSgt As Long, ByRef outLclTopSgt As Long)

        For Each sgtInf As SipServerSegment In Me.Values
            If sgtInf.ParId = 100000001 Then
                outPubTopSgt = sgtInf.Id

            End If

            If sgtInf.ParId = 10 Then
                outLclTopSgt = sgtInf.Id

            End If

            If sgtInf.IsMyFolder Then
                outUserDefSgt = sgtInf.Id
            End If

        Next
    End Sub
#End Region

#Region "Helper functions, not used"
    ''' <summary>
    ''' Attaches each ChildNodes value to the node's Nodes collection, depth first.
    ''' </summary>
    Private Sub AddChildNodes(ByVal inNode As PublicSegmentNode)
        For Each chNode As PublicSegmentNode In inNode.ChildNodes.Values
            inNode.Nodes.Add(chNode)
            AddChildNodes(chNode)
        Next
    End Sub
#End Region

#Region "Assign functions"
    ''' <summary>
    ''' Passes straight to the server, with no local branch and no cache update; resStr is passed
    ''' ByRef for that call to fill.
    ''' </summary>
    Public Function DeAssignMemIds(ByVal sgtId As Long, ByVal famIds() As Long, ByRef resStr As String) As Boolean
        DeAssignMemIds = Glob.Server.DeAssignMemIdsToSegment(sgtId, famIds, resStr)
    End Function
    ''' <summary>
    ''' Builds an n-by-2 array that pairs sgtId with each member id. For example, sgtId 5 with mIds
    ''' {11,12} gives rows (5,11) and (5,12). An empty mIds gives bounds (-1,1), which is an array
    ''' with zero rows.
    ''' </summary>
    Public Function AssignMemIds(ByVal sgtId As Long, ByVal mIds() As Long, ByRef resStr As String) As Boolean

        Dim asLst(mIds.Length - 1, 1) As _
            Long
        For i As Long = 0 To mIds.Length - 1
            asLst(i, 0) = sgtId
            asLst(i, 1) = mIds(CInt(i))
        Next

        Return Glob.Server.AssignMemIdsToSegment(asLst, resStr)

    End Function
#End Region

#Region "Modify Segment functions"
    Public Function SetSegmentDetails(ByVal sgtId As Long, ByVal userChanged As Boolean, _
                                      ByVal titleChanged As Boolean, ByVal cmtDscChanged As Boolean, _
                                      ByVal filterChanged As Boolean, _
                                      ByVal searchChanged As Boolean, _
                                      ByVal famObs As Boolean, _
                                      ByVal title As String, ByVal mailFlag As Boolean, _
                                      ByVal cmt As String, ByVal dsc As String, _
                                      ByVal filterId As Long, ByVal searchId As Long, _
                                           Optional ByVal obsUsrId As Long = 0, Optional ByRef errMsg As String = "") As Boolean

        ' An unknown id skips every branch, and the function returns its default value, False.
        If Me.ContainsKey(sgtId) Then
            Dim segInfo As SipServerSegment
            Dim bolResult As Boolean
            Dim locReader As LocalSegmentReader
            Dim metaChanged As Boolean

            segInfo = Me(sgtId)
            bolResult = False
            ' Local ids pass the title flag and the comment/description flag separately. The
            ' server receives them merged into metaChanged, and also receives famObs, mailFlag,
            ' obsUsrId and errMsg, none of which the local reader is given.
            If sgtId < 100000000 Then
                locReader = New LocalSegmentReader(Glob.LocalOptions.InavPortableDbPath)
                bolResult = locReader.SetSegmentDetails(sgtId, userChanged, titleChanged, cmtDscChanged, _
                                                        filterChanged, searchChanged, title, cmt, dsc, filterId, searchId)
            Else
                metaChanged = titleChanged Or cmtDscChanged
                bolResult = Glob.Server.SetSegmentDetails(sgtId, userChanged, metaChanged, filterChanged, _
                                                          searchChanged, famObs, mailFlag, title, _
                                                          cmt, dsc, filterId, _
                                                          searchId, obsUsrId, errMsg)
            End If

            ' Only after a successful save is the cached entry updated, and only for the changed
            ' groups. One ListChanged is raised even when no cached field changed.
            If bolResult Then

                If titleChanged Then
                    segInfo.Name = title
                End If

                If cmtDscChanged Then
                    segInfo.Description = dsc
                    segInfo.Comment = cmt
                End If

                If searchChanged Then
                    segInfo.SearchId = searchId
                End If

                UpdateSingleSegment(sgtId)

            End If

            Return bolResult
        End If

    End Function

    ''' <summary>
    ''' Only raises the event. The caller is expected to have changed the cached entry already.
    ''' </summary>
    Public Sub UpdateSingleSegment(ByVal sgtId As Long)
        RaiseEvent ListChanged(New Long() {sgtId}, ListChangeType.single)
    End Sub
    ''' <summary>
    ''' Refreshes only FamilyCount. Local ids ask the reader for the segment together with its
    ''' ancestor chain from GetAllParSegments; server ids ask Glob.Server by id. Returned segments
    ''' that are not in the dictionary are ignored.
    ''' </summary>
    Public Sub UpdateSegment(ByVal sgtId As Long)
        Dim updateSgt As New List(Of Long)
        Dim locReader As LocalSegmentReader
        Dim sgtInfCol As Dictionary(Of Long, SipServerSegment)
        If Me.ContainsKey(sgtId) Then
            locReader = New LocalSegmentReader(Glob.LocalOptions.InavPortableDbPath)
            If sgtId < 100000000 Then
                sgtInfCol = locReader.GetSegmentList(GetAllParSegments(sgtId))
            Else
                sgtInfCol = Glob.Server.SipServerSegmentList(sgtId)
            End If

            If sgtInfCol IsNot Nothing Then
                For Each inSgt As SipServerSegment In sgtInfCol.Values
                    If Me.ContainsKey(inSgt.Id) Then
                        Me(inSgt.Id).FamilyCount = inSgt.FamilyCount
                        updateSgt.Add(inSgt.Id)
                    End If
                Next
            End If

            ' One updated id is reported as single and several as multiple. No event is raised
            ' when nothing matched.
            If updateSgt.Count > 0 Then
                If updateSgt.Count = 1 Then
                    RaiseEvent ListChanged(updateSgt.ToArray, ListChangeType.single)
                Else
                    RaiseEvent ListChanged(updateSgt.ToArray, ListChangeType.multiple)
                End If

            End If
        End If

    End Sub

    ''' <summary>
    ''' Uses the same load-or-wait guard as GetPubNodeList, and returns Nothing for an unknown id
    ''' instead of throwing.
    ''' </summary>
    Public Function GetSegment(ByVal sgtId As Long) As SipServerSegment
        If Me.Status = LoadStatus.nothingLoaded Then
            Me.Refresh()
        ElseIf Me.Status = LoadStatus.loadingList Then
            Do While Me.Status = LoadStatus.loadingList

                Thread.Sleep(500)
            Loop

        End If
        If Me.ContainsKey(sgtId) Then
            Return Me(sgtId)
        End If

        Return Nothing

    End Function

    ''' <summary>
    ''' Waits for a usable list, then returns a filtered copy rather than the live entries.
    ''' </summary>
    Public Function GetPubNodeList(ByVal isAssign As Boolean) As Dictionary(Of Long, SipServerSegment)

        If Me.Status = LoadStatus.nothingLoaded Then
            Me.Refresh()
        ElseIf Me.Status = LoadStatus.loadingList Then
            Do While Me.Status = LoadStatus.loadingList

                Thread.Sleep(500)
            Loop

        End If

        Return CorrectNodes(isAssign)

    End Function
#End Region

    ''' <summary>
    ''' Works on clones, so the live entries stay unchanged. With isAssign off, minPms is 0, so
    ''' every segment with Pms of at least 0 is kept except the public top. With isAssign on, a
    ''' segment needs at least Read, and one with exactly Read is kept only if some descendant has
    ''' Assign or more. IsMyFolder entries bypass the permission threshold and the public-top
    ''' exclusion.
    ''' </summary>
    Public Function CorrectNodes(ByVal isAssign As Boolean) As Dictionary(Of Long, SipServerSegment)
        Dim retLst As New Dictionary(Of Long, SipServerSegment)
        Dim pubTopSgt As Long
        Dim usrTopSgt As Long
        Dim lclTopSgt As Long
        Dim minPms As Long = 0

        GetTopSgtId(pubTopSgt, usrTopSgt, lclTopSgt)

        If isAssign Then
            minPms = SegmentPermission.Read
        End If

        For Each sgt As SipServerSegment In Me.Values

            If (sgt.Pms >= minPms And sgt.Id <> pubTopSgt) Or sgt.IsMyFolder Then
                If sgt.Pms = SegmentPermission.Read And isAssign Then
                    If Not SegmentHasChild(sgt, SegmentPermission.Assign) Then
                        Continue For
                    End If
                End If
                retLst.Add(sgt.Id, sgt.Clone)
            End If

        Next

        ' Clones whose parent was filtered out are hung directly under the public top id, except
        ' the local top. Example: if 7's parent 6 had too little permission, clone 7 gets ParId =
        ' pubTopSgt.
        For Each sgt As SipServerSegment In retLst.Values

            If Not retLst.ContainsKey(sgt.ParId) Then
                If Not sgt.Id = pubTopSgt Then
                    If Not sgt.Id = lclTopSgt Then
                        sgt.ParId = pubTopSgt
                    End If
                End If
            End If

        Next

        ' This runs after the reparenting loop, so children of the user top keep ParId usrTopSgt.
        ' They are still found when CreateTopPublicSegment builds that root from the live entry.
        If retLst.ContainsKey(usrTopSgt) Then
            'is copy so remove user defined and fill new parId
            retLst.Remove(usrTopSgt)
        End If

        Return retLst
    End Function

    ''' <summary>
    ''' True when any segment names sgt as its direct parent; permission is not considered.
    ''' </summary>
    Private Function SegmentHasChild(ByVal sgt As SipServerSegment) As Boolean

        For Each chkSgt As SipServerSegment In Me.Values
            If chkSgt.ParId = sgt.Id Then
                Return True
            End If
        Next

        Return False

    End Function
    ''' <summary>
    ''' Depth-first search for a descendant whose Pms is at least minPms. A qualifying direct child
    ''' returns at once; otherwise that child's subtree is searched before the next child. Example:
    ''' for 5 -&gt; 6 (Read) -&gt; 7 (Assign), asking for Assign returns True for 5 through 6's
    ''' subtree.
    ''' </summary>
    Private Function SegmentHasChild(ByVal sgt As SipServerSegment, ByVal minPms As Integer) As Boolean
        Dim hasChild As Boolean = False

        For Each chkSgt As SipServerSegment In Me.Values
            If chkSgt.ParId = sgt.Id Then
                If chkSgt.Pms >= minPms Then
                    Return True
                End If
                hasChild = SegmentHasChild(chkSgt, minPms)
                If hasChild Then
                    Return True
                End If
            End If
        Next

        Return False

    End Function
    ''' <summary>
    ''' With onlyWithPms False, every id is listed once. With it True, segments above Read are
    ''' listed. The climb adds ancestors while the parent id exceeds 100000001, skipping ids already
    ''' listed.
    ''' </summary>
    Private Function CreateValidSgtList(ByVal onlyWithPms As Boolean) As List(Of Long)
        Dim retVal As New List(Of Long)
        Dim curId As Long = 0

        For Each sgt As SipServerSegment In Me.Values
            If onlyWithPms Then
                If sgt.Pms > SegmentPermission.Read Then
                    retVal.Add(sgt.Id)
                End If
            Else
                retVal.Add(sgt.Id)
            End If
            curId = Me(sgt.Id).ParId
            If onlyWithPms Then
                Do While curId > 100000001
                    If Not retVal.Contains(curId) Then
                        retVal.Add(curId)
                    End If
                    curId = Me(curId).ParId
                Loop
            End If
        Next

        Return retVal
    End Function

End Class
