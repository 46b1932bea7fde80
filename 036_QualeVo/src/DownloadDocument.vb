' Tracks the download state of one patent document for a loading queue: status flags,
' request-method flags, a boost value, per-page done and directly-requested sets, per-page boosts,
' and sub-data attached by loader id. Page completion lives in a locked hashtable. Entries are set
' explicitly by addPgDone or filled lazily from the image cache the first time pgDone asks about a
' page. pgDoneCount and getLoadProgress count only the true entries against pgMax. The unique key
' combines cc, docno, kd and cacheId and is cached on first read, so those values must be final
' before getUniqueKey is first used.
Imports QualeVo.Download
Friend Class DownloadDocument
    Inherits BasicPatentDocument
    Implements ILoadListItem

    '---------------------------------------------------------------------------
    '   ATTRIBUTES
    '---------------------------------------------------------------------------   
    Public pgMax As Integer
    Public pgCnt As Integer
    Public tagNo As Integer
    Public tagStr As String
    Public details As String = ""
    Public iBibPos As Integer
    Public iDscPos As Integer
    Public iClmPos As Integer
    Public iFigPos As Integer
    Public iRepPos As Integer

    '---------------------------------------------------------------------------
    '   ATTRIBUTES : PROPERTIES
    '---------------------------------------------------------------------------
    Private m_sUniqueKey As String = ""                 ' cached for speed
    ''' <summary>
    ''' The key cached by getUniqueKey is not rebuilt when this changes, so set it before the first
    ''' key read.
    ''' </summary>
    Public Property cacheId() As Integer
        Get
            Return m_iCacheId
        End Get
        Set(ByVal value As Integer)
            m_iCacheId = value
        End Set
    End Property : Private m_iCacheId As Integer
    Private m_iStat As IsDefs.eLdStat                  ' the loading status of the entity
    Private m_iReqMethod As eDocRequestMethod       ' an attached loading job status
    Private m_lBoost As Integer                         ' the velocity boost for the entity
    Private m_bCacheChecked As Boolean              ' the document cache status was checked

    '-------------------------------------------------------  eDocRequestMethod
    Public Enum eDocRequestMethod
        DC_UNSET = &H0
        DC_CHECK = &H1
        DC_QUERY_ALL = &H2
        ''' <summary>
        ''' Combines DC_CHECK and DC_QUERY_ALL (1 Or 2 = 3).
        ''' </summary>
        DC_ISPREPARE_METHODS = &H3
        DC_PREPARE_FP = &H4
        DC_PREPARE_FIGS = &H8
        DC_PREPARE_OTHER = &H10
        ''' <summary>
        ''' Union of the three prepare bits: 4 + 8 + 16 = 0x1C.
        ''' </summary>
        DC_PREPARE_ALL = &H1C
        DC_PREPARE_NOS = &H20
        ''' <summary>
        ''' DC_PREPARE_ALL plus DC_PREPARE_NOS: 0x1C + 0x20 = 0x3C.
        ''' </summary>
        DC_PREPARE_METHODS = &H3C
    End Enum

    ''' <summary>
    ''' Maps page number to Boolean; False records a page that was checked against the cache and
    ''' found not available.
    ''' </summary>
    Private m_oDonePgs As New Collections.Hashtable
    ''' <summary>
    ''' Page numbers requested directly, kept without duplicates; all access locks the list itself.
    ''' </summary>
    Private m_oDirectPgs As New Collections.ArrayList
    Private m_oPgBoosts As New Collections.Hashtable
    ''' <summary>
    ''' Keyed by loader id; the entry at -1 survives the parameterless dropSubData.
    ''' </summary>
    Private m_oSubData As New Collections.Hashtable

    Public Function getLoadProgress() As Single
        ' Percent done, with numerator at least 1 and divisor at least 1: 3 done of pgMax 12 gives
        ' 300/12 = 25, while 0 done of 12 gives 1/12, never exactly zero.
        Return Math.Max(1, Convert.ToSingle(pgDoneCount) * 100.0) / Convert.ToSingle(Math.Max(pgMax, 1))
    End Function

    ''' <summary>
    ''' Returns Nothing both for a missing index and for a stored Nothing.
    ''' </summary>
    Public Function getSubData(ByVal iIndex As Integer) As Object
        If m_oSubData.ContainsKey(iIndex) Then
            Return m_oSubData(iIndex)
        Else
            Return Nothing
        End If
    End Function
    Public Function attachSubData(ByVal oData As Download.LoadItem) As Boolean
        Return attachSubData(oData, oData.loaderId)
    End Function
    ''' <summary>
    ''' Refuses to replace existing data: returns False and keeps the old value when the index
    ''' already holds something.
    ''' </summary>
    Public Function attachSubData(ByVal oData As Object, ByVal iIndex As Integer) As Boolean
        If getSubData(iIndex) Is Nothing Then
            m_oSubData.Add(iIndex, oData)
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Swaps in a fresh table, carrying over only the entry at index -1.
    ''' </summary>
    Public Sub dropSubData()
        Dim oData As Object
        oData = getSubData(-1)
        m_oSubData = New Collections.Hashtable
        If oData IsNot Nothing Then
            attachSubData(oData, -1)
        End If
    End Sub

    Public Sub dropSubData(ByVal oData As Download.LoadItem)
        dropSubData(oData.loaderId)
    End Sub

    Public Sub dropSubData(ByVal iIndex As Integer)
        If m_oSubData.ContainsKey(iIndex) Then
            m_oSubData.Remove(iIndex)
        End If
    End Sub

    ''' <summary>
    ''' True when any of the given bits is set; isSetStat instead needs all of them.
    ''' </summary>
    Public Function isPartlySetStat(ByVal lStat As IsDefs.eLdStat) As Boolean
        Return (loadStat And lStat) > 0
    End Function

    Public Function isSetStat(ByVal lStat As IsDefs.eLdStat) As Boolean
        Return (loadStat And lStat) = lStat
    End Function

    Public Sub setStat(ByVal lStat As IsDefs.eLdStat) Implements Download.ILoadListItem.setStat
        loadStat = loadStat Or lStat
    End Sub

    Public Sub unsetStat(ByVal lStat As IsDefs.eLdStat) Implements Download.ILoadListItem.unsetStat
        ' Masks out the given bits; for loadStat 0b0111 and lStat 0b0010 the mask ends in ...1101,
        ' leaving 0b0101.
        loadStat = loadStat And (Integer.MaxValue Xor lStat)
    End Sub

    Public Sub resetStat() Implements Download.ILoadListItem.resetStat
        loadStat = IsDefs.eLdStat.UNHANDLED
    End Sub

    Public Property loadStat() As IsDefs.eLdStat
        Get
            Return m_iStat
        End Get
        Set(ByVal value As IsDefs.eLdStat)
            m_iStat = value
        End Set
    End Property

    Public Function isPartlySetMethod(ByVal lMethod As eDocRequestMethod) As Boolean
        Return (reqMethod And lMethod) > 0
    End Function

    Public Function isSetMethod(ByVal lMethod As eDocRequestMethod) As Boolean
        Return (reqMethod And lMethod) = lMethod
    End Function

    Public Property reqMethod() As eDocRequestMethod
        Get
            Return m_iReqMethod
        End Get
        Set(ByVal value As eDocRequestMethod)
            m_iReqMethod = value
            ' Every assignment runs evalReqMethod after storing the new value.
            evalReqMethod()
        End Set
    End Property

    Private Sub evalReqMethod()
        ' nothing yet
    End Sub


    Public Property boost() As Integer Implements Download.ILoadListItem.boost
        Get
            Return m_lBoost
        End Get
        Set(ByVal value As Integer)
            m_lBoost = value
        End Set
    End Property

    Public Sub boostPg(ByVal iPgNo As Integer, ByVal iValue As Integer)
        If m_oPgBoosts.Contains(iPgNo) Then
            m_oPgBoosts.Item(iPgNo) = iValue
        Else
            m_oPgBoosts.Add(iPgNo, iValue)
        End If
    End Sub

    ''' <summary>
    ''' Pages never boosted report 0.
    ''' </summary>
    Public Function getPageBoost(ByVal iPgNo As Integer) As Integer
        If m_oPgBoosts.Contains(iPgNo) Then
            Return CInt(m_oPgBoosts.Item(iPgNo))
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Locks this list, then the other document's, while copying; addPgDirect re-enters this list's
    ''' lock on the same thread and drops duplicates.
    ''' </summary>
    Public Sub addPgDirectsOf(ByVal oDocEty As DownloadDocument)
        Dim iPgNo As Integer
        SyncLock m_oDirectPgs
            SyncLock oDocEty.m_oDirectPgs
                For Each iPgNo In oDocEty.m_oDirectPgs
                    addPgDirect(iPgNo)
                Next
            End SyncLock
        End SyncLock
    End Sub

    Public Sub addPgDirect(ByVal iPgNo As Integer)
        SyncLock m_oDirectPgs
            If Not m_oDirectPgs.Contains(iPgNo) Then
                m_oDirectPgs.Add(iPgNo)
            End If
        End SyncLock
    End Sub

    Public Sub clearPgDirect()
        SyncLock m_oDirectPgs
            m_oDirectPgs.Clear()
        End SyncLock
    End Sub

    Public Function pgDirectlyRequested(ByVal iPgNo As Integer) As Boolean
        ' Direct requests count only while the DC_PREPARE_NOS bit is set in reqMethod; otherwise
        ' every page reports False.
        If Not isSetMethod(eDocRequestMethod.DC_PREPARE_NOS) Then
            Return False
        Else
            SyncLock m_oDirectPgs
                Return m_oDirectPgs.Contains(iPgNo)
            End SyncLock
        End If
    End Function

    ''' <summary>
    ''' Returns True only when the page goes from absent or False to True, so callers can count each
    ''' page's completion once.
    ''' </summary>
    Public Function addPgDone(ByRef iPgNo As Integer) As Boolean
        SyncLock m_oDonePgs
            If Not m_oDonePgs.Contains(iPgNo) Then
                m_oDonePgs.Add(iPgNo, True)
                Return True
            ElseIf m_oDonePgs.Item(iPgNo) = False Then
                m_oDonePgs.Item(iPgNo) = True
                Return True
            Else
                Return False
            End If
        End SyncLock
    End Function

    Public Sub clearPgDone()
        SyncLock m_oDonePgs
            m_oDonePgs.Clear()
        End SyncLock
    End Sub

    ''' <summary>
    ''' The first query for a page asks the image cache and stores the answer, False included; later
    ''' calls reuse it until addPgDone flips it or clearPgDone empties the table.
    ''' </summary>
    Public Function pgDone(ByVal iPgNo As Integer) As Boolean
        SyncLock m_oDonePgs
            If m_oDonePgs.Contains(iPgNo) Then
                Return CBool(m_oDonePgs.Item(iPgNo))
            Else
                Dim bAvailable As Boolean = CBool(isPageAvailable(iPgNo))
                m_oDonePgs.Add(iPgNo, bAvailable)
                Return bAvailable
            End If
        End SyncLock
    End Function

    ''' <summary>
    ''' Looks up the cache registered under cacheId; a missing cache or any status other than
    ''' PG_AVAILABLE counts as not available.
    ''' </summary>
    Private Function isPageAvailable(ByVal iPgNo As Integer)
        Dim oCache As common.ImgDwnldCache
        oCache = DorviRenGlob.getCache(cacheId)
        If oCache Is Nothing Then
            Return False
        Else
            If oCache.GetPageStatus(cc, docno, kd, iPgNo) = IsDefs.IStatusCode.PG_AVAILABLE Then Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Counts only True entries, so pages stored as unavailable by pgDone do not add to progress.
    ''' </summary>
    Public ReadOnly Property pgDoneCount() As Integer
        Get
            Dim iDone As Integer = 0
            SyncLock m_oDonePgs
                For Each bDone As Boolean In m_oDonePgs.Values
                    If bDone Then iDone = iDone + 1
                Next
                Return iDone
            End SyncLock
        End Get
    End Property

    Public ReadOnly Property getUniqueKey() As String Implements Download.ILoadListItem.getUniqueKey
        Get
            ' An empty string marks the key as not yet built.
            If m_sUniqueKey.Length = 0 Then m_sUniqueKey = buildUniqueKey(cc, docno, kd, cacheId)
            Return m_sUniqueKey
        End Get
    End Property

    Public Shared Function buildUniqueKey(ByVal sCc As String, ByVal sDocno As String, ByVal sKd As String, ByVal lCacheId As Integer) As String
        ' Each part must be non-empty and cacheId non-negative, otherwise an exception is thrown
        ' through iNavTools.
        If sCc.Length = 0 Or sDocno.Length = 0 Or sKd.Length = 0 Or lCacheId < 0 Then
            With New iNavTools
                .ThrowException("Bad call of getKey: cc, docno, kd and chid must be set")
            End With
        End If
        With New IsTools
            ' docno is widened to 20 characters with "0" so keys for numbers of different lengths
            ' share a fixed layout; cc "EP", kd "A1" and cacheId 5 give "EP", the padded number,
            ' "A1", then "-5".
            Return sCc & .ExtendString(sDocno, 20, "0", False) & sKd & "-" & lCacheId.ToString
        End With
    End Function

End Class
