' Coordinates a set of loader objects that fetch documents, feeding them one shared load list and
' relaying their progress to outward events, caches and a GUI. A request enters through
' startDownload, which queues the dictionary and signals the STARTDOWNLOAD thread. That thread
' merges each entry into loadData through handleNewDocEty while holding m_oCsAddRemoveItems, then
' calls recheckLoad to wake the REFRESHLOADER thread, which gives the read-only load list to every
' registered loader through startLoaders. Loaders report back through the raise_ methods, which
' update the entry, feed the cache and wake the refresh thread again. Both threads also wait on
' m_oEVENTCANCEL, which Close sets to stop them; GUI commands arrive through the m_oGuiEvents
' handlers.
Imports QualeVo.Common
Imports System.Threading
Imports QualeVo.Download
Imports QualeVo.Download.Is
Imports QualeVo.GUI

Friend Class DownloadManager
    Inherits BaseDownload
    ''' <summary>
    ''' Outward event sink, taken from interfaceEvents in the constructor; every document and page
    ''' status change is raised through it.
    ''' </summary>
    Dim m_oEvntMng As BasicImageEvents
    ''' <summary>
    ''' Registered loaders ordered by BaseImageDownloadComparer, so startLoaders, cancelDownload and
    ''' isWorking visit them in that order; the value is the id handed out by addLoader.
    ''' </summary>
    Dim m_oLoaders As SortedDictionary(Of BaseDownload, Integer)
    ''' <summary>
    ''' Reverse map from loader id to loader, rebuilt lazily by LoadersIdx; set to Nothing whenever
    ''' m_oLoaders changes so it never goes stale.
    ''' </summary>
    Dim m_oLoadersIdx As Dictionary(Of Integer, BaseDownload)
    ''' <summary>
    ''' Next loader id; starts at 0 and is not reset by initLoaders(True), so a rebuilt loader set
    ''' receives new ids.
    ''' </summary>
    Dim m_iLoaderIdCnt As Integer
    ''' <summary>
    ''' Created lazily by downloadGui and dropped by gotoBackground; methods that must not open a
    ''' window test this field rather than the property.
    ''' </summary>
    Dim m_oDwnldGui As GUI.GuiInterface
    ''' <summary>
    ''' Replaced in downloadGui by the GUI's own event manager; assigning a WithEvents field moves
    ''' every Handles handler below onto the new source.
    ''' </summary>
    Dim WithEvents m_oGuiEvents As GUI.GuiEventManager = New GUI.GuiEventManager
    ''' <summary>
    ''' Manual-reset, so once Set it stays signalled and both worker threads see it; it is reset at
    ''' the end of Close and after each list batch.
    ''' </summary>
    Dim m_oEVENTCANCEL As New ManualResetEvent(False)
    ''' <summary>
    ''' True only while Close runs; read by startListDownload's Finally block.
    ''' </summary>
    Dim m_bClosing As Boolean = False
    Dim m_oThreadRecheck As Thread
    ''' <summary>
    ''' Auto-reset: several recheckLoad calls made before the refresh thread waits again collapse
    ''' into a single startLoaders pass.
    ''' </summary>
    Dim m_oEVENTRECHECK As New AutoResetEvent(False)
    Dim m_oThreadStart As Thread
    ''' <summary>
    ''' Auto-reset wake-up for the start thread; the thread drains the whole queue on each wake, so
    ''' coalesced signals lose no request.
    ''' </summary>
    Dim m_oEVENTSTARTDWNLD As New AutoResetEvent(False)
    ''' <summary>
    ''' Serialises startListDownload and gotoBackground; a Mutex must be released by the thread that
    ''' acquired it, which both callers do in Finally.
    ''' </summary>
    Dim m_oCsAddRemoveItems As New Mutex(False)

    ''' <summary>
    ''' Synchronized wrapper because startDownload enqueues on caller threads while
    ''' THREAD_StartListDownload dequeues on its own thread.
    ''' </summary>
    Dim m_oNextPatLsts As Queue = Queue.Synchronized(New Queue)
    ''' <summary>
    ''' Pages received since the form was last shown; reset in showForm.
    ''' </summary>
    Dim m_lStatistic_PageLoad As Integer = 0
    ''' <summary>
    ''' Entries removed by auto-remove; updateLoadCounts adds them to the done count so the totals
    ''' do not shrink when entries leave the list.
    ''' </summary>
    Dim m_lStatistic_DocRemoved As Integer = 0

    Public Sub New()
        MyBase.New()
        ' Reading downloadGui creates the GUI and wires m_oGuiEvents before any loader exists; the
        ' local itself is not used.
        Dim oGuiForce As GuiInterface = downloadGui
        m_oEvntMng = interfaceEvents
        m_oEVENTCANCEL.Reset()
        ' Loaders are registered before the refresh thread starts, so its first startLoaders pass
        ' finds them; the start thread waits until the first startDownload.
        initLoaders()
        initThreads()
    End Sub

    ''' <summary>
    ''' Starts the refresh thread unless a live one exists; a finished thread reference is cleared
    ''' first, which lets resetDwnldMng start a new one.
    ''' </summary>
    Private Sub initThreads()
        ' A Static local in an instance method is per instance, so this mutex only guards
        ' concurrent initThreads calls on the same manager.
        Static oMutex As New Mutex(False)
        oMutex.WaitOne()
        Try
            If m_oThreadRecheck IsNot Nothing Then
                If m_oThreadRecheck.IsAlive = False Then
                    m_oThreadRecheck = Nothing
                End If
            End If
            If m_oThreadRecheck Is Nothing Then
                m_oThreadRecheck = New Thread(AddressOf THREAD_RefreshLoader)
                m_oThreadRecheck.Name = "REFRESHLOADER"
                m_oThreadRecheck.Start()
            End If
        Finally
            oMutex.ReleaseMutex()
        End Try
    End Sub
    ''' <summary>
    ''' Integer.MaxValue stays clear of the ids addLoader hands out, which count up from 0.
    ''' </summary>
    Public Overrides ReadOnly Property loaderId() As Integer
        Get
            Return Integer.MaxValue
        End Get
    End Property

    ''' <summary>
    ''' Shutdown order: raise the flag, signal cancel so both threads leave their waits, clear lists
    ''' and GUI, close every loader, then give each thread one second before aborting it.
    ''' </summary>
    Public Overrides Sub Close()
        Dim oLoader As BaseDownload
        m_bClosing = True
        m_oEVENTCANCEL.Set()
        gotoBackground()
        cancelDownload(IsDefs.eLdStat.DONE_FAILED)
        If m_oLoaders IsNot Nothing Then
            For Each oLoader In m_oLoaders.Keys
                oLoader.Close()
            Next
        End If
        m_oLoaders = Nothing
        m_oLoadersIdx = Nothing
        setDwnldEnd()
        If m_oThreadStart IsNot Nothing Then
            If m_oThreadStart.Join(1000) = False Then
                m_oThreadStart.Abort()
            End If
            m_oThreadStart = Nothing
        End If
        If m_oThreadRecheck IsNot Nothing Then
            If m_oThreadRecheck.Join(1000) = False Then
                m_oThreadRecheck.Abort()
            End If
            m_oThreadRecheck = Nothing
        End If
        ' Leaves the cancel event unsignalled and the flag cleared once both thread references are
        ' dropped.
        m_oEVENTCANCEL.Reset()
        m_bClosing = False
    End Sub
    Public Shared ReadOnly Property loaderName() As String
        Get
            Return "DownloadManager"
        End Get
    End Property
    ''' <summary>
    ''' Returns Nothing for an id that no loader was registered under.
    ''' </summary>
    Public Function getLoader(ByVal iId As Integer) As BaseDownload
        Dim oRet As BaseDownload = Nothing
        If LoadersIdx.TryGetValue(iId, oRet) Then Return oRet
        Return Nothing
    End Function
    ''' <summary>
    ''' Builds the id-to-loader map by swapping key and value of m_oLoaders; ids are unique because
    ''' addLoader counts up, so Add does not collide. Example: loaders registered as 0 and 1 give
    ''' {0: first, 1: second}.
    ''' </summary>
    Private ReadOnly Property LoadersIdx() As Dictionary(Of Integer, BaseDownload)
        Get
            If m_oLoadersIdx Is Nothing Then
                Dim oEnum As SortedDictionary(Of BaseDownload, Integer).Enumerator
                Dim oItm As KeyValuePair(Of BaseDownload, Integer)
                m_oLoadersIdx = New Dictionary(Of Integer, BaseDownload)
                oEnum = m_oLoaders.GetEnumerator
                While oEnum.MoveNext
                    oItm = oEnum.Current
                    m_oLoadersIdx.Add(oItm.Value, oItm.Key)
                End While
            End If
            Return m_oLoadersIdx
        End Get
    End Property
    ''' <summary>
    ''' Returns the existing loader set unless it is missing or bForce is True; a forced call
    ''' replaces the dictionary without calling Close on the old loaders.
    ''' </summary>
    Private Function initLoaders(Optional ByVal bForce As Boolean = False) As SortedDictionary(Of BaseDownload, Integer)
        If m_oLoaders Is Nothing Or bForce Then
            m_oLoaders = New SortedDictionary(Of BaseDownload, Integer)(New Download.BaseImageDownloadComparer)
            m_oLoadersIdx = Nothing
            ' Which loaders exist depends on the mode flags; with neither flag set the set stays
            ' empty and startLoaders returns False. With both set on a first build the four
            ' loaders get ids 0 to 3.
            If oFlags.isSet(ComInterface.eFlags.OM_PUBLIC) Then
                ' Each loader type's shared iGlobalId receives its id; that id is later the key
                ' for getSubData, as in notifyIsWentOnline and checkPatDone.
                Download.Ops.OpsDownload.iGlobalId = addLoader(New Download.Ops.OpsDownload(Me))
                Download.De.DeDownload.iGlobalId = addLoader(New Download.De.DeDownload(Me))
            End If
            If oFlags.isSet(ComInterface.eFlags.OM_IMAGESERVER) Then
                Download.Is.IsDownload.iGlobalId = addLoader(New Download.Is.IsDownload(Me))
                Download.Is.Prepare.IsPrepDownload.iGlobalId = addLoader(New Download.Is.Prepare.IsPrepDownload(Me))
            End If
        End If
        Return m_oLoaders
    End Function
    ''' <summary>
    ''' Accepts only BaseLoadingDownload, which is why startLoaders and isWorking can cast every key
    ''' to that type. SortedDictionary.Add throws if the comparer rates the new loader equal to an
    ''' existing one.
    ''' </summary>
    Private Function addLoader(ByVal oLoader As Download.BaseLoadingDownload) As Integer
        Dim iRet As Integer
        If m_oLoaders Is Nothing Then m_oLoaders = New SortedDictionary(Of BaseDownload, Integer)(New Download.BaseImageDownloadComparer)
        iRet = m_iLoaderIdCnt
        m_iLoaderIdCnt += 1
        m_oLoaders.Add(oLoader, iRet)
        m_oLoadersIdx = Nothing
        Return iRet
    End Function
    ''' <summary>
    ''' Removes the loader with id i, if any, and invalidates the index; any exception, such as a
    ''' missing loader set, is swallowed.
    ''' </summary>
    Private Sub removeLoader(ByVal i As Integer)
        Try
            If LoadersIdx.ContainsKey(i) Then m_oLoaders.Remove(LoadersIdx(i))
            m_oLoadersIdx = Nothing
        Catch ex As Exception

        End Try
    End Sub
    'Threaded raise to inform and reload!
    Public Sub raise_NoMorePatents(ByRef isOk As Boolean)
        If isOk Then
            recheckLoad()
        Else
            setDwnldEnd()
        End If
    End Sub
    ''' <summary>
    ''' Completion kinds reported by loaders; only LF_RAISEONLY changes behaviour, in
    ''' raise_LoaderFinishedDoc.
    ''' </summary>
    Public Enum eLoadFinished
        LF_SUCCESS
        LF_FAILED
        LF_CANCELED
        LF_RAISEONLY
    End Enum
    ''' <summary>
    ''' checkPatDone returns True only once no active loader still handles the entry, and then sets
    ''' its final status itself. Only in that case, and unless the report is LF_RAISEONLY, is the
    ''' entry deleted from the load list; the success flag is not used here.
    ''' </summary>
    Public Sub raise_LoaderFinishedDoc(ByVal oDocEty As DownloadDocument, ByVal oLoader As BaseDownload, ByVal lStat As eLoadFinished)
        Dim bSuccess As Boolean = False
        If checkPatDone(oDocEty, bSuccess) AndAlso lStat <> eLoadFinished.LF_RAISEONLY Then
            m_oLoadData.deleteFromLoadlist(oDocEty, True)
        End If
        downloadGui.updateDocEntry(oDocEty)
        updateLoadCounts()
        ' Waking the refresh thread lets loaders pick up the next entry now that this one is
        ' finished.
        recheckLoad()
    End Sub
    ''' <summary>
    ''' A page count of zero or less is ignored completely: no positions are stored and no event is
    ''' raised.
    ''' </summary>
    Public Sub raise_GotDocInfo(ByVal oDocEty As DownloadDocument, ByVal iPgCnt As Integer, ByVal iBibS As Integer, ByVal iDscS As Integer, ByVal iClmS As Integer, ByVal iFigS As Integer, ByVal iRepS As Integer)
        Dim oCache As ImgDwnldCache
        Dim oAsyncCache As AsyncCacheAccess
        If iPgCnt <= 0 Then Exit Sub
        ' First.. raise that we have got a DocInfo!
        oDocEty.iBibPos = iBibS
        ' The section start pages are kept on the entry as well as raised, so later readers of the
        ' entry see them without the event.
        oDocEty.iDscPos = iDscS
        oDocEty.iClmPos = iClmS
        oDocEty.iFigPos = iFigS
        oDocEty.iRepPos = iRepS
        m_oEvntMng.RaiseGotDocInfo(oDocEty.cc, oDocEty.docno, oDocEty.kd, iPgCnt, iBibS, iDscS, iClmS, iFigS, iRepS)
        m_oEvntMng.RaiseDocStatusChanged(oDocEty.cc, oDocEty.docno, oDocEty.kd, IsDefs.IStatusCode.DC_INITAVAIL, 0)
        'This is an Errorstate for the cache, the database is not writable!
        oCache = getCache(oDocEty.cacheId)
        If oCache Is Nothing Then Exit Sub
        ' Any answer other than CO_YES pauses every download with DONE_PAUSED, because pages could
        ' not be stored anyway.
        If oCache.CacheOkay(False) = ImgDwnldCache.eCacheOkay.CO_YES Then
        Else
            cancelDownload(IsDefs.eLdStat.DONE_PAUSED) ' The Cache object will not do anything!
            downloadGui.updateDocEntry(oDocEty)
            Exit Sub
        End If
        ' The async cache is taken from DorviRenGlob here, while raise_GotPageData calls
        ' getAsyncCache directly.
        oAsyncCache = DorviRenGlob.getAsyncCache(oDocEty.cacheId)
        If oAsyncCache Is Nothing Then Exit Sub
        oAsyncCache.HandleDoc(oDocEty.cc, oDocEty.docno, oDocEty.kd, iPgCnt, iBibS, iDscS, iClmS, iFigS, iRepS)
        downloadGui.updateDocEntry(oDocEty)
    End Sub

    'Does only need to set an PgFlag for this page, the loader will do the other parts
    Public Sub raise_GotPageData(ByVal oDocEty As DownloadDocument, ByVal iPgNo As Integer, ByRef data() As Byte)
        ' arrLng and iPgCnt are passed to RaisePageStatusChanged without being assigned, so both
        ' go out as 0.
        Dim arrLng As Integer
        Dim iPgCnt As Integer
        Dim bIgnoreDuplicatedRaise As Boolean = True
        Static oGotPgData As Object = Nothing
        ' Only pages that carry data count towards the statistic, but the page is still marked
        ' done and both page events are raised for Nothing data.
        If data IsNot Nothing Then
            m_lStatistic_PageLoad += 1
            updateLoadCounts()
        End If
        setPgDone(oDocEty, iPgNo)
        m_oEvntMng.RaisePageStatusChanged(oDocEty.cc, oDocEty.docno, oDocEty.kd, iPgNo, IsDefs.IStatusCode.PG_AVAILABLE, iPgCnt, arrLng, False)
        m_oEvntMng.RaisePageLoaded(oDocEty, data, iPgNo)
        If data Is Nothing Then Exit Sub
        Dim oCache As ImgDwnldCache
        Dim oAsyncCache As AsyncCacheAccess
        oCache = getCache(oDocEty.cacheId)
        If oCache Is Nothing Then
            ' bIgnoreDuplicatedRaise is True as initialised, so without a cache the raw page data
            ' is always raised directly.
            If bIgnoreDuplicatedRaise Then
                m_oEvntMng.RaiseGotPageData(oDocEty.cc, oDocEty.docno, oDocEty.kd, iPgNo, data, 0, 0)
            End If
            Exit Sub
        Else
            ' Same cache check as in raise_GotDocInfo: a cache that is not ready pauses all
            ' downloads instead of storing the page.
            If oCache.CacheOkay(False) = ImgDwnldCache.eCacheOkay.CO_YES Then
            Else
                cancelDownload(IsDefs.eLdStat.DONE_PAUSED) ' The Cache object will not do anything
                downloadGui.updateDocEntry(oDocEty)
                Exit Sub
            End If
            oAsyncCache = getAsyncCache(oDocEty.cacheId)
        End If
        If oAsyncCache Is Nothing Then
            Exit Sub
        Else
            ' When a cache exists the async cache receives the event manager and the page, so
            ' GotPageData is not raised directly on this path.
            oAsyncCache.monitorStatus(m_oEvntMng)
            oAsyncCache.HandlePage(oDocEty.cc, oDocEty.docno, oDocEty.kd, iPgNo, iPgCnt, data, 0, 0)
        End If
    End Sub

    Public Sub raise_StartDocLoad(ByVal oDocEty As DownloadDocument, ByRef pgMax As Integer)
        setStartDocLoad(oDocEty, pgMax)
    End Sub

    ''' <summary>
    ''' For entries already marked DONE_IS_PREP whose IsDownload sub data recorded the server as
    ''' down, resets that record to unknown and clears DONE_IS_PREP so the preparation can run
    ''' again. It does not call recheckLoad.
    ''' </summary>
    Public Sub notifyIsWentOnline()
        Dim oLoadLst As IDictionary(Of String, ILoadListItem)
        Dim oEnum As IEnumerator(Of KeyValuePair(Of String, ILoadListItem))
        Dim oItm As KeyValuePair(Of String, ILoadListItem)
        Dim oDocEty As DownloadDocument
        Dim oIsItm As IsLoadItem
        oLoadLst = loadData.getReadOnlyLoadList()
        oEnum = oLoadLst.GetEnumerator
        While oEnum.MoveNext
            oItm = oEnum.Current
            oDocEty = oItm.Value
            If oDocEty.isSetStat(IsDefs.eLdStat.DONE_IS_PREP) Then
                oIsItm = oDocEty.getSubData(Download.Is.IsDownload.iGlobalId)
                If oIsItm IsNot Nothing Then
                    If oIsItm.imgSrvStat = IsLoadItem.eImgSrvStat.IS_SERVERDOWN Then
                        oIsItm.imgSrvStat = IsLoadItem.eImgSrvStat.IS_UNKNOWN
                        oDocEty.unsetStat(IsDefs.eLdStat.DONE_IS_PREP)
                    End If
                End If
            End If
        End While
        ' Every getReadOnlyLoadList is paired with ungetReadOnlyLoadList, here after the walk.
        loadData.ungetReadOnlyLoadList(oLoadLst)
    End Sub
    ''' <summary>
    ''' Returns at once: the dictionary is queued and the start thread does the merging. gIsWorking
    ''' is raised before any entry is processed, and the start thread is created on the first call
    ''' only.
    ''' </summary>
    Public Overrides Function startDownload(ByRef iDwnldLst As IDictionary(Of String, Download.ILoadListItem), ByRef dwnldGui As GUI.GuiInterface) As Boolean
        gIsWorking = True
        If m_oThreadStart Is Nothing Then
            m_oThreadStart = New Thread(AddressOf THREAD_StartListDownload)
            m_oThreadStart.Name = "STARTDOWNLOAD"
            m_oThreadStart.Start()
        End If
        ' THREAD_StartListDownload assigns each dequeued item to a Dictionary(Of String,
        ' ILoadListItem), so other IDictionary implementations fail there.
        m_oNextPatLsts.Enqueue(iDwnldLst)
        m_oEVENTSTARTDWNLD.Set()
        Return True
    End Function

    ''' <summary>
    ''' Refuses kd D1 and D2 for cc DE, and kd D0 for every cc. Example: DE with D1 gives False and
    ''' the language text 2154 as reason; DE with B1 gives True and an empty reason.
    ''' </summary>
    Protected Function canBeLoaded(ByVal oDocEty As DownloadDocument, ByRef sReason As String) As Boolean
        Dim bRet As Boolean = True
        Select Case oDocEty.cc
            Case "DE"
                If oDocEty.kd.Length = 2 Then
                    Select Case oDocEty.kd
                        Case "D1", "D2"
                            bRet = False
                    End Select
                End If
        End Select
        If oDocEty.kd.CompareTo("D0") = 0 Then
            bRet = False
        End If
        If bRet = True Then
            sReason = ""
        Else
            sReason = Language.getTxt(2154)
        End If
        Return bRet
    End Function
    ''' <summary>
    ''' Merges one incoming request into loadData and returns the entry that now stands for it: the
    ''' stored one when the key is already known, otherwise the incoming one.
    ''' </summary>
    Protected Function handleNewDocEty(ByVal oDocEty As DownloadDocument) As DownloadDocument
        ' Static locals keep the last cache between calls on the same instance.
        Static iLastCacheId As Integer = -1
        Static oCache As common.ImgDwnldCache
        Dim oRet As DownloadDocument
        Dim oFound As DownloadDocument = Nothing
        Dim iPgCnt As Integer
        Dim iDocState As Integer
        'Calculates the new loadStat if given object exists
        Dim bCanLoad As Boolean
        Dim oLoadItms As IDictionary(Of String, ILoadListItem)
        Dim oDoneItms As IDictionary(Of String, ILoadListItem)
        oLoadItms = loadData.getReadOnlyLoadList
        oDoneItms = loadData.getReadOnlyDoneList
        Dim sReason As String = ""
        Try
            If iLastCacheId <> oDocEty.cacheId Then
                oCache = getCache(oDocEty.cacheId)
            End If
            If oCache Is Nothing Then
                ' Without a cache an empty DownloadDocument is returned and nothing is added to
                ' either list; the Finally block still releases both lists.
                Return New DownloadDocument
            End If
            bCanLoad = canBeLoaded(oDocEty, sReason)
            ' The cache status is queried only for prepare-method requests; otherwise iDocState
            ' stays 0 and cannot match DC_COMPLETE below.
            If bCanLoad And oDocEty.isPartlySetMethod(DownloadDocument.eDocRequestMethod.DC_PREPARE_METHODS) Then
                'If this order should not be loaded (by Selected Method) try to analyse which type of method is recommended
                iDocState = oCache.GetDocStatus(oDocEty.cc, oDocEty.docno, oDocEty.kd, iPgCnt)
            End If

            'Prüfen ob es existiert. Wenn es existiert als Gegenstück in die Laderoutine einhängen!
            If oLoadItms.ContainsKey(oDocEty.getUniqueKey) Then
                oFound = oLoadItms.Item(oDocEty.getUniqueKey)
            ElseIf oDoneItms.ContainsKey(oDocEty.getUniqueKey) Then
                ' A key found in the done list is moved back into the load list through makeUndone
                ' before it is merged.
                oFound = oDoneItms.Item(oDocEty.getUniqueKey)
                loadData.makeUndone(oFound)
            End If
            ' A refused request is finished as FAILED with the reason text; it is added to the
            ' done list only when no stored entry already exists.
            If bCanLoad = False Then
                oDocEty.details = sReason
                cancelDownload(oDocEty, IsDefs.eLdStat.DONE_FAILED)
                If oFound Is Nothing Then loadData.addToDonelist(oDocEty)
                oRet = oDocEty
            ElseIf oFound IsNot Nothing Then
                ' When the stored entry carries any status bit of mask 47 it is reset as a fresh
                ' request: new method, page counters and direct pages cleared, per-loader done
                ' flags removed, state UNHANDLED.
                If oFound.isPartlySetStat(CType(47, IsDefs.eLdStat)) Then
                    oFound.reqMethod = oDocEty.reqMethod
                    oFound.pgMax = 0
                    oFound.clearPgDone()
                    oFound.clearPgDirect()
                    oFound.addPgDirectsOf(oDocEty)
                    oFound.unsetStat(IsDefs.eLdStat.DONE_DE)
                    oFound.unsetStat(IsDefs.eLdStat.DONE_IS)
                    oFound.unsetStat(IsDefs.eLdStat.DONE_OPS)
                    oFound.loadStat = IsDefs.eLdStat.UNHANDLED
                Else
                    ' A pure DC_CHECK request leaves a stored entry unchanged; any other request
                    ' ORs its method into it, adds its direct pages and clears DONE_DE, DONE_IS
                    ' and DONE_OPS so those loaders take the entry up again.
                    If oDocEty.reqMethod = DownloadDocument.eDocRequestMethod.DC_CHECK Then
                    Else
                        oFound.reqMethod = oFound.reqMethod Or oDocEty.reqMethod
                        oFound.addPgDirectsOf(oDocEty)
                        oFound.unsetStat(IsDefs.eLdStat.DONE_DE)
                        oFound.unsetStat(IsDefs.eLdStat.DONE_IS)
                        oFound.unsetStat(IsDefs.eLdStat.DONE_OPS)
                    End If
                End If
                oRet = oFound
            Else
                oDocEty.setStat(IsDefs.eLdStat.UNHANDLED)
                loadData.addToLoadlist(oDocEty)
                oRet = oDocEty
            End If
            ' A document the cache reports as complete is flagged DONE_SUCCESS_LOAD so it finishes
            ' without loading.
            If iDocState = IsDefs.IStatusCode.DC_COMPLETE Then
                oRet.setStat(IsDefs.eLdStat.DONE_SUCCESS_LOAD)
            End If
            ' Stamped with the current boost, so a later request ranks above earlier ones.
            setTimedPatBoost(oRet)
            oRet.pgCnt = iPgCnt
            If oRet.isSetStat(IsDefs.eLdStat.DONE_SUCCESS_LOAD) Then
                ' A new entry is finished directly as success; a stored one goes through
                ' checkPatDone so active loaders can still hold it back.
                If oFound Is Nothing Then
                    cancelDownload(oRet, IsDefs.eLdStat.DONE_SUCCESS)
                Else
                    Dim bSuccess As Boolean = False
                    checkPatDone(oRet, bSuccess, True)
                End If
            End If
        Finally
            loadData.ungetReadOnlyLoadList(oLoadItms)
            loadData.ungetReadOnlyDoneList(oDoneItms)
        End Try
        Return oRet
    End Function
    ''' <summary>
    ''' Single requests also go through the queue and the start thread; startListDownload handles
    ''' one entry without the bulk progress display.
    ''' </summary>
    Public Sub startSingleDownload(ByRef oDocEty As DownloadDocument)
        Dim oLs As Dictionary(Of String, ILoadListItem) = New Dictionary(Of String, ILoadListItem)
        oLs.Add(oDocEty.getUniqueKey, oDocEty)
        Me.startDownload(oLs, Nothing)
    End Sub
    Private Sub startListDownload(ByVal oNewEntries As Dictionary(Of String, Download.ILoadListItem))
        Dim bMultEdit As Boolean
        Dim oTgt As DownloadDocument
        Dim oLockedList As IDictionary(Of String, ILoadListItem)
        Try
            'Wait until the startList method is not used
            'Checks for switching from different startLists
            Me.m_oCsAddRemoveItems.WaitOne()

            'Switches the items that have the same destination ...
            Thread.Sleep(100)
            ' A single entry is merged and shown, and Exit Sub still runs the Finally block, which
            ' updates counts, wakes the refresh thread and releases the mutex.
            If oNewEntries.Count = 1 Then
                For Each oEty As DownloadDocument In oNewEntries.Values
                    oTgt = handleNewDocEty(oEty)
                    Me.downloadGui.updateDocEntry(oTgt)
                    Exit Sub
                Next
            End If
            downloadGui.bringToFront()
            ' Locking the progress display makes updateLoadCounts return early until the batch is
            ' done.
            downloadGui.setDocProgressLocked(True)
            Dim oList As New List(Of ILoadListItem)
            Dim lIdx As Integer = 0
            downloadGui.startListMultiEdit()
            If oNewEntries.Count > 0 Then
                m_lStatistic_DocRemoved = 0

                bMultEdit = True

                downloadGui.setDocProgress(lIdx, oNewEntries.Count, "Adding Documents", True)
                ' The load list stays locked while merging, but is released for 50 ms after every
                ' 50 entries so other threads can reach it. Example: 120 entries report progress
                ' at 10, 20, … 120 and release the lock after 50 and 100.
                oLockedList = loadData.CRIT_getLockedLoadList()

                For Each oEty As DownloadDocument In oNewEntries.Values
                    oList.Add(handleNewDocEty(oEty))
                    lIdx += 1
                    If lIdx Mod 10 = 0 Then
                        downloadGui.setDocProgress(lIdx, oNewEntries.Count, "", True)
                    End If
                    If lIdx Mod 50 = 0 Then
                        loadData.CRIT_unlockLoadList(oLockedList)
                        Thread.Sleep(50)
                        oLockedList = loadData.CRIT_getLockedLoadList()
                    End If
                Next
                loadData.CRIT_unlockLoadList(oLockedList)
                downloadGui.setDocProgress(lIdx, oNewEntries.Count, "", True)
            End If
            downloadGui.updateDocEntries(oList)
            downloadGui.endListMultiEdit()

            Me.downloadGui.setDocProgressLocked(False)
        Finally
            updateLoadCounts()
            ' Unless closing, clears the shared cancel event so both worker threads go on
            ' waiting for work after this batch.
            If m_bClosing = False Then m_oEVENTCANCEL.Reset()
            recheckLoad()
            Me.m_oCsAddRemoveItems.ReleaseMutex()
        End Try
    End Sub
    ''' <summary>
    ''' Builds the stored key from the four parts; an unknown key does nothing.
    ''' </summary>
    Public Sub cancelDownloadCcDocnoKd(ByVal sCc As String, ByVal sDocNo As String, ByVal sKd As String, ByVal lCacheId As Integer, ByVal lSetToStat As IsDefs.eLdStat)
        Dim oEty As DownloadDocument
        oEty = loadData.getItem(DownloadDocument.buildUniqueKey(sCc, sDocNo, sKd, lCacheId))
        If oEty IsNot Nothing Then
            cancelDownload(oEty, lSetToStat)
        End If
    End Sub
    ''' <summary>
    ''' Falls back to the passed object when the key is not stored, as long as it is a
    ''' DownloadDocument.
    ''' </summary>
    Public Overrides Sub cancelDownload(ByVal oPat As ILoadListItem, ByVal lSetToStat As IsDefs.eLdStat)
        Dim oLdr As BaseDownload
        Dim lLastRemove As Long
        Dim oDocEty As DownloadDocument
        oDocEty = loadData.getItem(oPat.getUniqueKey)
        If oDocEty Is Nothing Then
            If TypeOf oPat Is DownloadDocument Then
                oDocEty = CType(oPat, DownloadDocument)
            End If
        End If
        If oDocEty IsNot Nothing Then
            ' A finishing status other than DONE_SUCCESS drops the per-loader sub data, such as
            ' the IsLoadItem that checkPatDone reads.
            If (lSetToStat And IsDefs.eLdStat.DONE_FINISHSTATS) > 0 And lSetToStat <> IsDefs.eLdStat.DONE_SUCCESS Then
                oDocEty.dropSubData()
            End If
        End If
        ' Base class first, then every registered loader, so each one stops its own work on the
        ' entry.
        MyBase.cancelDownload(oPat, lSetToStat)
        For Each oLdr In m_oLoaders.Keys
            oLdr.cancelDownload(oPat, lSetToStat)
        Next
        If m_oDwnldGui IsNot Nothing Then
            ' Auto-removed entries leave loadData but are counted in m_lStatistic_DocRemoved so
            ' the done total still includes them; none of this runs while no GUI exists.
            If m_oDwnldGui.isInAutoRemove(lSetToStat) Then
                m_lStatistic_DocRemoved += 1

                loadData.delete(oPat)
                updateLoadCounts()
            End If
            m_oDwnldGui.updateDocEntry(oPat)
        End If
        If oDocEty IsNot Nothing Then
            ' lLastRemove is never assigned, so the not-found status goes out with 0.
            If lSetToStat <> IsDefs.eLdStat.DONE_SUCCESS Then
                m_oEvntMng.RaiseDocStatusChanged(oDocEty.cc, oDocEty.docno, oDocEty.kd, IsDefs.IStatusCode.OS_NOTFOUND, lLastRemove)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Only signals; the auto-reset event merges repeated calls into one startLoaders pass on the
    ''' refresh thread.
    ''' </summary>
    Private Sub recheckLoad()
        m_oEVENTRECHECK.Set()
    End Sub
    ''' <summary>
    ''' Creates the GUI on first use, including after gotoBackground dropped it, and moves the event
    ''' handlers onto its event manager.
    ''' </summary>
    Public ReadOnly Property downloadGui() As GUI.GuiInterface
        Get
            If m_oDwnldGui Is Nothing Then
                m_oDwnldGui = New GUI.GuiInterface
                m_oGuiEvents = m_oDwnldGui.guiEvents
            End If
            Return m_oDwnldGui
        End Get
    End Property
    Public Function showForm(Optional ByRef hwnd As Integer = 0) As Boolean
        ' Showing a hidden form first clears the done list and both statistics, so the counts
        ' start from zero for the new session.
        If downloadGui.visible = False Then
            loadData.clearDone()
            m_lStatistic_PageLoad = 0
            m_lStatistic_DocRemoved = 0
        End If
        downloadGui.visible = True

        updateLoadCounts()
    End Function

    Public Sub setFormState(ByVal lState As System.Windows.Forms.FormWindowState)
        downloadGui.setFormState(lState)
    End Sub
    ''' <summary>
    ''' initLoaders without force returns the existing set or builds it when missing. An empty load
    ''' list returns False without calling any loader.
    ''' </summary>
    Private Function startLoaders() As Boolean
        Dim bRet As Boolean = False
        Dim oLoaders As SortedDictionary(Of BaseDownload, Integer) = initLoaders()
        Dim oRdOnLst As IDictionary(Of String, ILoadListItem)
        If oLoaders Is Nothing Then
            Return False
        End If
        If loadData.getLoadCount = 0 Then
            Return False
        End If
        oRdOnLst = loadData.getReadOnlyLoadList
        Try
            For Each oLdr As BaseDownload In oLoaders.Keys
                ' Every loader receives the same read-only list; the result is True when at least
                ' one of them started work.
                If CType(oLdr, Download.BaseLoadingDownload).startDownload(oRdOnLst, downloadGui) Then bRet = True
            Next
        Finally
            loadData.ungetReadOnlyLoadList(oRdOnLst)
        End Try
        Return bRet
    End Function

    'Only works if given entry is round
    Private Sub setStartDocLoad(ByVal oDocEty As DownloadDocument, ByRef pgMax As Integer)
        Dim oLoadEty As DownloadDocument
        oLoadEty = loadData.getItem(oDocEty.getUniqueKey)
        If oLoadEty IsNot Nothing Then
            oLoadEty.pgMax = pgMax
            downloadGui.updateDocEntry(oLoadEty)
        End If
    End Sub
    Public Sub listClick(ByVal oItm As DownloadDocument)
        boostPat(oItm.cc, oItm.docno, oItm.kd, oItm.cacheId)
    End Sub

    Public Sub boostPat(ByVal sCc As String, ByVal sDocNo As String, ByVal sKd As String, ByVal chId As Integer, Optional ByVal iPgNo As Integer = 0)
        Dim oDocEty As DownloadDocument
        ' With OM_AUTOLOAD and a positive page, a fresh entry for just that page is queued through
        ' directDownload; it gets its own boost when handleNewDocEty processes it.
        If oFlags.isSet(ComInterface.eFlags.OM_AUTOLOAD) And iPgNo > 0 Then
            oDocEty = New DownloadDocument
            oDocEty.cc = sCc
            oDocEty.docno = sDocNo
            oDocEty.kd = sKd
            oDocEty.cacheId = chId
            directDownload(oDocEty, iPgNo)
        End If
        ' The stored entry, if one exists, is boosted; setTimedPatBoost ignores Nothing.
        oDocEty = loadData.getItem(DownloadDocument.buildUniqueKey(sCc, sDocNo, sKd, chId))
        setTimedPatBoost(oDocEty, iPgNo)
        recheckLoad()
    End Sub
    ''' <summary>
    ''' The page boost and the document boost use the same time stamp.
    ''' </summary>
    Public Sub setTimedPatBoost(ByVal oDocEty As DownloadDocument, Optional ByVal iPgNo As Integer = 0)
        If oDocEty Is Nothing Then Exit Sub
        Dim lcBoost = lCurrentTimedBoost()
        If iPgNo > 0 Then
            oDocEty.boostPg(iPgNo, lcBoost)
        End If
        oDocEty.boost = lcBoost
    End Sub
    ''' <summary>
    ''' Example: with Stopwatch.Frequency 10,000,000 the divisor is 1,000,000, so a timestamp of
    ''' 123,400,000 gives 123.
    ''' </summary>
    Private Function lCurrentTimedBoost() As Integer
        ' Boosts grow by one every 100 ms, so a later request outranks an earlier one. The
        ' value is taken from the high-resolution timestamp, which does not wrap.
        Return CInt(System.Diagnostics.Stopwatch.GetTimestamp() \ (System.Diagnostics.Stopwatch.Frequency \ 10))
    End Function
    ''' <summary>
    ''' Requests only the given page with the DC_PREPARE_NOS method and queues it like any single
    ''' download.
    ''' </summary>
    Private Sub directDownload(ByVal oDocEty As DownloadDocument, ByVal iPgNo As Integer)
        oDocEty.reqMethod = DownloadDocument.eDocRequestMethod.DC_PREPARE_NOS
        oDocEty.addPgDirect(iPgNo)
        Me.startSingleDownload(oDocEty)
    End Sub
    Public Sub setPgDone(ByVal oDocEty As DownloadDocument, ByRef pgno As Integer)
        oDocEty.addPgDone(pgno)
        downloadGui.updateDocEntry(oDocEty)
    End Sub

    ''' <summary>
    ''' False whenever no GUI exists, even if a loader is still active; otherwise True as soon as
    ''' one loader reports isDwnldActive.
    ''' </summary>
    Public ReadOnly Property isWorking() As Boolean
        Get
            If m_oDwnldGui Is Nothing Then Return False
            If m_oLoaders Is Nothing Then Return False
            For Each oLd As BaseLoadingDownload In m_oLoaders.Keys
                If oLd.isDwnldActive = True Then Return True
            Next
            Return False
        End Get
    End Property

    ''' <summary>
    ''' gIsWorking is cleared only when isWorking is False, so a loader still downloading keeps it
    ''' raised.
    ''' </summary>
    Private Sub setDwnldEnd()
        If isWorking = True Then Exit Sub
        gIsWorking = False
    End Sub
    ''' <summary>
    ''' Under the add/remove mutex, so no half-added batch remains: every entry is cancelled as
    ''' FAILED, both lists are emptied and the GUI is hidden and dropped. The closed event is raised
    ''' after the mutex is released.
    ''' </summary>
    Public Sub gotoBackground()
        Me.m_oCsAddRemoveItems.WaitOne()
        Try
            cancelDownload(IsDefs.eLdStat.DONE_FAILED)
            loadData.clear()
            loadData.clearDone()
            If m_oDwnldGui IsNot Nothing Then
                m_oDwnldGui.visible = False
                m_oDwnldGui = Nothing
            End If
            setDwnldEnd()
        Finally
            Me.m_oCsAddRemoveItems.ReleaseMutex()
        End Try
        interfaceEvents.RaiseVB6IFFORMCLOSED()
    End Sub

    ''' <summary>
    ''' Empties the load list, resets a visible form, rebuilds the loader set by force and restarts
    ''' the refresh thread if it has ended.
    ''' </summary>
    Private Sub resetDwnldMng()
        loadData.clear()
        If downloadGui.visible Then
            downloadGui.resetForm()
            downloadGui.setDocProgress(0, 1, "", True)
        End If
        initLoaders(True)
        initThreads()
    End Sub
    ''' <summary>
    ''' Returns False while any active loader still handles the entry; otherwise it settles the
    ''' final status and returns True, with the outcome in bSuccessful.
    ''' </summary>
    Public Function checkPatDone(ByRef opat As DownloadDocument, Optional ByRef bSuccessful As Boolean = False, Optional ByVal bRaiseAllStatis As Boolean = False) As Boolean
        If checkPatDoneLoaders(opat) Then
        Else
            Return False
        End If
        Dim bFailCanceled As Boolean = False
        ' A prepare-method request counts as done only with DONE_SUCCESS_LOAD; without it the
        ' entry fails.
        If opat.isPartlySetMethod(DownloadDocument.eDocRequestMethod.DC_PREPARE_METHODS) Then
            If opat.isSetStat(IsDefs.eLdStat.DONE_SUCCESS_LOAD) Then
            Else
                cancelDownload(opat, IsDefs.eLdStat.DONE_FAILED)
                bFailCanceled = True
            End If
        End If
        'Check if preapre is Okay!
        If opat.isSetStat(IsDefs.eLdStat.DONE_FAILED) = False Then
            ' An IS-prepare request also needs DONE_IS_PREP and an IsLoadItem, looked up first
            ' under IsPrepDownload's id and then under IsDownload's, whose server is not marked
            ' down. Example: DONE_IS_PREP set but imgSrvStat IS_SERVERDOWN gives FAILED,
            ' bSuccessful False and a return of True.
            If opat.isPartlySetMethod(DownloadDocument.eDocRequestMethod.DC_ISPREPARE_METHODS) Then
                If opat.isSetStat(IsDefs.eLdStat.DONE_IS_PREP) Then
                    'Es darf garkeine Error auftreten.. die Seite muss fertig sein
                    Dim oIsLd As IsLoadItem
                    oIsLd = opat.getSubData(Download.Is.Prepare.IsPrepDownload.iGlobalId)
                    If oIsLd Is Nothing Then oIsLd = opat.getSubData(IsDownload.iGlobalId)
                    If oIsLd Is Nothing Then
                        cancelDownload(opat, IsDefs.eLdStat.DONE_FAILED)
                        bFailCanceled = True
                    Else
                        If oIsLd.imgSrvStat = IsLoadItem.eImgSrvStat.IS_SERVERDOWN Then
                            cancelDownload(opat, IsDefs.eLdStat.DONE_FAILED)
                            bFailCanceled = True
                        End If
                    End If
                Else
                    cancelDownload(opat, IsDefs.eLdStat.DONE_FAILED)
                    bFailCanceled = True
                End If
            End If
        End If
        If opat.isSetStat(IsDefs.eLdStat.DONE_FAILED) = False Then
            cancelDownload(opat, IsDefs.eLdStat.DONE_SUCCESS)
            bSuccessful = True
        Else
            ' bFailCanceled records that FAILED was already sent above, so it is not sent a second
            ' time.
            If bFailCanceled = False Then cancelDownload(opat, IsDefs.eLdStat.DONE_FAILED)
            bSuccessful = False
        End If
        If bRaiseAllStatis Then
            raiseEndStatis(opat)
        End If
        Return True
    End Function
    ''' <summary>
    ''' A status of 0 is replaced by the cache's document status; iStat is never assigned, so 0 goes
    ''' out as the second value.
    ''' </summary>
    Private Sub raiseEndStatis(ByVal oDocEty As DownloadDocument, Optional ByVal iDcStat As Integer = 0)
        Dim iStat As Integer
        If iDcStat = 0 Then
            Dim oCache As common.ImgDwnldCache
            oCache = getCache(oDocEty.cacheId)
            iDcStat = oCache.GetDocStatus(oDocEty.cc, oDocEty.docno, oDocEty.kd, 0)
        End If
        m_oEvntMng.RaiseDocStatusChanged(oDocEty.cc, oDocEty.docno, oDocEty.kd, iDcStat, iStat)
    End Sub
    ''' <summary>
    ''' With no loader set the entry counts as finished. And evaluates both operands, so doesHandle
    ''' and isActive are both called for every loader.
    ''' </summary>
    Public Function checkPatDoneLoaders(ByVal oPat As DownloadDocument) As Boolean
        If m_oLoaders Is Nothing Then Return True
        For Each oLoader As BaseDownload In m_oLoaders.Keys
            If oLoader.doesHandle(oPat) And oLoader.isActive = True Then
                Return False
            End If
        Next
        Return True
    End Function
    ''' <summary>
    ''' Skipped while a batch holds the progress lock. The done count is the done list plus
    ''' auto-removed entries, and the total adds the load list. Paused entries count neither as done
    ''' nor as partial; finished ones add one each; running ones add pgDoneCount/pgMax.
    ''' </summary>
    Private Sub updateLoadCounts()
        Dim iCnt As Integer = 0
        Dim iDone As Integer = 0
        Dim dPgDne As Double = 0
        Dim oList As IDictionary(Of String, ILoadListItem)
        Dim oEnum As IEnumerator(Of KeyValuePair(Of String, ILoadListItem))
        Dim oItm As KeyValuePair(Of String, ILoadListItem)
        Dim oLdItm As DownloadDocument
        If downloadGui.docProgressLocked = True Then Exit Sub
        iDone = loadData.getDoneCount + m_lStatistic_DocRemoved
        iCnt = iDone + loadData.getLoadCount
        oList = loadData.getReadOnlyLoadList()
        oEnum = oList.GetEnumerator
        While oEnum.MoveNext
            oItm = oEnum.Current
            oLdItm = oItm.Value
            If oLdItm IsNot Nothing Then
                If oLdItm.isSetStat(IsDefs.eLdStat.DONE_PAUSED) Then
                Else
                    If oLdItm.isPartlySetStat(IsDefs.eLdStat.DONE_FINISHSTATS) Then
                        iDone += 1
                    Else
                        If oLdItm.loadStat <> IsDefs.eLdStat.UNHANDLED Then
                            If oLdItm.pgMax > 0 Then
                                dPgDne += oLdItm.pgDoneCount / oLdItm.pgMax
                            End If
                        End If
                    End If
                End If
            End If
        End While
        loadData.ungetReadOnlyLoadList(oList)

        ' Example: 3 in the done list, 1 removed and two loading, one finished and one with 5 of
        ' 20 pages, gives done 5, total 6 and progress 5.25.
        dPgDne += iDone

        downloadGui.updatePgLoad(m_lStatistic_PageLoad)
        downloadGui.updateDocLoad(dPgDne, iDone, iCnt)
    End Sub
    Private Sub THREAD_RefreshLoader()
        Dim oHands(1) As WaitHandle
        oHands(0) = m_oEVENTRECHECK
        oHands(1) = m_oEVENTCANCEL
        Try
            While True
                ' WaitAny returns the lowest signalled index, so a pending recheck runs before the
                ' cancel; the manual-reset cancel is still set on the next wait and ends the loop.
                If oHands(WaitHandle.WaitAny(oHands)) Is m_oEVENTCANCEL Then
                    ' The reference is cleared so initThreads will start a new refresh thread.
                    m_oThreadRecheck = Nothing
                    Exit Sub
                End If
                If startLoaders() = False Then
                    If isWorking = False Then setDwnldEnd()
                End If
            End While
        Catch ex As Threading.ThreadAbortException
            m_oThreadRecheck = Nothing
        End Try
    End Sub
    Public Sub THREAD_StartListDownload()
        Dim iRetWait As Long
        Dim oHands(1) As WaitHandle
        oHands(0) = m_oEVENTSTARTDWNLD
        oHands(1) = m_oEVENTCANCEL
        Dim oDwnlds As Dictionary(Of String, ILoadListItem)
        Try
            While True
                iRetWait = WaitHandle.WaitAny(oHands)
                If oHands(iRetWait) Is m_oEVENTCANCEL Then
                    m_oThreadStart = Nothing
                    Exit Sub
                End If
                ' The queue is drained fully on each wake because several Set calls may have
                ' merged into one signal.
                While m_oNextPatLsts.Count > 0
                    oDwnlds = m_oNextPatLsts.Dequeue
                    startListDownload(oDwnlds)
                End While
            End While
        Catch ex As Threading.ThreadAbortException
            m_oThreadStart = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' When auto-remove is switched on for a status, done entries that already carry any of its
    ''' bits are removed at once; switching it off changes nothing here.
    ''' </summary>
    Private Sub m_oGuiEvents_AutoRemoveStat(ByVal lStat As IsDefs.eLdStat, ByVal bYes As Boolean) Handles m_oGuiEvents.AutoRemoveStat
        Dim oLst As IDictionary(Of String, ILoadListItem)
        Dim oItm As KeyValuePair(Of String, ILoadListItem)
        Dim oDocEty As DownloadDocument
        Dim oRemoveList As List(Of ILoadListItem)
        If bYes = True Then
            oRemoveList = New List(Of ILoadListItem)
            oLst = loadData.getReadOnlyDoneList
            For Each oItm In oLst
                oDocEty = oItm.Value
                If oDocEty.isPartlySetStat(lStat) = True Then
                    oRemoveList.Add(oDocEty)
                End If
            Next
            ' Deleted while the read-only done list is still held, and released afterwards.
            loadData.delete(oRemoveList)
            loadData.ungetReadOnlyDoneList(oLst)
            If m_oDwnldGui IsNot Nothing Then m_oDwnldGui.updateDocEntries(oRemoveList)
        End If
    End Sub

    Private Sub m_oGuiEvents_RequestBoost(ByVal oKeys As List(Of String)) Handles m_oGuiEvents.RequestBoost
        Dim oDocEty As DownloadDocument
        For Each sKey As String In oKeys
            oDocEty = loadData.getItem(sKey)
            If oDocEty IsNot Nothing Then
                ' Boosts each known key with page 0, so only the document boost changes.
                boostPat(oDocEty.cc, oDocEty.docno, oDocEty.kd, oDocEty.cacheId, 0)
            End If
        Next
    End Sub

    Private Sub m_oGuiEvents_RequestAllEndLoad(ByVal lStat As Global.QualeVo.IsDefs.eLdStat) Handles m_oGuiEvents.RequestAllEndLoad
        cancelDownload(lStat)
    End Sub

    ''' <summary>
    ''' getItemFromAnywhere finds the key in the load or the done list; the GUI list is batched only
    ''' for more than one key.
    ''' </summary>
    Private Sub m_oGuiEvents_RequestEndLoad(ByVal oKeys As System.Collections.Generic.List(Of String), ByVal lStat As Global.QualeVo.IsDefs.eLdStat) Handles m_oGuiEvents.RequestEndLoad
        Dim oDocEty As DownloadDocument
        If oKeys.Count > 1 Then
            notifyStartMultiEdit()
        End If
        For Each sKey As String In oKeys
            oDocEty = loadData.getItemFromAnywhere(sKey)
            If oDocEty IsNot Nothing Then
                cancelDownload(oDocEty, lStat)
            End If
        Next
        If oKeys.Count > 1 Then
            notifyEndMultiEdit()
        End If
    End Sub
    Public Sub raise_AbortLoading()
        cancelDownload(IsDefs.eLdStat.DONE_CANCELED)
    End Sub
    ''' <summary>
    ''' If a loader is still active, asks for confirmation with language text 2098; No keeps the
    ''' window open through bCancel. Otherwise everything goes to the background.
    ''' </summary>
    Private Sub m_oGuiEvents_RequestExit(ByRef bCancel As Boolean) Handles m_oGuiEvents.RequestExit
        If dwnldManager.isWorking Then
            If Common.MessageBox.MBox(Language.getTxt(2098), CType(36, Common.MessageBox.SipmboxStyle), "", "", 0, 0) = Common.MessageBox.SipmboxStyle.vbNo Then
                bCancel = True
                Exit Sub
            End If
        End If

        bCancel = False
        gotoBackground()
    End Sub

    ''' <summary>
    ''' Batches GUI list updates only when more than one entry changes.
    ''' </summary>
    Private Sub continueDownload(ByVal oList As List(Of ILoadListItem))
        If oList.Count > 1 Then
            notifyStartMultiEdit()
        End If
        For Each oItm As DownloadDocument In oList
            continueDownload(oItm)
        Next
        If oList.Count > 1 Then
            notifyEndMultiEdit()
        End If
    End Sub
    ''' <summary>
    ''' Entries that are not paused are ignored; paused ones lose the flag and move back into the
    ''' load list.
    ''' </summary>
    Private Sub continueDownload(ByVal oDocEty As DownloadDocument)
        If oDocEty.isSetStat(IsDefs.eLdStat.DONE_PAUSED) Then
            oDocEty.unsetStat(IsDefs.eLdStat.DONE_PAUSED)
            loadData.makeUndone(oDocEty)
            downloadGui.updateDocEntry(oDocEty)
        End If
    End Sub

    ''' <summary>
    ''' Only keys found in the done list with DONE_PAUSED set are resumed; counts and the refresh
    ''' thread are touched only when at least one was.
    ''' </summary>
    Private Sub m_oGuiEvents_RequestContinue(ByVal oKeys As List(Of String)) Handles m_oGuiEvents.RequestContinue
        Dim oDocEty As DownloadDocument
        Dim oDoneLst As IDictionary(Of String, ILoadListItem)
        oDoneLst = loadData.getReadOnlyDoneList
        Dim oList As New List(Of ILoadListItem)
        'Suche die items und setze sie in den Continue-Modus!
        For Each sKey As String In oKeys
            If oDoneLst.ContainsKey(sKey) Then
                oDocEty = oDoneLst.Item(sKey)
                If oDocEty.isSetStat(IsDefs.eLdStat.DONE_PAUSED) Then
                    oList.Add(oDoneLst.Item(sKey))
                End If
            End If
        Next
        continueDownload(oList)
        loadData.ungetReadOnlyDoneList(oDoneLst)
        If oList.Count > 0 Then
            updateLoadCounts()
            recheckLoad()
        End If
    End Sub
    ''' <summary>
    ''' Same as RequestContinue, but over every paused entry in the done list.
    ''' </summary>
    Private Sub m_oGuiEvents_RequestAllContinue() Handles m_oGuiEvents.RequestAllContinue
        Dim oDoneLst As IDictionary(Of String, ILoadListItem)
        Dim oDocEty As DownloadDocument
        Dim oItm As KeyValuePair(Of String, ILoadListItem)
        oDoneLst = loadData.getReadOnlyDoneList
        Dim oList As New List(Of ILoadListItem)
        'Suche die items und setze sie in den Continue-Modus!
        For Each oItm In oDoneLst
            oDocEty = oItm.Value
            If oDocEty.isSetStat(IsDefs.eLdStat.DONE_PAUSED) Then
                oList.Add(oDocEty)
            End If
        Next
        continueDownload(oList)
        loadData.ungetReadOnlyDoneList(oDoneLst)
        If oList.Count > 0 Then
            updateLoadCounts()
            recheckLoad()
        End If
    End Sub
    ''' <summary>
    ''' Only done entries that pass canReload are reset and moved back into the load list.
    ''' </summary>
    Private Sub m_oGuiEvents_RequestReload(ByVal oKeys As List(Of String)) Handles m_oGuiEvents.RequestReload
        Dim oDoneLst As IDictionary(Of String, ILoadListItem)
        Dim oDocEty As DownloadDocument
        oDoneLst = loadData.getReadOnlyDoneList
        Dim oList As New ArrayList
        'Suche die items und setze sie in den Continue-Modus!
        For Each sKey As String In oKeys
            If oDoneLst.ContainsKey(sKey) Then
                oDocEty = oDoneLst.Item(sKey)
                If canReload(oDocEty) Then
                    oList.Add(oDocEty)
                End If
            End If
        Next
        Me.reload(oList)
        loadData.ungetReadOnlyDoneList(oDoneLst)
        If oList.Count > 0 Then
            updateLoadCounts()
            recheckLoad()
        End If
    End Sub
    ''' <summary>
    ''' With bSelected the keys come from the Tag of the selected ListView items and only the done
    ''' list is searched; otherwise every reloadable entry in both lists is taken. Both lists are
    ''' released afterwards.
    ''' </summary>
    Private Sub m_oGuiEvents_RequestAllReload(ByVal bSelected As Boolean) Handles m_oGuiEvents.RequestAllReload
        Dim oDocEty As DownloadDocument
        Dim oLoadLst As IDictionary(Of String, ILoadListItem)
        Dim oDoneLst As IDictionary(Of String, ILoadListItem)
        oLoadLst = loadData.getReadOnlyLoadList
        oDoneLst = loadData.getReadOnlyDoneList
        Dim oList As New ArrayList

        If bSelected Then
            For Each oLvItm As System.Windows.Forms.ListViewItem In downloadGui.oPatentList.SelectedItems
                Dim sUniqueKey As String = oLvItm.Tag
                oDocEty = Nothing
                If oDoneLst.ContainsKey(sUniqueKey) Then
                    oDocEty = CType(oDoneLst(sUniqueKey), DownloadDocument)
                End If
                If oDocEty IsNot Nothing Then
                    If canReload(oDocEty) Then oList.Add(oDocEty)
                End If
            Next
        Else
            For Each oItm As KeyValuePair(Of String, ILoadListItem) In oLoadLst
                oDocEty = oItm.Value
                If canReload(oDocEty) Then
                    oList.Add(oDocEty)
                End If
            Next
            For Each oItm As KeyValuePair(Of String, ILoadListItem) In oDoneLst
                oDocEty = oItm.Value
                If canReload(oDocEty) Then
                    oList.Add(oDocEty)
                End If
            Next
        End If
        Me.reload(oList)
        loadData.ungetReadOnlyLoadList(oLoadLst)
        loadData.ungetReadOnlyDoneList(oDoneLst)
        If oList.Count > 0 Then
            updateLoadCounts()
            recheckLoad()
        End If
    End Sub

    ''' <summary>
    ''' Reloadable means loadable by canBeLoaded and marked FAILED or CANCELED. Example: a failed DE
    ''' entry with kd D1 is not reloadable.
    ''' </summary>
    Private Function canReload(ByVal oDocEty As DownloadDocument) As Boolean
        Dim sReason As String = ""
        Return canBeLoaded(oDocEty, sReason) And (oDocEty.isSetStat(IsDefs.eLdStat.DONE_FAILED) Or oDocEty.isSetStat(IsDefs.eLdStat.DONE_CANCELED))
    End Function
    ''' <summary>
    ''' Resets state, done pages, page maximum and details, then moves the entry back into the load
    ''' list.
    ''' </summary>
    Private Function reload(ByVal oDocEty As DownloadDocument) As Boolean
        If canReload(oDocEty) = False Then
            Return False
        Else
            oDocEty.loadStat = IsDefs.eLdStat.UNHANDLED
            oDocEty.clearPgDone()
            oDocEty.pgMax = 0
            oDocEty.details = ""
            downloadGui.updateDocEntry(oDocEty)
            loadData.makeUndone(oDocEty)
            Return True
        End If
    End Function
    ''' <summary>
    ''' Every entry is reset first and the whole list is moved back in one makeUndone call; the
    ''' callers have already filtered with canReload, so the check inside passes.
    ''' </summary>
    Private Function reload(ByVal oLst As ArrayList) As Boolean
        Dim oDocEty As DownloadDocument
        If oLst.Count > 1 Then
            downloadGui.startListMultiEdit()
        End If
        For Each oDocEty In oLst
            If canReload(oDocEty) = False Then
                Return False
            Else
                oDocEty.loadStat = IsDefs.eLdStat.UNHANDLED
                oDocEty.clearPgDone()
                oDocEty.pgMax = 0
                oDocEty.details = ""
                downloadGui.updateDocEntry(oDocEty)
            End If
        Next
        If oLst.Count > 1 Then
            downloadGui.endListMultiEdit()
        End If
        loadData.makeUndone(oLst)
        Return True
    End Function
    ''' <summary>
    ''' Forwards to the GUI only if it exists, so no window is created just to batch updates.
    ''' </summary>
    Public Overrides Sub notifyStartMultiEdit()
        If m_oDwnldGui IsNot Nothing Then
            m_oDwnldGui.startListMultiEdit()
        End If
    End Sub
    Public Overrides Sub notifyEndMultiEdit()
        If m_oDwnldGui IsNot Nothing Then
            m_oDwnldGui.endListMultiEdit()
        End If
    End Sub
End Class
