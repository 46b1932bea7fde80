Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System.Runtime.InteropServices

Imports QualeVo.common
Imports DataBase.Common.INavOptions
Imports QualeVo.Download
Imports QualeVo.GUI
Imports QualeVo.common.PatListParser.eOpMode

''' <summary>
''' ComClass exposes the class, its interface and its events to COM under the GUIDs below.
''' </summary>
<ComClass(ComInterface.ClassId, ComInterface.InterfaceId, ComInterface.EventsId)> _
Public Class ComInterface

#Region "GUIDs"
    ' These  GUIDs provide the COM identity for this class 
    ' and its COM interfaces. If you change them, existing 
    ' clients will no longer be able to access the class.
    Public Const ClassId As String = "6dacb1bb-b87a-4498-b111-4d8a056c23cb"
    Public Const InterfaceId As String = "63030b4b-5025-478c-bcd6-42c5797fcaa8"
    Public Const EventsId As String = "fa3fdecb-b14e-4dd9-9442-2cf90911386c"
#End Region

#Region "Type Declarations"
    Public Enum eFlags As Integer
        OM_PUBLIC = 1
        OM_IMAGESERVER = 2
        OM_PUBLIC_AND_IMAGESERVER = 3
        ''' <summary>
        ''' Equals OM_PUBLIC and OM_IMAGESERVER combined; the flags are bits, so values can be or-ed
        ''' together.
        ''' </summary>
        OM_FLAGS_DWNLDMANAGER = 3
        OM_AUTOLOAD = 4
        OM_STANDALONE = 8
    End Enum

    '- @since cachng_v2_api V1.5
    '- Declaration of PageStatusChanged event handler. Represents an event sent to indicate a state 
    '- transition.
    Public Delegate Sub PageStatusChangedEventHandler(ByVal sCc As String, ByVal sDocno As String,
            ByVal sKd As String, ByVal iPgNo As Integer, ByVal lStatus As Integer, ByVal lTyp As Integer,
            ByRef lRet As Integer, ByRef bRaiseData As Boolean)

    Public Delegate Sub VB6IFFORMCLOSEDEventHandler()

    Public Delegate Sub DocStatusChangedEventHandler(ByVal sCc As String, ByVal sDocno As String,
            ByVal sKd As String, ByVal lStatus As Integer, ByRef lRet As Integer)

    Public Delegate Sub GotDocInfoEventHandler(ByVal sCc As String, ByVal sDocno As String,
            ByVal sKd As String, ByVal iPgCnt As Integer, ByVal lBib As Integer, ByVal lDsc As Integer,
            ByVal lClm As Integer, ByVal lFig As Integer, ByVal lRep As Integer, ByVal lVsn As Integer)

    Public Delegate Sub GotPageDataEventHandler(ByVal sCc As String, ByVal sDocno As String, ByVal sKd As String, ByVal iPgNo As Integer, ByRef bData() As Byte, ByVal lRot As Integer, ByVal lZoom As Integer)

    Public Delegate Sub PageLoadedEventHandler(ByVal cc As String, ByVal docNo As String, ByVal kd As String, ByVal oData() As Byte, ByVal pgNo As Integer, ByVal pgCnt As Integer, ByVal bibPos As Integer, ByVal dscPos As Integer, ByVal clmPos As Integer, ByVal figPos As Integer, ByVal repPos As Integer)

    Public Delegate Sub DwnldClosedEventHandler()

    Public Delegate Sub DwnldDoneEventHandler(ByVal sLst As String)
#End Region

#Region "Events"
    Public Event VB6IFFORMCLOSED As VB6IFFORMCLOSEDEventHandler
    Public Event DwnldClosed As DwnldClosedEventHandler
    Public Event DwnldDone As DwnldDoneEventHandler
    Public Event DocStatusChanged As DocStatusChangedEventHandler
    Public Event PageStatusChanged As PageStatusChangedEventHandler
    Public Event GotDocInfo As GotDocInfoEventHandler
    Public Event GotPageData As GotPageDataEventHandler
    Public Event PageLoaded As PageLoadedEventHandler

    ''' -------------------------
    ''' Attention: Fix for classes without an default constructor. If you forget this you will get a compile error like
    ''' TlbImp does not recognizes this event. Removed ComEventInterfaceAttribute(...) from *_VB6IFFORMCLOSEEvent 
    ''' This is used to transform events in com events. Otherwise, you will get an error when registering the 
    ''' class with regasm.
    Private WithEvents m_oEvntMngr As ComInterfaceEvents

