' Tracks one loader's download progress for a DownloadDocument and for each of its pages. A
' concrete LoadItem registers itself on its document under its loaderId when constructed, and
' takes over the page count and section start positions from any item it replaces. Those positions
' drive pgTyp, and pgTyp in turn decides which pages the document's request methods ask for
' (pgRequested, pgRqCnt). Pages are created lazily as LoadItemPage objects through the default pg
' property and are cached by page number. The item and each page use the same retry timing: a try
' count, a 5-second pause after a load ends, and a 90-second timeout on a load that never
' finishes.
Imports SIP.ImageServerInterface

Namespace Download
    Friend MustInherit Class LoadItem
        Implements ILoadListItem

        Public MustOverride ReadOnly Property loaderId() As Integer

        ''' <summary>
        ''' Document that owns this item; status, boost, identity numbers and request methods are
        ''' all read from or forwarded to it.
        ''' </summary>
        Protected m_oRelatedDoc As DownloadDocument
        Protected m_bConverted As Boolean
        Private m_lpgcnt As Integer
        ''' <summary>
        ''' First page of each section, 1-based; -1 means not known, and pgTyp ignores any value of
        ''' 0 or less.
        ''' </summary>
        Private m_lAbstPos, m_lBibPos, m_lClmPos, m_lDscPos As Integer
        Private m_lFigPos, m_lRepPos As Integer
        ''' <summary>
        ''' Page objects keyed by the page number as a string, filled on demand by pg and emptied by
        ''' dropPgStatis.
        ''' </summary>
        Private m_oPages As New Hashtable
        ''' <summary>
        ''' Cached results of convertNumbers: the e fields hold the document's raw numbers, the ei
        ''' fields hold the numbers after conversion.
        ''' </summary>
        Private m_seCc, m_seDocNo, m_seKd, m_seiCc, m_seiDocNo, m_seiKd As String
        Private m_lChId As Integer
        Private m_lTries As Integer
        Private m_bLoading, m_bSaved As Boolean
        Private m_iPgLoadCount As Integer
        Private m_bPgLoadStarted As Boolean
        ''' <summary>
        ''' Earliest time loadNow may report true; it is pushed 5 seconds ahead whenever a load
        ''' ends.
        ''' </summary>
        Private m_dNextLoad As Date
        ''' <summary>
        ''' Time Loading last went from False to True, used by loadNow to detect a load that is
        ''' stuck.
        ''' </summary>
        Private m_dLoadSet As Date

        Public Enum PageTyp
            PT_UNKNOWN = 0
            PT_ABST = 1
            PT_BIB = 2
            PT_CLM = 3
            PT_DSC = 4
            PT_FIG = 5
            PT_SRCHREP = 6
        End Enum

        ''' <summary>
        ''' loaderId is read here, inside the base constructor, so an override must return its value
        ''' without depending on fields the subclass sets in its own constructor.
        ''' </summary>
        Sub New(ByVal oRelatedDoc As DownloadDocument)
            m_oRelatedDoc = oRelatedDoc
            m_bConverted = False
            m_lAbstPos = -1 : m_lBibPos = -1 : m_lClmPos = -1 : m_lDscPos = -1
            m_lFigPos = -1 : m_lRepPos = -1
            m_lChId = -1
            m_lTries = 0
            m_bPgLoadStarted = False
            m_dNextLoad = Now()

            ' A previous item for the same loader hands over its page count and section positions
            ' and is then detached. Its page objects, tries and timers are not carried over, so
            ' the new item starts with no pages.
            Dim old As LoadItem = m_oRelatedDoc.getSubData(loaderId)
            If Not old Is Nothing Then
                copyPersistendData(old)
                m_oRelatedDoc.dropSubData(loaderId)
            End If
            Me.m_oRelatedDoc.attachSubData(Me)
        End Sub

        ''' <summary>
        ''' Subclasses that override this must call the base so the positions are still copied.
        ''' </summary>
        Protected Overridable Sub copyPersistendData(ByVal oLoadItem As LoadItem)
            Me.pgCnt = oLoadItem.m_lpgcnt
            Me.m_lAbstPos = oLoadItem.m_lAbstPos
            Me.m_lBibPos = oLoadItem.m_lBibPos
            Me.m_lClmPos = oLoadItem.m_lClmPos
            Me.m_lDscPos = oLoadItem.m_lDscPos
            Me.m_lFigPos = oLoadItem.m_lFigPos
            Me.m_lRepPos = oLoadItem.m_lRepPos
        End Sub

        Public Sub setStat(ByVal lStat As IsDefs.eLdStat) Implements ILoadListItem.setStat
            relatedDoc.setStat(lStat)
        End Sub
        Public Sub unsetStat(ByVal lStat As IsDefs.eLdStat) Implements ILoadListItem.unsetStat
            relatedDoc.unsetStat(lStat)
        End Sub
        Public Sub resetStat() Implements ILoadListItem.resetStat
            relatedDoc.resetStat()
        End Sub
        Public ReadOnly Property relatedDoc() As DownloadDocument
            Get
                Return m_oRelatedDoc
            End Get
        End Property
        ''' <summary>
        ''' A page counts as requested if it lies in 1..pgCnt and any of these holds: the document
        ''' wants all pages, page 1 is asked for by DC_PREPARE_FP, the page is a figure page under
        ''' DC_PREPARE_FIGS, or the document lists the page directly. Example: with figPos 5, repPos
        ''' 8 and DC_PREPARE_FIGS set, page 6 returns True and page 8 does not.
        ''' </summary>
        Public Function pgRequested(ByVal iPgNo As Integer)
            If iPgNo < 1 Or iPgNo > pgCnt Then Return False
            If m_oRelatedDoc.isSetMethod(DownloadDocument.eDocRequestMethod.DC_PREPARE_ALL) Then Return True
            If m_oRelatedDoc.isSetMethod(DownloadDocument.eDocRequestMethod.DC_PREPARE_FP) And iPgNo = 1 Then Return True
            If m_oRelatedDoc.isSetMethod(DownloadDocument.eDocRequestMethod.DC_PREPARE_FIGS) _
                    And pgTyp(iPgNo) = PageTyp.PT_FIG Then Return True
            If m_oRelatedDoc.pgDirectlyRequested(iPgNo) Then Return True
            Return False
        End Function
        ''' <summary>
        ''' Counts the distinct pages the request methods ask for, using oList to avoid counting a
        ''' page twice; directly requested pages are only counted while DC_PREPARE_NOS is set.
        ''' Example: pgCnt 10, figPos 7 and no later section, with FP and FIGS set, gives page 1
        ''' plus pages 7 to 10, so 5.
        ''' </summary>
        Public ReadOnly Property pgRqCnt() As Integer
            Get
                Dim ii As Integer
                Dim oList As New ArrayList
                If m_oRelatedDoc.isSetMethod(DownloadDocument.eDocRequestMethod.DC_PREPARE_ALL) Then
                    Return pgCnt
                End If
                If m_oRelatedDoc.isSetMethod(DownloadDocument.eDocRequestMethod.DC_PREPARE_FP) And _
                            oList.Contains(1) = False Then
                    oList.Add(1)
                End If
                If m_oRelatedDoc.isSetMethod(DownloadDocument.eDocRequestMethod.DC_PREPARE_FIGS) Then
                    For ii = 1 To pgCnt
                        If pgTyp(ii) = PageTyp.PT_FIG Then
                            If oList.Contains(ii) = False Then
                                oList.Add(ii)
                            End If
                        End If
                    Next
                End If
                If m_oRelatedDoc.isSetMethod(DownloadDocument.eDocRequestMethod.DC_PREPARE_NOS) Then
                    For ii = 1 To pgCnt
                        If m_oRelatedDoc.pgDirectlyRequested(ii) Then
                            If oList.Contains(ii) = False Then
                                oList.Add(ii)
                            End If
                        End If
                    Next
                End If
                Return oList.Count
            End Get
        End Property
        Public ReadOnly Property cacheId() As Integer
            Get
                Return m_oRelatedDoc.cacheId
            End Get
        End Property
        Public ReadOnly Property Tries() As Integer
            Get
                Return m_lTries
            End Get
        End Property
        ''' <summary>
        ''' Setting True takes a snapshot of the document's pgMax into pgLoadStartetCount; setting
        ''' False resets that count to 0.
        ''' </summary>
        Public Property PgLoadStarted() As Boolean
            Get
                Return m_bPgLoadStarted
            End Get
            Set(ByVal value As Boolean)
                If value = True Then
                    m_iPgLoadCount = relatedDoc.pgMax
                Else
                    m_iPgLoadCount = 0
                End If
                m_bPgLoadStarted = value
            End Set
        End Property
        Public ReadOnly Property pgLoadStartetCount() As Integer
            Get
                Return m_iPgLoadCount
            End Get
        End Property
        Public Property Saved() As Boolean
            Get
                Return m_bSaved
            End Get
            Set(ByVal value As Boolean)
                m_bSaved = value
            End Set
        End Property
        Public Overridable ReadOnly Property canBeLoaded() As Boolean
            Get
                Return (Not Loading)
            End Get
        End Property
        ''' <summary>
        ''' If a load has been flagged for more than 90 seconds, the flag is cleared directly and
        ''' the item can be retried at once, without the 5-second pause the Loading setter would
        ''' add. Example: Loading set at 10:00:00, and loadNow is read at 10:01:31; the flag is
        ''' dropped and the result depends only on canBeLoaded.
        ''' </summary>
        Public ReadOnly Property loadNow() As Boolean
            Get
                ' This property also changes state when read, so reading it has side effects.
                If Loading AndAlso DateAdd(DateInterval.Second, 90, m_dLoadSet) < Now Then
                    m_dNextLoad = Now
                    m_bLoading = False
                End If
                Return canBeLoaded And m_dNextLoad < Now
            End Get
        End Property
        ''' <summary>
        ''' Only a change of state has effects: False to True adds one to Tries and stamps the start
        ''' time, True to False holds back the next load for 5 seconds. Setting the same value again
        ''' does nothing besides the assignment.
        ''' </summary>
        Public Property Loading() As Boolean
            Get
                Return m_bLoading
            End Get
            Set(ByVal value As Boolean)
                If value = True And m_bLoading = False Then
                    m_lTries = m_lTries + 1
                    m_dLoadSet = Now
                End If
                If value = False And m_bLoading = True Then
                    m_dNextLoad = DateAdd(DateInterval.Second, 5, Now)
                End If
                m_bLoading = value
            End Set
        End Property
        Public Property abstPos() As Integer
            Get
                Return m_lAbstPos
            End Get
            Set(ByVal Value As Integer)
                m_lAbstPos = Value
            End Set
        End Property
        Public Property bibPos() As Integer
            Get
                Return m_lBibPos
            End Get
            Set(ByVal Value As Integer)
                m_lBibPos = Value
            End Set
        End Property
        Public Property clmPos() As Integer
            Get
                Return m_lClmPos
            End Get
            Set(ByVal Value As Integer)
                m_lClmPos = Value
            End Set
        End Property
        Public Property dscPos() As Integer
            Get
                Return m_lDscPos
            End Get
            Set(ByVal Value As Integer)
                m_lDscPos = Value
            End Set
        End Property
        Public Property figPos() As Integer
            Get
                Return m_lFigPos
            End Get
            Set(ByVal Value As Integer)
                m_lFigPos = Value
            End Set
        End Property
        Public Property repPos() As Integer
            Get
                Return m_lRepPos
            End Get
            Set(ByVal Value As Integer)
                m_lRepPos = Value
            End Set
        End Property
        Public ReadOnly Property sCc() As String
            Get
                Return m_oRelatedDoc.cc
            End Get
        End Property
        Public ReadOnly Property sDocNo() As String
            Get
                Return m_oRelatedDoc.docno
            End Get
        End Property
        Public ReadOnly Property sKd() As String
            Get
                Return m_oRelatedDoc.kd
            End Get
        End Property
        Public ReadOnly Property dCc() As String
            Get
                Return m_oRelatedDoc.cc
            End Get
        End Property
        ''' <summary>
        ''' EP numbers are passed to ExtendString with length 7 and fill character "0"; numbers from
        ''' any other country code are returned unchanged.
        ''' </summary>
        Public ReadOnly Property dDocNo() As String
            Get
                Dim tools As New IsTools

                If sCc = "EP" Then
                    Return tools.ExtendString(sDocNo, 7, "0", False)
                End If
                Return sDocNo
            End Get
        End Property
        Public ReadOnly Property dKd() As String
            Get
                Return m_oRelatedDoc.kd
            End Get
        End Property

        ''' <summary>
        ''' The e and ei properties all compute their values lazily in one convertNumbers call per
        ''' item, and then serve the cached fields.
        ''' </summary>
        Public ReadOnly Property eCc() As String
            Get
                convertNumbers()
                Return m_seCc
            End Get
        End Property
        Public ReadOnly Property eDocNo() As String
            Get
                convertNumbers()
                Return m_seDocNo
            End Get
        End Property
        Public ReadOnly Property eKd() As String
            Get
                convertNumbers()
                Return m_seKd
            End Get
        End Property
        Public ReadOnly Property eiCc() As String
            Get
                convertNumbers()
                Return m_seiCc
            End Get
        End Property
        Public ReadOnly Property eiDocNo() As String
            Get
                convertNumbers()
                Return m_seiDocNo
            End Get
        End Property
        Public ReadOnly Property eiKd() As String
            Get
                convertNumbers()
                Return m_seiKd
            End Get
        End Property

        ''' <summary>
        ''' The lock is a Static local in an instance property, so each LoadItem has its own mutex;
        ''' it makes sure concurrent callers get the same page object for a given number. A page
        ''' number above pgCnt returns Nothing (so with pgCnt 0 every positive number does). A new
        ''' page copies the item's current boost into its own boost once, at creation.
        ''' </summary>
        Default Public ReadOnly Property pg(ByVal iPgNo As Integer) As LoadItemPage
            Get
                Static mtx As New System.Threading.Mutex

                mtx.WaitOne()
                Try

                    If iPgNo > pgCnt Then
                        Return Nothing
                    End If

                    Dim oRet As LoadItemPage
                    Dim sKey As String = iPgNo.ToString
                    If m_oPages.Contains(sKey) Then
                        oRet = m_oPages.Item(sKey)
                    Else
                        oRet = createPage()
                        oRet.pgNo = iPgNo
                        oRet.boost = boost
                        m_oPages.Add(sKey, oRet)
                    End If

                    Return oRet
                Finally
                    mtx.ReleaseMutex()
                End Try
            End Get
        End Property

        ''' <summary>
        ''' Lets subclasses supply their own page type; pg sets pgNo and boost on whatever this
        ''' returns.
        ''' </summary>
        Protected Overridable Function createPage() As LoadItemPage
            Return New LoadItemPage(relatedDoc)
        End Function

        ''' <summary>
        ''' Counts only pages that were already created through pg and marked Done; pages never
        ''' touched are not counted.
        ''' </summary>
        Public ReadOnly Property pgLdCnt() As Integer
            Get
                Dim I As Integer
                Dim oPage As LoadItemPage

                For Each oPage In m_oPages.Values
                    If oPage.Done Then
                        I = I + 1
                    End If
                Next
                Return I
            End Get
        End Property
        Public Property pgCnt() As Integer
            Get
                Return m_lpgcnt
            End Get
            Set(ByVal Value As Integer)
                m_lpgcnt = Value
            End Set
        End Property

        ''' <summary>
        ''' ei values are the same local strings read back after Ep2EpId, so they differ from the e
        ''' values only if that call changes its arguments. m_bConverted is set after the first
        ''' call, so later changes to the document's numbers are not picked up.
        ''' </summary>
        Protected Overridable Sub convertNumbers()
            Static numConverter As New SipNumConverter
            If m_bConverted = False Then
                Dim pCc As String = m_oRelatedDoc.cc
                Dim pDocNo As String = m_oRelatedDoc.docno
                Dim pKd As String = m_oRelatedDoc.kd
                m_seCc = pCc
                m_seDocNo = pDocNo
                m_seKd = pKd
                numConverter.Ep2EpId(pCc, pDocNo, pKd)
                m_seiCc = pCc : m_seiDocNo = pDocNo : m_seiKd = pKd
            End If
            m_bConverted = True
        End Sub
        ''' <summary>
        ''' Throws away every page object with its Done, tries and data; the next pg call rebuilds
        ''' pages from scratch.
        ''' </summary>
        Public Sub dropPgStatis()
            m_oPages = New Hashtable
        End Sub
        Public Function pgCntOf(ByRef lpt As PageTyp) As Integer
            Dim ii As Integer
            Dim lRet As Integer
            ' For a page count of zero or below, returns that count itself instead of 0.
            If (pgCnt <= 0) Then Return pgCnt
            For ii = 1 To pgCnt
                If pgTyp(ii) = lpt Then
                    lRet = lRet + 1
                End If
            Next
            Return lRet
        End Function
        ''' <summary>
        ''' Picks the section whose known start position is the highest one not greater than the
        ''' page; with no such section the page is bibliographic. On a tie the section checked first
        ''' wins (order abst, clm, dsc, fig, rep, bib), because later checks need a strictly greater
        ''' position. Example: bib 1, abst 1, clm 2, dsc 4, fig 9 gives page 1 abstract, page 5
        ''' description, page 10 figure.
        ''' </summary>
        Public Function pgTyp(ByRef iPgNo As Integer) As PageTyp

            Dim pt As PageTyp
            Dim lNearest As Integer
            pt = PageTyp.PT_BIB
            If iPgNo >= m_lAbstPos And m_lAbstPos > lNearest And m_lAbstPos > 0 Then
                lNearest = m_lAbstPos
                pt = PageTyp.PT_ABST
            End If
            If iPgNo >= m_lClmPos And m_lClmPos > lNearest And m_lClmPos > 0 Then
                lNearest = m_lClmPos
                pt = PageTyp.PT_CLM
            End If
            If iPgNo >= m_lDscPos And m_lDscPos > lNearest And m_lDscPos > 0 Then
                lNearest = m_lDscPos
                pt = PageTyp.PT_DSC
            End If
            If iPgNo >= m_lFigPos And m_lFigPos > lNearest And m_lFigPos > 0 Then
                lNearest = m_lFigPos
                pt = PageTyp.PT_FIG
            End If
            If iPgNo >= m_lRepPos And m_lRepPos > lNearest And m_lRepPos > 0 Then
                lNearest = m_lRepPos
                pt = PageTyp.PT_SRCHREP
            End If
            If iPgNo >= m_lBibPos And m_lBibPos > lNearest And m_lBibPos > 0 Then
                lNearest = m_lBibPos
                pt = PageTyp.PT_BIB
            End If
            Return pt
        End Function
        ''' <summary>
        ''' Boost is stored on the document, so every loader item of that document shares one value.
        ''' </summary>
        Public Property boost() As Integer Implements ILoadListItem.boost
            Get
                Return m_oRelatedDoc.boost
            End Get
            Set(ByVal Value As Integer)
                m_oRelatedDoc.boost = Value
            End Set
        End Property
        Public ReadOnly Property getUniqueKey() As String Implements ILoadListItem.getUniqueKey
            Get
                Return m_oRelatedDoc.getUniqueKey
            End Get
        End Property
    End Class

    ''' <summary>
    ''' State of a single page for one loader: its retry timing (same rules as LoadItem), its done
    ''' flag, and the downloaded bytes.
    ''' </summary>
    Friend Class LoadItemPage
        Private m_iPgNo As Integer
        Private m_bData() As Byte
        Private m_bLoading, m_bDone, m_bSaved As Boolean
        Private m_lTries As Integer
        Private m_dNextLoad As Date
        Private m_dLoadSet As Date
        Private m_oRelatedDoc As DownloadDocument
        Private m_iMyBoost As Integer = 0

        Sub New(ByVal oDoc As DownloadDocument)
            m_oRelatedDoc = oDoc
        End Sub

        Public Property Done() As Boolean
            Get
                Return m_bDone
            End Get
            Set(ByVal Value As Boolean)
                m_bDone = Value
            End Set
        End Property
        ''' <summary>
        ''' The result is the document's boost for this page plus the larger of that boost and the
        ''' page's own. Example: document page boost 2 with own boost 5 gives 7, and with own boost
        ''' 1 gives 4.
        ''' </summary>
        Public Property boost() As Integer
            Get
                Dim iPB As Integer = m_oRelatedDoc.getPageBoost(m_iPgNo)
                Dim iMB As Integer = Math.Max(m_iMyBoost, iPB)
                Return iPB + iMB
            End Get
            Set(ByVal value As Integer)
                m_iMyBoost = value
            End Set
        End Property
        ''' <summary>
        ''' A page that is Done is never loaded again, even after a stuck-load timeout in loadNow.
        ''' </summary>
        Public Overridable ReadOnly Property canBeLoaded() As Boolean
            Get
                Return (Not Loading And Not Done)
            End Get
        End Property
        Public ReadOnly Property loadNow() As Boolean
            Get
                If Loading AndAlso DateAdd(DateInterval.Second, 90, m_dLoadSet) < Now Then
                    m_dNextLoad = Now
                    m_bLoading = False
                End If
                Return canBeLoaded And m_dNextLoad < Now
            End Get
        End Property
        Public ReadOnly Property Tries() As Integer
            Get
                Return m_lTries
            End Get
        End Property
        Public Property Saved() As Boolean
            Get
                Return m_bSaved
            End Get
            Set(ByVal value As Boolean)
                m_bSaved = value
            End Set
        End Property
        ''' <summary>
        ''' Both a missing array and an empty array count as having no data.
        ''' </summary>
        Public ReadOnly Property hasData() As Boolean
            Get
                If m_bData Is Nothing Then Return False
                If m_bData.Length <= 0 Then Return False
                Return True
            End Get
        End Property
        Public Property Loading() As Boolean
            Get
                Return m_bLoading
            End Get
            Set(ByVal Value As Boolean)
                If Value = True And m_bLoading = False Then
                    m_lTries = m_lTries + 1
                    m_dLoadSet = Now
                End If
                If Value = False And m_bLoading = True Then
                    m_dNextLoad = DateAdd(DateInterval.Second, 5, Now)
                End If
                m_bLoading = Value
            End Set
        End Property
        Public Property pgNo() As Integer
            Get
                Return m_iPgNo
            End Get
            Set(ByVal Value As Integer)
                m_iPgNo = Value
            End Set
        End Property
        Public Property Data() As Byte()
            Get
                Return m_bData
            End Get
            Set(ByVal value As Byte())
                m_bData = value
            End Set
        End Property
        ''' <summary>
        ''' UBound fails on an array that is Nothing, so the error handler returns 0; an empty array
        ''' gives -1 + 1 = 0.
        ''' </summary>
        Public ReadOnly Property DataLength() As Integer
            Get
                On Error GoTo L0
                Return UBound(Data) + 1
L0:             Return 0
            End Get
        End Property
        ''' <summary>
        ''' Does nothing when there is no data. An existing file is deleted first because opening in
        ''' Binary mode does not shorten a file, so old trailing bytes would otherwise remain.
        ''' </summary>
        Public Sub SaveToFile(ByRef fn As String)
            If DataLength <= 0 Then Return
            If System.IO.File.Exists(fn) Then System.IO.File.Delete(fn)
            Dim f As Integer = FreeFile()
            FileOpen(f, fn, OpenMode.Binary, OpenAccess.Write)
            FilePut(f, m_bData)
            FileClose(f)
        End Sub
    End Class
End Namespace
