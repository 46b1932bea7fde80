' Keeps two keyed lists of load items: one waiting to load and one already done. Each list is
' reached only through DictMonitor wrappers. Read-only views come from getReadOnly* and are
' returned with ungetReadOnly*. Writable views come from CRIT_getLocked* and are returned with
' CRIT_unlock*. Each return call checks that the wrapper belongs to the matching list and that it
' has not been returned before. Items move between the lists by getUniqueKey, and when a deletion
' empties the load list the owning loader is told there is nothing left to load.
Imports System.Threading
Imports QualeVo.Download
Imports QualeVo.Download.Admin


Namespace Download
Friend Class LoadData

    ''' <summary>
    ''' Set to the calling thread whenever a writable wrapper is handed out.
    ''' </summary>
    Dim m_oLastThread As Thread
    ' weil DictWrap koennte einen recoursive aufruf haben (ToString usw.) Sollte ich ein Safecollection haben koennen ich das hier nicht mehr gebrauchen.
    Dim m_cNODIRECTUSE_LoadList As DictWrap
    Dim m_cNODIRECTUSE_DoneList As DictWrap

    ''' <summary>
    ''' May be Nothing. In that case checkAndReportStatus only reports the status and raises no
    ''' event.
    ''' </summary>
    Dim m_oLoader As BaseLoadingDownload

    Public Sub New()
        m_cNODIRECTUSE_LoadList = New DictWrap
        m_cNODIRECTUSE_DoneList = New DictWrap
        m_oLoader = Nothing
    End Sub
    Public Sub New(ByVal oLoader As BaseLoadingDownload)
        m_cNODIRECTUSE_LoadList = New DictWrap
        m_cNODIRECTUSE_DoneList = New DictWrap
        m_oLoader = oLoader
    End Sub
    Property loader() As BaseLoadingDownload
        Get
            Return m_oLoader
        End Get
        Set(ByVal value As BaseLoadingDownload)
            m_oLoader = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the item with the smallest boost, or Nothing if the list is empty. On a tie the
    ''' first item met is kept: boosts 5, 2, 2 return the first item with boost 2.
    ''' </summary>
    Public Function getWithLeastPrio() As ILoadListItem
        Dim oRes As ILoadListItem = Nothing

        'Threaded
        Dim cLock As IDictionary(Of String, ILoadListItem)
        cLock = getReadOnlyLoadList()

        For Each oItemP As KeyValuePair(Of String, ILoadListItem) In cLock
            Dim oItem As ILoadListItem = oItemP.Value
            If Not oItem Is Nothing Then
                ' The strict > keeps the earlier item when two items have equal boost.
                If oRes Is Nothing Then oRes = oItem Else If oRes.boost > oItem.boost Then oRes = oItem
            End If
        Next

        ungetReadOnlyLoadList(cLock)

        Return oRes
    End Function

    Public Sub clear()
        Dim cLockLoad As IDictionary(Of String, ILoadListItem) = CRIT_getLockedLoadList()
        Dim cLockDone As IDictionary(Of String, ILoadListItem) = CRIT_getLockedDoneList()

        cLockLoad.Clear()
        cLockDone.Clear()

        CRIT_unlockLoadList(cLockLoad)
        CRIT_unlockDoneList(cLockDone)
    End Sub

    Public Sub clearDone()
        Dim cLockDone As IDictionary(Of String, ILoadListItem) = CRIT_getLockedDoneList()

        cLockDone.Clear()

        CRIT_unlockDoneList(cLockDone)
    End Sub

    Public Function contains(ByVal sKey As String) As Boolean
        ' Reads the dictionary directly, without a wrapper, and tests only the key.
        Return m_cNODIRECTUSE_LoadList.ContainsKey(sKey)
    End Function

    Public Function contains(ByVal oItm As ILoadListItem) As Boolean
        ' True only when the object stored under the item's key is this same reference. An equal
        ' item under the same key does not count.
        If oItm Is Nothing Then Return False Else Return Not Me.getItemIfEqual(oItm) Is Nothing
    End Function

    'Wichtig
    'Da im balaceloadlist der andere key ev. zurückgegeben wird und dort mit der objektreferenz gearbeitet wird
    Public Function getItemIfEqual(ByVal oItm As ILoadListItem) As ILoadListItem
        ' Looks the item up by its key and returns the stored object only if it is the very
        ' instance passed in. Otherwise it returns Nothing.
        Dim oRes As ILoadListItem = Me.getItem(oItm.getUniqueKey)
        Dim bref As Boolean = Object.ReferenceEquals(oItm, oRes)
        If (bref) Then Return oRes Else Return Nothing
    End Function

    Public Function getItem(ByVal sKey As String) As ILoadListItem
        Dim cLock As IDictionary(Of String, ILoadListItem)
        Dim oRes As ILoadListItem

        cLock = getReadOnlyLoadList()

        ' TryGetValue: a key removed by another thread after a ContainsKey test would make Item throw.
        cLock.TryGetValue(sKey, oRes)

        ungetReadOnlyLoadList(cLock)

        Return oRes
    End Function

    ''' <summary>
    ''' Searches the load list first and the done list only on a miss, so a key held in both returns
    ''' the load-list item. Returns Nothing if neither list has the key.
    ''' </summary>
    Public Function getItemFromAnywhere(ByVal sKey As String) As ILoadListItem
        Dim oRes As ILoadListItem = Nothing

        Dim cLock As IDictionary(Of String, ILoadListItem) = getReadOnlyLoadList()
        Dim oLock2 As IDictionary(Of String, ILoadListItem) = getReadOnlyDoneList()

        If Not cLock.TryGetValue(sKey, oRes) Then oLock2.TryGetValue(sKey, oRes)


        ungetReadOnlyLoadList(cLock)
        ungetReadOnlyDoneList(oLock2)

        Return oRes
    End Function

    Public Function getLoadCount() As Integer
        Return m_cNODIRECTUSE_LoadList.Count
    End Function

    Public Function getDoneCount() As Integer
        Return m_cNODIRECTUSE_DoneList.Count
    End Function

    Public Function getAllCount() As Integer
        ' The two counts are read one after the other, not as a single snapshot.
        Return getLoadCount() + getDoneCount()
    End Function

    ''' <summary>
    ''' The True flag given to DictMonitor marks a read-only view. Each call makes a new wrapper,
    ''' which must be passed once to ungetReadOnlyLoadList.
    ''' </summary>
    Public Function getReadOnlyLoadList() As IDictionary(Of String, ILoadListItem)
        Return New DictMonitor(m_cNODIRECTUSE_LoadList, True)
    End Function

    Public Function getReadOnlyDoneList() As IDictionary(Of String, ILoadListItem)
        Return New DictMonitor(m_cNODIRECTUSE_DoneList, True)
    End Function

    Public Sub ungetReadOnlyLoadList(ByVal oList As IDictionary(Of String, ILoadListItem))
        ' The parameter is cast to DictMonitor, so only a wrapper made by this class can be
        ' returned here.
        Dim oMonitor As DictMonitor = oList
        Dim oTools As iNavTools = New iNavTools()

        'Check if they give me the right things
        If Not oMonitor.toMonitor Is m_cNODIRECTUSE_LoadList Then oTools.ThrowException("wrong free function called for list")
        ' The locked flag marks a wrapper as already returned. Returning it a second time throws.
        If oMonitor.locked Then oTools.ThrowException("list was freed multiple times")

        'Lock
        oMonitor.locked = True

    End Sub

    Public Sub ungetReadOnlyDoneList(ByVal oList As IDictionary(Of String, ILoadListItem))
        Dim oMonitor As DictMonitor = oList
        Dim oTools As iNavTools = New iNavTools()

        'Check if they give me the right things
        If Not oMonitor.toMonitor Is m_cNODIRECTUSE_DoneList Then oTools.ThrowException("wrong free function called for list")
        If oMonitor.locked Then oTools.ThrowException("list was freed multiple times")

        'Lock
        oMonitor.locked = True

    End Sub


    ''' <summary>
    ''' The False flag marks a writable view. It pairs with CRIT_unlockLoadList, which performs the
    ''' same ownership and double-return checks as the read-only path.
    ''' </summary>
    Public Function CRIT_getLockedLoadList() As IDictionary(Of String, ILoadListItem)
        m_oLastThread = Thread.CurrentThread()
        Return New DictMonitor(m_cNODIRECTUSE_LoadList, False)
    End Function

    Public Function CRIT_getLockedDoneList() As IDictionary(Of String, ILoadListItem)
        m_oLastThread = Thread.CurrentThread()
        Return New DictMonitor(m_cNODIRECTUSE_DoneList, False)
    End Function

    Public Sub CRIT_unlockLoadList(ByVal oList As IDictionary(Of String, ILoadListItem))
        Dim oMonitor As DictMonitor = oList
        Dim oTools As iNavTools = New iNavTools()

        'Check if they give me the right things
        If Not oMonitor.toMonitor Is m_cNODIRECTUSE_LoadList Then oTools.ThrowException("wrong free function called for list")
        If oMonitor.locked Then oTools.ThrowException("list was freed multiple times")

        'Lock
        oMonitor.locked = True

    End Sub

    Public Sub CRIT_unlockDoneList(ByVal oList As IDictionary(Of String, ILoadListItem))
        Dim oMonitor As DictMonitor = oList
        Dim oTools As iNavTools = New iNavTools()

        'Check if they give me the right things
        If Not oMonitor.toMonitor Is m_cNODIRECTUSE_DoneList Then oTools.ThrowException("wrong free function called for list")
        If oMonitor.locked Then oTools.ThrowException("list was freed multiple times")

        'Lock
        oMonitor.locked = True

    End Sub

    ''' <summary>
    ''' Moves one item from the done list back to the load list. An item that is not in the done
    ''' list is ignored. The object passed in, not the done-list entry, is stored under the key.
    ''' </summary>
    Public Sub makeUndone(ByVal oItm As ILoadListItem)
        Dim cLockDoneList As IDictionary(Of String, ILoadListItem)
        Dim cLockLoadList As IDictionary(Of String, ILoadListItem)

        If oItm Is Nothing Then Return

        ' Like every two-list method here, this takes the load list before the done list. New code
        ' should keep that order.
        cLockLoadList = CRIT_getLockedLoadList()
        cLockDoneList = CRIT_getLockedDoneList()

        'In donelist -> in loadlist
        If cLockDoneList.ContainsKey(oItm.getUniqueKey()) Then
            'Remove from donelist
            cLockDoneList.Remove(oItm.getUniqueKey())
            'Remove if in loadlist
            If cLockLoadList.ContainsKey(oItm.getUniqueKey()) Then cLockLoadList.Remove(oItm.getUniqueKey())
            'Add to loadlist
            cLockLoadList.Add(oItm.getUniqueKey, oItm)
        End If

        CRIT_unlockLoadList(cLockLoadList)
        CRIT_unlockDoneList(cLockDoneList)
    End Sub

    ''' <summary>
    ''' List version of makeUndone. Each element is cast to ILoadListItem as the loop runs. An empty
    ''' list returns before any wrapper is taken.
    ''' </summary>
    Public Sub makeUndone(ByVal oLst As ArrayList)
        Dim oLoadItem As ILoadListItem
        Dim cLockDoneList As IDictionary(Of String, ILoadListItem)
        Dim cLockLoadList As IDictionary(Of String, ILoadListItem)

        If oLst.Count = 0 Then Exit Sub

        cLockLoadList = CRIT_getLockedLoadList()
        cLockDoneList = CRIT_getLockedDoneList()

        For Each oLoadItem In oLst
            'In donelist -> in loadlist
            If cLockDoneList.ContainsKey(oLoadItem.getUniqueKey()) Then
                'Remove from donelist
                cLockDoneList.Remove(oLoadItem.getUniqueKey())
                'Remove if in loadlist
                If cLockLoadList.ContainsKey(oLoadItem.getUniqueKey()) Then cLockLoadList.Remove(oLoadItem.getUniqueKey())
                'Add to loadlist
                cLockLoadList.Add(oLoadItem.getUniqueKey, oLoadItem)
            End If
        Next

        CRIT_unlockLoadList(cLockLoadList)
        CRIT_unlockDoneList(cLockDoneList)
    End Sub


    ''' <summary>
    ''' Uses IDictionary.Add, whose contract rejects a key that is already present. Callers must
    ''' check contains or delete the old entry first.
    ''' </summary>
    Public Sub addToLoadlist(ByVal oItm As ILoadListItem)
        Dim cLock As IDictionary(Of String, ILoadListItem) = CRIT_getLockedLoadList()

        cLock.Add(oItm.getUniqueKey, oItm)

        CRIT_unlockLoadList(cLock)
    End Sub


    Public Sub addToDonelist(ByVal oItm As ILoadListItem)
        Dim cLock As IDictionary(Of String, ILoadListItem) = CRIT_getLockedDoneList()

        cLock.Add(oItm.getUniqueKey, oItm)

        CRIT_unlockDoneList(cLock)
    End Sub

    Public Sub deleteFromLoadlist(ByVal oItm As ILoadListItem, Optional ByVal bDoneList As Boolean = False)
        ' Only this single-item overload holds the instance lock around both lists and the status
        ' report. Exit Sub inside it still releases the lock.
        SyncLock Me
            Dim cLockLoadList As IDictionary(Of String, ILoadListItem) = Nothing
            Dim cLockDoneList As IDictionary(Of String, ILoadListItem) = Nothing

            If oItm Is Nothing Then Exit Sub
            cLockLoadList = CRIT_getLockedLoadList()
            ' The done list is opened only when the item is to be moved there. Otherwise
            ' cLockDoneList stays Nothing and is never used.
            If bDoneList Then cLockDoneList = CRIT_getLockedDoneList()

            i_deleteFromLoadlist(cLockLoadList, cLockDoneList, oItm, bDoneList)

            CRIT_unlockLoadList(cLockLoadList)
            If bDoneList Then CRIT_unlockDoneList(cLockDoneList)

            ' If this deletion emptied the load list, the loader receives its NothingToLoad event.
            checkAndReportStatus()
        End SyncLock
    End Sub

    ''' <summary>
    ''' List version of deleteFromLoadlist. The status is checked once, after every element has been
    ''' handled.
    ''' </summary>
    Public Sub deleteFromLoadlist(ByVal oLst As ArrayList, Optional ByVal bDoneList As Boolean = False)
        Dim oItm As ILoadListItem
        Dim cLockLoadList As IDictionary(Of String, ILoadListItem) = Nothing
        Dim cLockDoneList As IDictionary(Of String, ILoadListItem) = Nothing

        If oLst.Count = 0 Then Exit Sub
        cLockLoadList = CRIT_getLockedLoadList()
        If bDoneList Then cLockDoneList = CRIT_getLockedDoneList()
        For Each oItm In oLst

            i_deleteFromLoadlist(cLockLoadList, cLockDoneList, oItm, bDoneList)

        Next

        CRIT_unlockLoadList(cLockLoadList)
        If bDoneList Then CRIT_unlockDoneList(cLockDoneList)

        checkAndReportStatus()

    End Sub
    Private Sub i_deleteFromLoadlist(ByVal oLl As IDictionary(Of String, ILoadListItem), ByVal oDl As IDictionary(Of String, ILoadListItem), ByVal oItm As ILoadListItem, Optional ByVal bDoneList As Boolean = False)
        ' A different object with the same key is swapped for the stored instance. If the key is
        ' absent, getItem returns Nothing, contains(Nothing) is False, and nothing happens.
        If Not Me.contains(oItm) Then oItm = Me.getItem(oItm.getUniqueKey)
        If Me.contains(oItm) Then
            ' With bDoneList, the stored instance is added to the done list unless that key is
            ' already there. An existing done entry is kept, not overwritten.
            If bDoneList AndAlso Not oDl.ContainsKey(oItm.getUniqueKey) Then oDl.Add(oItm.getUniqueKey, oItm)
            oLl.Remove(oItm.getUniqueKey)
        End If
    End Sub

    ''' <summary>
    ''' Removes the key from both lists, whatever object is stored under it. Keys missing from
    ''' either list are skipped.
    ''' </summary>
    Public Sub delete(ByVal oItm As ILoadListItem)
        Dim cLockLoadList As IDictionary(Of String, ILoadListItem)
        Dim cLockDoneList As IDictionary(Of String, ILoadListItem)

        cLockLoadList = CRIT_getLockedLoadList()
        cLockDoneList = CRIT_getLockedDoneList()

        If cLockLoadList.ContainsKey(oItm.getUniqueKey()) Then cLockLoadList.Remove(oItm.getUniqueKey())
        If cLockDoneList.ContainsKey(oItm.getUniqueKey()) Then cLockDoneList.Remove(oItm.getUniqueKey())

        CRIT_unlockLoadList(cLockLoadList)
        CRIT_unlockDoneList(cLockDoneList)
    End Sub

    Public Sub delete(ByVal oLst As List(Of ILoadListItem))
        Dim oLoadItem As ILoadListItem
        Dim cLockLoadList As IDictionary(Of String, ILoadListItem)
        Dim cLockDoneList As IDictionary(Of String, ILoadListItem)

        If oLst.Count() = 0 Then Return

        cLockLoadList = CRIT_getLockedLoadList()
        cLockDoneList = CRIT_getLockedDoneList()

        For Each oLoadItem In oLst
            If cLockLoadList.ContainsKey(oLoadItem.getUniqueKey()) Then cLockLoadList.Remove(oLoadItem.getUniqueKey())
            If cLockDoneList.ContainsKey(oLoadItem.getUniqueKey()) Then cLockDoneList.Remove(oLoadItem.getUniqueKey())
        Next

        CRIT_unlockLoadList(cLockLoadList)
        CRIT_unlockDoneList(cLockDoneList)
    End Sub

    ''' <summary>
    ''' True exactly when the load list holds no items.
    ''' </summary>
    Public Function checkStatus() As Boolean

        If m_cNODIRECTUSE_LoadList.Count = 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns the same value as checkStatus. When the list is empty and a loader is set, it also
    ''' raises raise_NothingToLoad(True).
    ''' </summary>
    Public Function checkAndReportStatus() As Boolean
        Dim bRes As Boolean = checkStatus()
        If bRes AndAlso Not m_oLoader Is Nothing Then m_oLoader.raise_NothingToLoad(True)
        Return bRes
    End Function


End Class
End Namespace