#End Region

#Region "CLASS VARS"
    Private m_oCache As ImgDwnldCache
    ''' <summary>
    ''' Stays 0 until setFolders registers a cache.
    ''' </summary>
    Private m_iChId As Integer 'ChId of obj cache = index of obj cache in cache list
    Private m_iIfId As Integer 'Id of interface prepared for comThreading

#End Region

#Region "Construct A Destruct"
    Public Sub New()
        MyBase.New()
        ' The language is initialised on every construction, before any event is relayed.
        Dim sCurLang As String = getLanguage()
        QualeVo.Common.Language.initLg(sCurLang, False, "")
        ' All instances attach to the same global event manager, which is why the async handlers
        ' below compare cache ids before acting.
        Me.m_oEvntMngr = DorviRenGlob.interfaceEvents
    End Sub

#End Region

#Region "Public Interface"
    '- @since 20080407 0.8
    '- Set user Id. Needed to access pwd crypted db
    Public Sub SetUserId(ByVal usrId As Integer)
        DorviRenGlob.UserId = usrId
    End Sub

    '- @since cachng_v2_api V1.3
    '- Set flags
    Public Sub setFlags(ByVal iInFlags As eFlags)
        DorviRenGlob.oFlags.setFlag(iInFlags)
    End Sub

    '- @since 20080411 V1.1
    '- Reset flags
    Public Sub unsetFlags(ByVal iInFlags As eFlags)
        DorviRenGlob.oFlags.unsetFlag(iInFlags)
    End Sub

    Private Sub m_oEvntMngr_DocStatusChanged(ByVal cc As String, ByVal docno As String, ByVal kd As String, ByVal status As Integer, ByRef ret As Integer) Handles m_oEvntMngr.DocStatusChanged
        ' COM and target exceptions from a host that is going away are swallowed so the event
        ' source keeps running; other exceptions reach the event manager.
        Try
            RaiseEvent DocStatusChanged(cc, docno, kd, status, ret)
        Catch ex As System.Runtime.InteropServices.COMException
            DEBUG_MBox("ComException thrown in ComInterface. Can be ignored during shutdown.", "", "", 0, 0)
        Catch ex As System.Reflection.TargetException
            DEBUG_MBox("TargetException thrown in ComInterface. Can be ignored during shutdown.", "", "", 0, 0)
        End Try
    End Sub

    Private Sub m_oEvntMngr_PageStatusChanged(ByVal cc As String, ByVal docno As String, ByVal kd As String, ByVal pgno As Integer, ByVal status As Integer, ByVal typ As Integer, ByRef ret As Integer, ByRef bRaiseData As Boolean) Handles m_oEvntMngr.PageStatusChanged
        Try
            RaiseEvent PageStatusChanged(cc, docno, kd, pgno, status, typ, ret, bRaiseData)
        Catch ex As System.Runtime.InteropServices.COMException
            DEBUG_MBox("ComException thrown in ComInterface. Can be ignored during shutdown.", "", "", 0, 0)
        Catch ex As System.Reflection.TargetException
            DEBUG_MBox("TargetException thrown in ComInterface. Can be ignored during shutdown.", "", "", 0, 0)
        End Try
    End Sub

    Private Sub m_oEvntMngr_GotDocInfo(ByVal cc As String, ByVal docno As String, ByVal kd As String, ByVal pgCnt As Integer, ByVal sbib As Integer, ByVal sdsc As Integer, ByVal sclm As Integer, ByVal sfig As Integer, ByVal srep As Integer) Handles m_oEvntMngr.GotDocInfo
        Try
            ' @since imgUCTIDL-45: 20080717 : 0.12
            ' - added default value for version
            RaiseEvent GotDocInfo(cc, docno, kd, pgCnt, sbib, sdsc, sclm, sfig, srep, 0)
        Catch ex As System.Runtime.InteropServices.COMException
            DEBUG_MBox("ComException thrown in ComInterface. Can be ignored during shutdown.", "", "", 0, 0)
        Catch ex As System.Reflection.TargetException
            DEBUG_MBox("TargetException thrown in ComInterface. Can be ignored during shutdown.", "", "", 0, 0)
        End Try
    End Sub

    Private Sub m_oEvntMngr_GotPageData(ByVal cc As String, ByVal docno As String, ByVal kd As String, ByVal pgno As Integer, ByRef data() As Byte, ByVal lRot As Integer, ByVal lZoom As Integer) Handles m_oEvntMngr.GotPageData
        Try
            RaiseEvent GotPageData(cc, docno, kd, pgno, data, lRot, lZoom)
        Catch ex As System.Runtime.InteropServices.COMException
            ' Unlike the other relays, this one shows a message box and also catches every other
            ' exception type.
            MsgBox("QualeVo-ComException: RaiseEvent GotPageData error: " & vbCrLf & vbCrLf & ex.Message)
            DEBUG_MBox("ComException thrown in ComInterface. Can be ignored during shutdown.", "", "", 0, 0)
        Catch ex As System.Reflection.TargetException
            MsgBox("QualeVo-TargetException: RaiseEvent GotPageData error: " & vbCrLf & vbCrLf & ex.Message)
            DEBUG_MBox("TargetException thrown in ComInterface. Can be ignored during shutdown.", "", "", 0, 0)
        Catch ex As Exception
            MsgBox("QualeVo: RaiseEvent GotPageData error: " & vbCrLf & vbCrLf & ex.Message)
        End Try
    End Sub

    Private Sub m_oEvntMngr_PageLoaded(ByVal cc As String, ByVal docNo As String, ByVal kd As String, ByVal oData() As Byte, ByVal iPgNo As Integer, ByVal pgCnt As Integer, ByVal bibPos As Integer, ByVal dscPos As Integer, ByVal clmPos As Integer, ByVal figPos As Integer, ByVal repPos As Integer) Handles m_oEvntMngr.PageLoaded
        Try
            RaiseEvent PageLoaded(cc, docNo, kd, oData, iPgNo, pgCnt, bibPos, dscPos, clmPos, figPos, repPos)
        Catch ex As System.Runtime.InteropServices.COMException
            DEBUG_MBox("ComException thrown in ComInterface. Can be ignored during shutdown.", "", "", 0, 0)
        Catch ex As System.Reflection.TargetException
            DEBUG_MBox("TargetException thrown in ComInterface. Can be ignored during shutdown.", "", "", 0, 0)
        End Try
    End Sub

    Private Sub m_oEvntMngr_VB6IFFORMCLOSED() Handles m_oEvntMngr.VB6IFFORMCLOSED
        Try
            RaiseEvent VB6IFFORMCLOSED()
        Catch ex As System.Runtime.InteropServices.COMException
            DEBUG_MBox("ComException thrown in ComInterface. Can be ignored during shutdown.", "", "", 0, 0)
        Catch ex As System.Reflection.TargetException
            DEBUG_MBox("TargetException thrown in ComInterface. Can be ignored during shutdown.", "", "", 0, 0)
        End Try
    End Sub

#Region "Cache Interface"

    '- Returns true to show that the interface is alive.
    Public Function ping() As Boolean
        Return True
    End Function

    '- Sets the root and cache folders and registers the cache. Returns the cache id or -1
    Public Function setFolders(ByVal sRoot As String, ByVal sCache As String) As Integer
        ' A failed lookup also replaces the previous cache with Nothing, while m_iChId keeps its
        ' old value.
        m_oCache = ImgDwnldCacheFactory.getCache(sRoot, sCache)
        If (m_oCache Is Nothing) Then Return -1
        m_oCache.isOutdated()
        ' The id returned by AddCache tags downloads and async requests for this instance.
        m_iChId = DorviRenGlob.AddCache(m_oCache)
        Return m_iChId
    End Function

    '- @since cachng_v2_api V1.0
    '- Checks if the Form is working. Isworking changes firement of
    '- Events in interfaces and swich from form to forms command mode.
    Public Function isWorking() As Boolean
        isWorking = DorviRenGlob.gIsWorking
    End Function

    '-Returns true if form is visible, else not.
    '@since 2011-07-28 removed Object-Overload. Since vb6-time we should have avoided this method.
    Public Function formVisible() As Boolean
        ' Returns False when oDwnldManager is Nothing.
        If DorviRenGlob.oDwnldManager Is Nothing Then Return False
        Return DorviRenGlob.dwnldManager.downloadGui.visible
    End Function

    '- Sets the visible property.
    Public Sub SetFormVisible(ByVal inVisible)
        ' inVisible has no declared type, so under Option Strict Off the value is converted at run
        ' time.
        DorviRenGlob.dwnldManager.downloadGui.visible = inVisible
    End Sub

    '- @since 20090204 imgUCTIDL-57
    '- Shows the form
    Public Function showForm() As Integer
        ' The host always receives 0, because no return value is set.
        DorviRenGlob.dwnldManager.showForm(0)
    End Function

    '- @since cachng_v2_api V1.0
    '- Raise Download done event
    Public Sub Done(ByVal sDocLst As String)
        ' The working flag is cleared before the event, so handlers calling isWorking already see
        ' False.
        DorviRenGlob.gIsWorking = False
        RaiseEvent DwnldDone(sDocLst)
    End Sub

    ''' -------------------------
    '- @seit 20080710 imgUCTIDL-39 0.11
    '- Set max cache size
    Public Function setMaxSize(ByVal lMaxSize As Integer) As Integer
        ' Ignored while no cache is set; the host always receives 0.
        If (m_oCache IsNot Nothing) Then m_oCache.MaxSize = lMaxSize
    End Function

    '- @since cachng_v2_api  1.4
    '- Force to exit. Returns 0 on success else -1
    Public Function exitNow(ByVal bForce As Boolean) As Integer
        ' While a download runs, only a forced exit cleans up; otherwise -1 is returned and
        ' nothing is closed.
        If (Me.isWorking()) Then
            If (bForce) Then
                Call DorviRenGlob.cleanup ' Closing the form saves all settings!
                Return 0
            Else
                Return -1
            End If
        Else
            Call DorviRenGlob.cleanup 'Closing the form saves all settings!
            Return 0
        End If
    End Function

    '- @since cachng_v2_api  1.7
    '- Checks the current status of the cache. Returns one of the following values.
    '- 1: Cache is ok and all documents up to date
    '- 2: Cache as not a valid managed cache. Unable to determine wether files have changed.
    '- 3: Some files in the cache are outdated
    Public Function getCachestatus() As Integer
        ' The checks run in this order, so an outdated cache reports 3 even if CacheOkay would
        ' also fail; a missing cache reports 2.
        If (m_oCache Is Nothing) Then Return 2
        If (m_oCache.updateNecessary()) Then Return 3
        If (m_oCache.CacheOkay(False) <> ImgDwnldCache.eCacheOkay.CO_YES) Then
            Return 2
        End If
        Return 1
    End Function

    '- @since cachng_v2_api V1.0
    '- Starts the dwnld process. The manager itself will remove
    '- existing and downloaded docs
    '- @param sList xml-list of docs to preload
    Public Function startDwnld(ByVal sDocLst As String) As Integer
        DorviRenGlob.dwnldManager.showForm(0)
        startDwnld = CInt(DorviRenGlob.dwnldManager.startDownload(readXmlList(sDocLst), Nothing))
    End Function

    '- @since cachng_v2_api  1.6
    '- Starts Downlaod without activating the Form
    Public Function startDwnldWithoutForm(ByVal sDocLst As String) As Integer
        startDwnldWithoutForm = CInt(DorviRenGlob.dwnldManager.startDownload(readXmlList(sDocLst), Nothing))
    End Function

    '- @since 20090206 imgUCTIDL-79 0.19
    '- Starts the Downlaod of documents without an kind code.
    Public Function startDwnldWithoutKd(ByVal sDocLst As String) As Integer
        DorviRenGlob.dwnldManager.showForm(0)
        startDwnldWithoutKd = CInt(DorviRenGlob.dwnldManager.startDownload(readXmlList(sDocLst, True), Nothing))
    End Function

    ''' @since imgUCTIDL-44: 15.02.2008 0.7 
    ''' Checks whether documents information exists in the cache. If no kind code 
    ''' is given, use the first found kd.
    '''  @param sCc country code of document
    '''  @param sDocno docNo
    '''  @param sKd kind code. Use empty string if yet unknown
    '''  @return true if document  information is in cache false else.
    Public Function getCachedDocInfoWithoutKd(ByVal sCc As String, ByVal sDocno As String, ByRef sKd As String, ByRef iPgCnt As Integer, _
            ByRef lBib As Integer, ByRef lDsc As Integer, ByRef lClm As Integer, _
            ByRef lFig As Integer, ByRef lRep As Integer) As Boolean
        Dim sActKd As String
        Dim found As Boolean = False

        sActKd = GetKd(sCc, sDocno, kdFindOptions.FIRST_AVAILABLE)
        ' A blank kind code returns False and leaves sKd and the out values unchanged.
        If sActKd.Trim.Length > 0 Then
            sKd = sActKd
            found = getCachedDocInfo(sCc, sDocno, sKd, iPgCnt, lBib, lDsc, lClm, lFig, lRep)
        End If
        Return found
    End Function
#End Region

#End Region

#Region "non CACHE_V2_API"

#Region "Helper"
    '- @since 20090220 imgUCTIDL-92
    '- Reads the document list and builds the list of documents to handle.
    Private Function readXmlList(ByVal sXml As String, Optional ByVal withoutKd As Boolean = False) As IDictionary(Of String, ILoadListItem)
        Dim oXmlReader As New myXml
        Dim oList As New Dictionary(Of String, ILoadListItem)
        Dim oDwnldDoc As DownloadDocument
        Dim oIsTools As New IsTools
        Dim reqIds As String()
        Dim rid As String
        Dim pgNo As Integer
        ' Unreadable XML gives an empty list, so the callers start no download and delete nothing.
        If (Not oXmlReader.SetSource(sXml)) Then Return oList
        oXmlReader.SetTable("Docs")
        While (Not oXmlReader.isEOF)
            oDwnldDoc = New DownloadDocument
            oDwnldDoc.cc = oXmlReader.GetValue("cc")
            oDwnldDoc.docno = oXmlReader.GetValue("docno")

            If withoutKd Then
                ' Without a kind code, the first kind code from the parser is taken whether or not
                ' it is cached.
                oDwnldDoc.kd = GetKd(oDwnldDoc.cc, oDwnldDoc.docno, kdFindOptions.FIRST_FOUND)
            Else
                oDwnldDoc.kd = oXmlReader.GetValue("kd")
            End If
            ' A missing or non-numeric method falls back to preparing the whole document.
            If Not Integer.TryParse(oXmlReader.GetValue("method"), oDwnldDoc.reqMethod) Then
                oDwnldDoc.reqMethod = DownloadDocument.eDocRequestMethod.DC_PREPARE_ALL
            End If
            ' The page list is read only for DC_PREPARE_NOS. Non-numeric entries are skipped, so
            ' "1,2,x,4" requests pages 1, 2 and 4.
            If oDwnldDoc.reqMethod = DownloadDocument.eDocRequestMethod.DC_PREPARE_NOS Then
                rid = oXmlReader.GetValue("pgrequests")
                reqIds = rid.Split(","c)

                For Each pgr As String In reqIds
                    If Integer.TryParse(pgr, pgNo) Then
                        oDwnldDoc.addPgDirect(pgNo)
                    End If
                Next
            End If
            ' Every entry is tagged with this instance's cache id, which stays 0 until setFolders
            ' succeeds.
            oDwnldDoc.cacheId = Me.m_iChId
            ' Only the exact value "true", in any letter case, registers the document for events.
            If (oXmlReader.GetValue("events").ToLower = "true") Then
                Me.m_oEvntMngr.addToRaise(oDwnldDoc.cc, oDwnldDoc.docno, oDwnldDoc.kd)
            End If
            ' Duplicate keys keep the first entry; later duplicates, including their page lists,
            ' are dropped.
            If (Not oList.ContainsKey(oDwnldDoc.getUniqueKey())) Then
                oList.Add(oDwnldDoc.getUniqueKey(), oDwnldDoc)
            End If
            oXmlReader.MoveNext()
        End While
        Return oList
    End Function

    Private Enum kdFindOptions
        FIRST_FOUND = 1
        FIRST_AVAILABLE = 2
    End Enum

    Private Function GetKd(ByVal cc As String, ByVal docNo As String, opt As kdFindOptions) As String
        Dim docList As List(Of BasicPatentDocument)
        Dim oParser As New common.PatListParser(KD_EXTEND)

        Dim kdResult As String = ""
        Try

            ' The parser gets country code and number separated by a space, with no kind code. Any
            ' exception yields an empty kind code.
            docList = oParser.parseList(cc & " " & docNo, Nothing)

            If (opt = kdFindOptions.FIRST_FOUND) Then
                ' doclist contains now full kd info. Just use the first one found.

                For Each doc As BasicPatentDocument In docList
                    kdResult = doc.kd

                    Exit For
                Next
            ElseIf (opt = kdFindOptions.FIRST_AVAILABLE) Then
                For Each doc As BasicPatentDocument In docList
                    Dim piCnt As Integer = 0
                    Dim bib As Integer = 0
                    Dim dsc As Integer = 0
                    Dim clm As Integer = 0
                    Dim fig As Integer = 0
                    Dim rep As Integer = 0
                    ' Each probe goes through getCachedDocInfo, so every candidate kind code tried
                    ' is also registered for events and can queue a boost when not cached.
                    If getCachedDocInfo(doc.cc, doc.docno, doc.kd, piCnt, bib, dsc, clm, fig, rep) Then
                        kdResult = doc.kd
                        Exit For
                    End If
                Next
            End If

        Catch ex As Exception
            kdResult = ""
        End Try
        Return kdResult
    End Function


#End Region

    ''' -------------------------
    '- @since imgUCTIDL-48: 20080430 0.9
    '- @since 20080830 imgUCTIDL-66: handle implicit startDwnld
    '- Modification of getLcDocStatus. Counts the number of pages 
    '- to load the exact percentage. Not tracked pages are tracked
    '- by the roundtrip-version of the getLcDocStatus!.
    Public Function getLcDocStatus(ByVal sCc As String, ByVal sDocno As String, ByVal sKd As String) As Integer
        ' The document is registered for status events before the status is read.
        Me.m_oEvntMngr.addToRaise(sCc, sDocno, sKd)
        If (Me.m_oCache Is Nothing) Then Return CInt(IsDefs.IStatusCode.OS_UNKNOWN)
        Return Me.m_oCache.GetDocStatus(sCc, sDocno, sKd, 0)
    End Function

    ''' -------------------------
    '- @since imgUCTIDL-45: 20080721 0.12
    '- Tell the downlaod manager to download the page image if not available
    Public Function setPageInfo(ByVal sCc As String, ByVal sDocno As String, ByVal sKd As String, ByVal iPgNo As Integer, ByVal lRot As Integer, ByVal lZoom As Integer) As Boolean
        Dim oTools As IsTools = New IsTools
        Dim bData() As Byte = Nothing
        Dim lTyp As Integer
        Dim newRot As Integer
        Dim newZoom As Integer
        Dim bFound As Boolean

        ' Returns False while no cache is set, because bFound still has its default.
        If (Me.m_oCache Is Nothing) Then Return bFound

        bFound = Me.m_oCache.HandlePage(sCc, sDocno, sKd, iPgNo, lTyp, bData, newRot, newZoom)
        ' The second HandlePage call passes the host's rotation and zoom. It runs only when these
        ' differ from the stored values and the page was found.
        If (newRot = lRot And newZoom = lZoom) Then Return bFound
        ' let viewer sets zoom and rot, sipView does not
        If (bFound) Then
            Me.m_oCache.HandlePage(sCc, sDocno, sKd, iPgNo, lTyp, bData, lRot, lZoom)
        End If
        Return bFound
    End Function

    '- @since  cachng_v2_api V1.3
    '- Gets the page if available and start a new laod request if not available. 
    Public Function getPage(ByVal sCc As String, ByVal sDocno As String, ByVal sKd As String, ByVal iPgNo As Integer, ByRef lTyp As Integer, ByRef bData() As Byte, ByRef lRot As Integer, ByRef lZoom As Integer) As Boolean
        Dim bFound As Boolean = False

        ' GetPage in behavior now like getCachedPage, but staritng an aysnc request
        bFound = getCachedPage(sCc, sDocno, sKd, iPgNo, lTyp, bData, lRot, lZoom)
        If (Not bFound) Then
            ' Only cache content is returned; a missing page triggers an async boost and arrives
            ' later through events.
            Me.m_oEvntMngr.RaiseBoostAsync(sCc, sDocno, sKd, iPgNo, m_iChId)
        End If
        Return bFound
    End Function

    '- @since cachng_v2_api V1.4
    Public Function getPageAsync(ByVal sCc As String, ByVal sDocno As String,
            ByVal sKd As String, ByVal iPgNo As Integer) As Boolean
        m_oEvntMngr.RaiseGetPageAsync(sCc, sDocno, sKd, iPgNo, Me.m_iChId)
        ' Always True; the page or its status reaches the host only through events.
        Return 1
    End Function

    '- @since V1.4
    Private Sub m_oEvntMngr_GetPageAsync(ByVal sCc As String, ByVal sDocno As String,
                ByVal sKd As String, ByVal iPgNo As Integer, ByVal iChId As Integer) Handles m_oEvntMngr.GetPageAsync
        Dim bData() As Byte = Nothing
        ' The event manager is shared by every instance, so each instance receives every
        ' GetPageAsync; only the one whose cache id matches the request answers it.
        If (Me.m_iChId <> iChId) Then Return
        ' These are Long while getCachedPage takes Integer ByRef, so under Option Strict Off VB
        ' passes converted copies and writes the results back after the call.
        Dim lTyp As Long
        Dim Rot As Long
        Dim zoom As Long
        Dim bFound As Boolean

        bFound = getCachedPage(sCc, sDocno, sKd, iPgNo, lTyp, bData, Rot, zoom)
        If (Not bFound) Then
            DorviRenGlob.dwnldManager.boostPat(sCc, sDocno, sKd, m_iChId, iPgNo)
            ' Not cached: the page is boosted and status 10 is raised. Cached: status 1 is raised,
            ' then the data.
            m_oEvntMngr.RaisePageStatusChanged(sCc, sDocno, sKd, iPgNo, IsDefs.IStatusCode.PG_LOCALNA, 0, False, False)
        Else
            m_oEvntMngr.RaisePageStatusChanged(sCc, sDocno, sKd, iPgNo, IsDefs.IStatusCode.PG_AVAILABLE, 0, False, False)
            m_oEvntMngr.RaiseGotPageData(sCc, sDocno, sKd, iPgNo, bData, Rot, zoom)
        End If

    End Sub

    '- @since V1.4
    Private Sub m_oEvntMngr_BoostAsync(ByVal sCc As String, ByVal sDocno As String,
                 ByVal sKd As String, ByVal iPgNo As Integer, ByVal iChId As Integer) Handles m_oEvntMngr.BoostAsync
        If (Me.m_iChId <> iChId) Then Return
        ' Zero and negative page numbers both boost the whole document.
        If (iPgNo <= 0) Then
            DorviRenGlob.dwnldManager.boostPat(sCc, sDocno, sKd, m_iChId, 0)
        Else
            DorviRenGlob.dwnldManager.boostPat(sCc, sDocno, sKd, m_iChId, iPgNo)
        End If
    End Sub

    '- @since cachng_v2_api  1.5
    '-  Returns the page or fails. No download done, so no events fired
    Public Function getCachedPage(ByVal sCc As String, ByVal sDocno As String, ByVal sKd As String, ByVal iPgNo As Integer, ByRef lTyp As Integer, ByRef bData() As Byte, ByRef lRot As Integer, ByRef lZoom As Integer) As Boolean
        Dim bFound As Boolean
        Dim bImageData() As Byte = Nothing
        ' The document is registered for events before the cache check, so this happens even when
        ' no cache is set.
        Me.m_oEvntMngr.addToRaise(sCc, sDocno, sKd)
        If (Me.m_oCache Is Nothing) Then Return bFound
        bFound = Me.m_oCache.HandlePage(sCc, sDocno, sKd, iPgNo, lTyp, bImageData, lRot, lZoom)
        bData = If(bImageData Is Nothing, Nothing, CType(bImageData.Clone(), Byte()))
        Return bFound
    End Function

    ''' -------------------------
    '- @since cachng_v2_api  1.5 upd 1.11
    '- Gets the Document meta data if available. Should only return if info
    '- is present and not in the download cue, else trigger events.
    Public Function getCachedDocInfo(ByVal sCc As String, ByVal sDocno As String, ByVal sKd As String, ByRef iPgCnt As Integer, ByRef lBib As Integer, ByRef lDsc As Integer, ByRef lClm As Integer, ByRef lFig As Integer, ByRef lRep As Integer) As Boolean
        Dim bOk As Boolean = False
        If (Me.m_oCache Is Nothing) Then Return False
        Call Me.m_oEvntMngr.addToRaise(sCc, sDocno, sKd)
        Call Me.m_oCache.HandleDoc(sCc, sDocno, sKd, iPgCnt, lBib, lDsc, lClm, lFig, lRep)
        ' A document counts as cached only when HandleDoc reports a page count above zero; the
        ' return value of HandleDoc is not used.
        bOk = (iPgCnt > 0)
        If (Me.m_oEvntMngr.isInRaise(sCc, sDocno, sKd) Or (Not bOk)) Then
            ' Page 0 asks for the whole document; the BoostAsync handler maps any page number of
            ' zero or less to 0.
            Me.m_oEvntMngr.RaiseBoostAsync(sCc, sDocno, sKd, 0, m_iChId) 'Fallback if nothing was in cache
        End If
        Return bOk

    End Function

    '- @since imgUCTIDL-57: 20080804 : 0.15
    '- getCachedDocInfo with implicid start dwnld
    '- @since 20080827 imgUCTIDL-66: imilicit start dwnld
    '- Now marks pat as available if it is already downloaded. No events should be fired. 
    Public Function getDocInfoIfAvailable(ByVal sCc As String, ByVal sDocno As String, ByVal sKd As String, ByRef iPgCnt As Integer, ByRef lBib As Integer, ByRef lDsc As Integer, ByRef lClm As Integer, ByRef lFig As Integer, ByRef lRep As Integer) As Boolean
        Dim dwnldDoc As DownloadDocument
        Me.m_oEvntMngr.addToRaise(sCc, sDocno, sKd)

        If (getCachedDocInfo(sCc, sDocno, sKd, iPgCnt, lBib, lDsc, lClm, lFig, lRep)) Then Return True
        ' do only download if entry not in cache
        If (DorviRenGlob.oFlags.isSet(eFlags.OM_AUTOLOAD)) Then
            dwnldDoc = New DownloadDocument
            dwnldDoc.cc = sCc
            dwnldDoc.docno = sDocno
            dwnldDoc.kd = sKd
            dwnldDoc.reqMethod = DownloadDocument.eDocRequestMethod.DC_PREPARE_FP
            dwnldDoc.cacheId = Me.m_iChId
            DorviRenGlob.dwnldManager.startSingleDownload(dwnldDoc)
        End If
        Return False
    End Function

    ''' -------------------------
    '- @since imgUCTIDL-39 0.11 
    '- @see cachng_v2_api  V1.2
    '- Delete Document from cache.
    Public Function deleteDocument(ByVal sCc As String, ByVal sDocno As String, ByVal sKd As String) As Integer
        If (m_oCache Is Nothing) Then Return -1
        ' Removing the document from the event list first keeps its cancellation from being
        ' reported to the host.
        Call m_oEvntMngr.delFromRaise(sCc, sDocno, sKd)
        ' The queued download is cancelled before the files are removed, the same order as in
        ' deleteDocuments.
        DorviRenGlob.dwnldManager.cancelDownloadCcDocnoKd(sCc, sDocno, sKd, Me.m_iChId, IsDefs.eLdStat.DONE_CANCELED)
        m_oCache.deleteDoc(sCc, sDocno, sKd)
        Return 0
    End Function

    '- @since imgUCTIDL-53:Delete Documents form cache.  15.07.2008 : 0.13 
    '- @see cachng_v2_api  V1.2:
    Public Function deleteDocuments(ByVal sDocLst As String) As Integer
        Dim docs As IDictionary(Of String, ILoadListItem)
        Dim iReturn As Integer
        Dim doc As BasicPatentDocument
        ' Without a cache this returns 0, while deleteDocument returns -1 in the same case.
        If (m_oCache Is Nothing) Then Return 0
        ' Entries marked for events are registered here and then removed again in the loop below.
        docs = Me.readXmlList(sDocLst)
        iReturn = 0
        ' remove from Queue so they are not downloaded again and force exit of pauseing request loop
        If (docs.Count > 1) Then DorviRenGlob.dwnldManager.notifyStartMultiEdit()
        For Each doc In docs.Values
            m_oEvntMngr.delFromRaise(doc.cc, doc.docno, doc.kd)
            DorviRenGlob.dwnldManager.cancelDownloadCcDocnoKd(doc.cc, doc.docno, doc.kd, Me.m_iChId, IsDefs.eLdStat.DONE_CANCELED)
        Next
        If (docs.Count > 1) Then DorviRenGlob.dwnldManager.notifyEndMultiEdit()
        iReturn = Me.m_oCache.deleteDocs(docs.Values)

        Return iReturn
    End Function

#End Region

End Class
