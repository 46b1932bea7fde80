' Moves image-cache page and document work onto one shared background thread so the callers return
' at once. All instances share the synchronized job queue, the worker thread, the wake and close
' events, and a use count. The first constructor (or one after the thread has died) starts the
' thread, and the Close that brings the count back to zero stops it. HandlePage and HandleDoc
' capture their arguments in Job objects, enqueue them and signal the thread. The thread drains
' the queue in order; each job calls its own cache and, if an event manager was attached through
' monitorStatus, reports results through it.
Namespace common
    Class AsyncCacheAccess
        ''' <summary>
        ''' Auto-reset: several enqueues before the thread wakes collapse into one wake-up, which is
        ''' why the worker drains the whole queue each time.
        ''' </summary>
        Private Shared ReadOnly m_oWork As New System.Threading.AutoResetEvent(False)
        ''' <summary>
        ''' Replaced whenever a new thread is started, so a close signal left over from an earlier
        ''' thread does not stop the new one.
        ''' </summary>
        Private Shared m_oClose As New System.Threading.ManualResetEvent(False)

        Private Shared m_oThread As System.Threading.Thread
        ''' <summary>
        ''' Created on first construction and shared, so jobs from every instance run one after
        ''' another on the single thread.
        ''' </summary>
        Private Shared m_oQuery As Queue
        Private m_oCache As ImgDwnldCache
        Private m_oEventMng As BasicImageEvents = Nothing
        ''' <summary>
        ''' Number of open instances; the thread is stopped when it returns to zero.
        ''' </summary>
        Private Shared m_iUseCount As Int32 = 0

        Public Sub New(ByVal oCache As ImgDwnldCache)
            If m_oQuery Is Nothing Then m_oQuery = Queue.Synchronized(New Queue)
            m_oCache = oCache

            If Not m_oThread Is Nothing Then
                If Not m_oThread.IsAlive Then
                    m_oThread = Nothing
                End If
            End If

            If m_oThread Is Nothing Then
                m_oClose = New System.Threading.ManualResetEvent(False)
                m_oThread = New System.Threading.Thread(AddressOf THREAD_WORK)
                m_oThread.Name = "ASYNCCACHE"
                m_oThread.Start()
            End If

            m_iUseCount += 1
        End Sub

        ''' <summary>
        ''' Each job copies the event manager when it is created, so this affects only jobs queued
        ''' afterwards.
        ''' </summary>
        Public Sub monitorStatus(ByVal oEventMng As BasicImageEvents)
            Me.m_oEventMng = oEventMng
        End Sub

        Public Sub Close()
            m_iUseCount -= 1

            If m_iUseCount = 0 Then
                m_oClose.Set()
                If Not m_oThread Is Nothing Then
                    If Not m_oThread.Join(1000) Then
                        m_oThread.Abort()
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' The ByRef values are copied into the job immediately, but the data array is a reference,
        ''' so later changes to its contents are seen by the job. It always returns True; the cache
        ''' result is reported only through RaiseGotPageData.
        ''' </summary>
        Public Function HandlePage(ByRef cc As String, ByRef docno As String, ByRef kd As String, _
                                          ByRef pgno As Integer, ByRef typ As Integer, ByRef data As Byte(), _
                                          ByRef lRot As Integer, ByRef lZoom As Integer) As Boolean
            Dim oNewJob As New JobHandlePage(Me.m_oCache, Me.m_oEventMng, cc, docno, kd, pgno, typ, data, lRot, lZoom)
            m_oQuery.Enqueue(oNewJob)
            m_oWork.Set()
            Return True
        End Function

        Public Function HandleDoc(ByRef cc As String, ByRef docno As String, ByRef kd As String, _
                                         ByRef pgCnt As Integer, ByRef bibs As Integer, ByRef dscs As Integer, ByRef clms As Integer, _
                                         ByRef figs As Integer, ByRef reps As Integer) As Boolean
            Dim oNewJob As New JobHandleDoc(Me.m_oCache, Me.m_oEventMng, cc, docno, kd, pgCnt, bibs, dscs, clms, figs, reps)
            m_oQuery.Enqueue(oNewJob)
            m_oWork.Set()
            Return True
        End Function

        ''' <summary>
        ''' If both events are set, WaitAny picks work first because it has the lower index. Even
        ''' after close, the inner loop drains the queue, so jobs queued before Close still run.
        ''' </summary>
        Private Shared Sub THREAD_WORK()
            Dim locks() As System.Threading.WaitHandle = {m_oWork, m_oClose}
            Dim bRun As Boolean = True
            Try
                While bRun
                    If locks(System.Threading.WaitHandle.WaitAny(locks)) Is m_oClose Then
                        bRun = False
                    End If
                    Dim cacheJob As Job
                    While m_oQuery.Count > 0
                        cacheJob = m_oQuery.Dequeue

                        If Not cacheJob Is Nothing Then
                            cacheJob.callNow()
                        End If
                    End While

                End While
            Catch ex As Threading.ThreadAbortException
            End Try
            m_oClose = Nothing
        End Sub

        ''' <summary>
        ''' Snapshot of one request, run later on the worker thread.
        ''' </summary>
        Private MustInherit Class Job
            Protected m_sCc As String
            Protected m_sDocno As String
            Protected m_sKd As String
            Protected m_oCache As ImgDwnldCache
            Protected m_oEventMng As BasicImageEvents
            Protected m_lOldDocStat As Int32

            Public Sub New(ByVal oCache As ImgDwnldCache, ByVal oEventMng As BasicImageEvents, ByVal cc As String, ByVal docno As String, ByVal kd As String)
                Me.m_oCache = oCache
                Me.m_oEventMng = oEventMng
                Me.m_sCc = cc
                Me.m_sDocno = docno
                Me.m_sKd = kd
            End Sub

            Protected Sub startMonitorDocStatus()
                If Not Me.m_oEventMng Is Nothing Then
                    m_lOldDocStat = m_oCache.GetDocStatus(m_sCc, m_sDocno, m_sKd, 0)
                End If
            End Sub

            ''' <summary>
            ''' Reads the document status (page argument 0) again and raises the change event only
            ''' when it differs from the snapshot taken before the job.
            ''' </summary>
            Protected Sub endMonitorDocStatus()
                If Not Me.m_oEventMng Is Nothing Then
                    Dim oldStat As Int32 = m_oCache.GetDocStatus(m_sCc, m_sDocno, m_sKd, 0)
                    Dim nStat As Int32
                    If oldStat <> m_lOldDocStat Then
                        m_oEventMng.RaiseDocStatusChanged(m_sCc, m_sDocno, m_sKd, oldStat, nStat)
                    End If
                End If
                ' Assigning Nothing to an Int32 stores 0.
                m_lOldDocStat = Nothing
            End Sub

            Public MustOverride Sub callNow()
        End Class

        Private Class JobHandlePage
            Inherits Job

            Protected m_iPgNo As Int32
            Protected m_iTyp As Int32
            Protected m_dData As Byte()
            Protected m_iRot As Int32
            Protected m_iZoom As Int32

            Public Sub New(ByVal oCache As ImgDwnldCache, ByVal oEventMng As BasicImageEvents, _
                           ByRef cc As String, ByRef docno As String, ByRef kd As String, _
                           ByRef pgno As Integer, ByRef typ As Integer, ByRef data As Byte(), _
                           ByRef lRot As Integer, ByRef lZoom As Integer)
                MyBase.New(oCache, oEventMng, cc, docno, kd)

                m_iPgNo = pgno
                m_iTyp = typ
                m_dData = data
                m_iRot = lRot
                m_iZoom = lZoom
            End Sub

            ''' <summary>
            ''' The page event is raised only when an event manager is attached and the cache call
            ''' returned True.
            ''' </summary>
            Public Overrides Sub callNow()
                startMonitorDocStatus()
                Dim rt As Boolean = m_oCache.HandlePage(m_sCc, m_sDocno, m_sKd, m_iPgNo, m_iTyp, m_dData, m_iRot, m_iZoom)
                endMonitorDocStatus()
                If Not Me.m_oEventMng Is Nothing And rt Then
                    m_oEventMng.RaiseGotPageData(m_sCc, m_sDocno, m_sKd, m_iPgNo, m_dData, m_iRot, m_iZoom)
                End If
            End Sub
        End Class

        Private Class JobHandleDoc
            Inherits Job

            Protected m_iPgCnt As Int32
            Protected m_iBibPos As Int32
            Protected m_iDscPos As Int32
            Protected m_iClmPos As Int32
            Protected m_iFigPos As Int32
            Protected m_iRepPos As Int32

            Public Sub New(ByVal oCache As ImgDwnldCache, ByVal oEventMng As BasicImageEvents, _
                           ByRef cc As String, ByRef docno As String, ByRef kd As String, _
                           ByRef pgCnt As Integer, ByRef bibs As Integer, ByRef dscs As Integer, ByRef clms As Integer, _
                           ByRef figs As Integer, ByRef reps As Integer)
                MyBase.New(oCache, oEventMng, cc, docno, kd)

                m_iPgCnt = pgCnt
                m_iBibPos = bibs
                m_iDscPos = dscs
                m_iClmPos = clms
                m_iFigPos = figs
                m_iRepPos = reps
            End Sub

            Public Overrides Sub callNow()
                ' No status monitoring or events for documents, and the cache result is ignored.
                m_oCache.HandleDoc(m_sCc, m_sDocno, m_sKd, m_iPgCnt, m_iBibPos, m_iDscPos, m_iClmPos, m_iFigPos, m_iRepPos)
            End Sub
        End Class
    End Class

End Namespace
