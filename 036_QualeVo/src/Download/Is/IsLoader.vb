' Feeds documents to the image-server page download, one item per thread request. loadNow pairs
' each free pool thread with the highest-boost item that is not already loading, and finishes
' items from local state where it can. Results arrive as communicator events, which save documents
' and pages. When a thread finishes, its return event calls signalLoad. The communicator is
' created lazily and shared with the thread pool, so the pool must exist before IsInstance first
' runs.
Imports System.Threading
Imports QualeVo.Download.[Is].IsCommunicator

Namespace Download.Is

    Friend Class IsLoader
        Inherits BaseMTLoader

        Private WithEvents m_oThreadPool As IsLoadThreadPool
        Private WithEvents m_oIsInstance As IsCommunicator

        Private WithEvents m_oIsEvents As DownloadEventManager

        Public Sub New(ByVal oDwnld As BaseDownload)
            MyBase.New(oDwnld)
            m_oThreadPool = New IsLoadThreadPool

            m_oThreadPool.initThreadPool(2)

            ' Must follow pool creation, because IsInstance assigns the new communicator to
            ' m_oThreadPool.IsInstance.
            IsInstance()

        End Sub
        Public Overrides Sub Close()
            If m_oThreadPool IsNot Nothing Then m_oThreadPool.Close()
            m_oThreadPool = Nothing
            MyBase.Close()
        End Sub

#Region "IS event"
        Private Sub m_oIsInstance_serverWentOnline() Handles m_oIsInstance.serverWentOnline
            ' The cast holds because IsDownload.createLoader passes itself to this constructor.
            Dim oIs As IsDownload = m_oDwnld
            oIs.notifyServerWentOnline()
        End Sub
#End Region
        Public ReadOnly Property serverOnline() As Boolean
            Get
                Return IsInstance.isOnline
            End Get
        End Property

#Region "Communicator"
        ''' <summary>
        ''' On first use this creates the communicator, subscribes to its download events through
        ''' m_oIsEvents, and gives it to the thread pool, so the threads and this loader talk
        ''' through one instance.
        ''' </summary>
        Public Function IsInstance() As IsCommunicator
            If m_oIsInstance Is Nothing Then
                m_oIsInstance = New IsCommunicator
                m_oIsEvents = m_oIsInstance.downloadEvents
                m_oThreadPool.IsInstance = m_oIsInstance
            End If
            Return m_oIsInstance
        End Function
#End Region

#Region "Requests -> baseclass"
        Protected Overrides Function handleResponse(ByVal oRsp As BaseDwnldThreadResponse) As Boolean
            Return Nothing
        End Function

        Public Overrides ReadOnly Property isLoading() As Boolean
            Get
                Return False
            End Get
        End Property
        Protected Overrides Sub loadNow()
            Dim oThread As IsLoadThread
            Dim oPat As IsLoadItem
            Dim oLst As Hashtable

            ' While the server is offline the download is deactivated and this call blocks,
            ' polling every five seconds, then reactivates it.
            If Not IsInstance.isOnline Then
                m_oDwnld.Deactivate()

                While Not IsInstance.isOnline
                    Thread.Sleep(5000)
                End While

                m_oDwnld.Activate()
            End If

            oThread = m_oThreadPool.getFreeThread
            oPat = getNextPat()

            ' Each pass pairs one free thread with one item; the loop stops when either runs out
            ' or the server goes offline.
            While Not oThread Is Nothing And Not oPat Is Nothing And IsInstance.isOnline

                ' An item finished from local state does not use the thread, so the thread's lock
                ' and the item's Loading flag are released at once.
                If checkLocalCacheAndFinalize(oPat) Then
                    'If cache said, not to load or cache check status -> no matter which, finished
                    oPat.Loading = False
                    oThread.isLocked = False
                Else
                    oLst = New Hashtable
                    oLst.Add(oPat.sCc & oPat.sDocNo & oPat.sKd, oPat)
                    If Not oPat.PgLoadStarted Then
                        m_oDwnld.raise_StartDocLoad(oPat, oPat.pgRqCnt)
                    End If
                    oThread.sendGetPageData(oLst)
                End If

                oPat = getNextPat()
                oThread = m_oThreadPool.getFreeThread
            End While

            ' Whichever of the last thread and item was taken without a partner is released, so
            ' neither stays locked or marked as loading.
            If oThread IsNot Nothing Then
                oThread.isLocked = False
            End If
            If oPat IsNot Nothing Then
                oPat.Loading = False
            End If

        End Sub

        ''' <summary>
        ''' Returns True when the item needs no request. IS_NOTAVAILABLE finalizes the item as
        ''' failed. Otherwise every requested page that is already done on the related document is
        ''' marked Done and Saved. Example: with pgCnt 3, pages 1 and 3 requested and only page 1
        ''' done, the result is False. With no pages requested it is True. A pgCnt of zero or less
        ''' returns False.
        ''' </summary>
        Private Function checkLocalCacheAndFinalize(ByVal oPat As IsLoadItem) As Boolean
            Dim isAlrLoaded As Boolean = True
            If oPat.imgSrvStat = IsLoadItem.eImgSrvStat.IS_NOTAVAILABLE Then
                m_oDwnld.finalizeDocument(oPat, DownloadManager.eLoadFinished.LF_FAILED)
                Return True
            End If

            If oPat.pgCnt <= 0 Then
                Return False
            End If

            For iIt As Int32 = 1 To oPat.pgCnt
                'oPat.pg(iIt) may not be created until yet - this implicit creates it and we avoid ambiguate call
                If CBool(oPat.pgRequested(iIt)) Then
                    'requested
                    If oPat.relatedDoc.pgDone(iIt) Then
                        oPat.pg(iIt).Done = True
                        oPat.pg(iIt).Saved = True
                    Else
                        'not done - not nothing
                        isAlrLoaded = False
                    End If
                End If
            Next

            If isAlrLoaded Then
                m_oDwnld.checkAndFinalize(oPat)
                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' Picks the non-loading item with the greatest boost and keeps the first one seen on a
        ''' tie; with boosts 0, 2, 2 the second item wins. The pick is marked Loading while the
        ''' read-only list is still held, and the finally block returns the list even on error.
        ''' </summary>
        Protected Function getNextPat() As IsLoadItem
            Dim oLst As IDictionary(Of String, ILoadListItem)
            Dim oIterPat As IsLoadItem
            Dim oNextPat As IsLoadItem = Nothing


            oLst = m_oDwnld.loadData.getReadOnlyLoadList
            Try

                oIterPat = Nothing

                For Each oEn As KeyValuePair(Of String, ILoadListItem) In oLst
                    oIterPat = oEn.Value

                    If Not oIterPat.Loading Then
                        If oNextPat Is Nothing Then
                            oNextPat = oIterPat
                        End If
                        If oIterPat.boost > oNextPat.boost Then
                            oNextPat = oIterPat
                        End If

                    End If
                Next

                If oNextPat IsNot Nothing Then
                    oNextPat.Loading = True
                End If

            Finally
                m_oDwnld.loadData.ungetReadOnlyLoadList(oLst)
            End Try

            Return oNextPat
        End Function
#End Region


#Region "Status change"
        Private Sub m_oIsEvents_DocStatusChanged(ByVal oPat As LoadItem, ByVal iStatus As Integer) Handles m_oIsEvents.DocStatusChanged
            'Omega handles this by it self
            Exit Sub
        End Sub

        Private Sub m_oIsEvents_PageStatusChanged(ByVal oPat As LoadItem, ByVal iPgNo As Integer, ByVal iStatus As Integer, ByVal iTyp As Integer, ByRef bRaiseData As Boolean) Handles m_oIsEvents.PageStatusChanged
            bRaiseData = True
            Exit Sub
        End Sub

        Private Sub m_oIsEvents_GotDocInfo(ByVal oPat As LoadItem) Handles m_oIsEvents.GotDocInfo
            saveDoc(oPat)
        End Sub

        Private Sub m_oIsEvents_GotPageData(ByVal oPat As LoadItem, ByVal iPgNo As Integer, ByRef oData() As Byte, ByVal iRot As Integer, ByVal iZoom As Integer) Handles m_oIsEvents.GotPageData
            oPat.pg(iPgNo).Done = True

            savePage(oPat, iPgNo)
        End Sub

        ''' <summary>
        ''' A request the exception handler rates GOOD raises the item's boost by one, so getNextPat
        ''' prefers that item on the next pass. In every case the item becomes selectable again.
        ''' </summary>
        Private Sub m_oIsEvents_PatRequestDone(ByVal oPat As LoadItem, ByVal oEx As LoadException) Handles m_oIsEvents.PatRequestDone
            Dim oRet As eExHandleRet

            oRet = handleException(oEx)

            If oRet = eExHandleRet.GOOD Then
                oPat.boost += 1
            End If

            oPat.Loading = False
        End Sub

#End Region

#Region "Start/End Multiedit"
        ''' <summary>
        ''' The communicator's response start and end bracket the resulting changes as one
        ''' multi-edit on the download.
        ''' </summary>
        Private Sub m_oIsEvents_ResponseStart() Handles m_oIsEvents.ResponseStart
            m_oDwnld.notifyStartMultiEdit()
        End Sub
        Private Sub m_oIsEvents_ResponseEnd() Handles m_oIsEvents.ResponseEnd
            m_oDwnld.notifyEndMultiEdit()
        End Sub
#End Region

#Region "threadpool events"
        Private Sub m_oThreadPool_sendGetPageDataReturn(ByVal oPats As Hashtable) Handles m_oThreadPool.sendGetPageDataReturn
            signalLoad()
        End Sub
#End Region
    End Class
End Namespace
