''' <summary>
''' basis class for thread-response
''' </summary>
Friend Class BaseThreadResponse
    ''' <summary>
    ''' Set by postResponseData to the worker's pool just before the response is handed to the
    ''' response thread, so THREAD_respond can reach the pool through its argument.
    ''' </summary>
    Public oThreadPool As BaseThreadPool
End Class

''' <summary>
''' Basic Thread for Image-Ws-Commands
''' Derive from this class to implement an Thread that will roll a "Send-Receive-Mechanism" 
''' to an Image Web Service.
''' </summary>
Friend MustInherit Class BaseThread
    ''' <summary>
    ''' Set once by setThreadPool when initThreadPool builds the pool, and copied into every
    ''' response this worker posts.
    ''' </summary>
    Protected m_oThreadPool As BaseThreadPool
    Private m_oThread As Threading.Thread
    Private m_oRespThread As Threading.Thread
    Private m_oRespData As BaseThreadResponse
    ''' <summary>
    ''' Busy flag that the pool reads to pick free workers. getFreeThreadBase and Run_ set it. It is
    ''' cleared after each THREAD_send call, when the send loop exits, or by abort.
    ''' </summary>
    Protected m_bLocked As Boolean = False

    ''' <summary>
    ''' Manual-reset, so a single Set wakes both the send loop and the response loop and stays
    ''' signalled; only abort(lWait) resets it again.
    ''' </summary>
    Private ReadOnly m_oCloseThreads As New Threading.ManualResetEvent(False)
    ''' <summary>
    ''' Starts signalled so the first pushLoad passes at once. The send loop sets it after each
    ''' THREAD_send, so a second Run_ blocks until the previous send has finished.
    ''' </summary>
    Private ReadOnly m_oSendDone As New Threading.AutoResetEvent(True)
    ''' <summary>
    ''' Same handshake for responses: pushRespond waits here before overwriting the single
    ''' m_oRespData slot, so a response is not replaced while THREAD_respond is still handling it.
    ''' </summary>
    Private ReadOnly m_oResponseDone As New Threading.AutoResetEvent(True)
    Private ReadOnly m_oSendWork As New Threading.AutoResetEvent(False)
    Private ReadOnly m_oResponseWork As New Threading.AutoResetEvent(False)
    Private m_lPriority As System.Threading.ThreadPriority = Threading.ThreadPriority.Normal

    Protected MustOverride Sub THREAD_send()
    Protected MustOverride Sub THREAD_respond(ByVal oData As BaseThreadResponse)

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Signals both loops to stop, then gives each thread up to one second to leave before aborting
    ''' it. The close event stays set afterwards, so a thread started later exits at its first wait.
    ''' </summary>
    Public Sub Close()
        m_oCloseThreads.Set()
        If Not m_oThread Is Nothing Then
            If Not m_oThread.Join(1000) Then
                m_oThread.Abort()
            End If
            m_oThread = Nothing
        End If
        If Not m_oRespThread Is Nothing Then
            If Not m_oRespThread.Join(1000) Then
                m_oRespThread.Abort()
            End If
            m_oRespThread = Nothing
        End If
    End Sub

    Public Property isLocked() As Boolean
        Get
            Return m_bLocked
        End Get
        Set(ByVal Value As Boolean)
            m_bLocked = Value
        End Set
    End Property

    ''' <summary>
    ''' Only read when Run_ creates a new send thread, so changing it does not affect a send thread
    ''' that is already running.
    ''' </summary>
    Public Property priority() As System.Threading.ThreadPriority
        Get
            Return Me.m_lPriority
        End Get
        Set(ByVal Value As System.Threading.ThreadPriority)
            Me.m_lPriority = Value
        End Set
    End Property

    Public Sub setThreadPool(ByVal oVal As BaseThreadPool)
        m_oThreadPool = oVal
    End Sub

    ''' <summary>
    ''' Gives the send thread up to lWait milliseconds to leave its loop on its own. It resets the
    ''' close event so Run_ can start a fresh thread later, then calls abort() to stop it if it is
    ''' still alive.
    ''' </summary>
    Public Sub abort(ByVal lWait As Int32)
        If m_oThread Is Nothing Then Exit Sub
        Me.m_oCloseThreads.Set()
        Me.m_oThread.Join(lWait)
        Me.m_oCloseThreads.Reset()
        Me.abort()
    End Sub

    ''' <summary>
    ''' The thread-id check lets THREAD_send call abort from inside the send thread without aborting
    ''' itself; the lock is cleared either way.
    ''' </summary>
    Public Sub abort()
        'tell the thread to suicide, but don't block this thread:
        If Not Me.m_oThread Is Nothing AndAlso Me.m_oThread.ManagedThreadId <> System.Threading.Thread.CurrentThread.ManagedThreadId Then
            Me.m_oThread.Abort()
        End If
        Me.m_bLocked = False
    End Sub

    ''' <summary>
    ''' Entry point for a derived class to start one send. It drops a reference to a dead thread and
    ''' lazily creates the send thread with the current priority. SendDone is set first so pushLoad
    ''' cannot block on a brand-new thread.
    ''' </summary>
    Protected Sub Run_()
        isLocked = True
        If Not m_oThread Is Nothing Then
            If Not m_oThread.IsAlive Then
                m_oThread = Nothing
            End If
        End If
        If m_oThread Is Nothing Then
            m_oSendDone.Set()
            m_oThread = New Threading.Thread(AddressOf THREAD_send_)
            m_oThread.Priority = Me.m_lPriority
            m_oThread.Start()
        End If
        pushLoad()
    End Sub


    Private Sub pushRespond(ByVal oRespData As BaseThreadResponse)
        'wait until the responding thread is able to send the response
        Me.m_oResponseDone.WaitOne()
        Me.m_oRespData = oRespData
        Me.m_oResponseWork.Set()
    End Sub

    Private Sub pushLoad()
        Me.m_oSendDone.WaitOne()
        Me.m_oSendWork.Set()
    End Sub

    ''' <summary>
    ''' WaitAny returns the lowest signalled index, and close is first in the array, so close wins
    ''' over pending work. The Finally runs on normal exit and on abort, clearing the lock and the
    ''' thread reference so the next Run_ starts a new thread.
    ''' </summary>
    Private Sub THREAD_send_()
        Dim events() As Threading.WaitHandle = {m_oCloseThreads, m_oSendWork}
        Try
            While True
                If events(Threading.WaitHandle.WaitAny(events)) Is m_oCloseThreads Then Exit While
                THREAD_send()
                isLocked = False
                m_oSendDone.Set()
            End While
        Catch ex As Threading.ThreadAbortException
        Finally
            isLocked = False
            m_oThread = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Handles one posted response per wake-up, then sets ResponseDone so the next pushRespond may
    ''' store its data.
    ''' </summary>
    Private Sub THREAD_respond_()
        Dim events() As Threading.WaitHandle = {m_oCloseThreads, m_oResponseWork}
        Try
            While True
                If events(Threading.WaitHandle.WaitAny(events)) Is m_oCloseThreads Then Exit While
                ' do some wark with the response data
                THREAD_respond(m_oRespData)
                m_oResponseDone.Set()
            End While
        Catch ex As Threading.ThreadAbortException
        Finally
            m_oRespThread = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Lazily starts the response thread, always at Normal priority regardless of the priority
    ''' property. It stamps the pool onto the data and may block the caller until the previous
    ''' response has been handled.
    ''' </summary>
    Protected Sub postResponseData(ByVal oRespData As BaseThreadResponse)
        If Not m_oRespThread Is Nothing Then
            If Not m_oRespThread.IsAlive Then
                m_oRespThread = Nothing
            End If
        End If
        If m_oRespThread Is Nothing Then
            m_oResponseDone.Set()
            m_oRespThread = New Threading.Thread(AddressOf THREAD_respond_)
            m_oRespThread.Priority = Threading.ThreadPriority.Normal
            m_oRespThread.Start()
        End If

        oRespData.oThreadPool = m_oThreadPool

        pushRespond(oRespData)
    End Sub
End Class

''' <summary>
''' Fixed set of workers made by createThread, with the list guarded by a mutex.
''' </summary>
Friend MustInherit Class BaseThreadPool
    Private m_oThreadEx As New Threading.Mutex
    ''' <summary>
    ''' Nothing until initThreadPool runs; closeAll replaces it with an empty list.
    ''' </summary>
    Private m_cThreads As List(Of BaseThread)
    Private ReadOnly m_oCloseThreads As New Threading.ManualResetEvent(False)
    Private m_lPriority As System.Threading.ThreadPriority = Threading.ThreadPriority.Normal

    ' a baseThread has to be created by the client
    Protected MustOverride Function createThread() As BaseThread

    Public Sub New()
    End Sub

    Public Sub Close()
        closeAll()
    End Sub

    ''' <summary>
    ''' Closes every worker under the mutex, then empties the list, so getFreeThreadBase returns
    ''' Nothing until initThreadPool runs again.
    ''' </summary>
    Public Sub closeAll()
        m_oThreadEx.WaitOne()
        Try
            Dim oThreadBase As BaseThread
            For Each oThreadBase In m_cThreads
                oThreadBase.Close()
            Next
            m_cThreads = New List(Of BaseThread)()
        Finally
            m_oThreadEx.ReleaseMutex()
        End Try
    End Sub

    ''' <summary>
    ''' Stored for workers created later and pushed to the existing ones.
    ''' </summary>
    Public WriteOnly Property priority() As System.Threading.ThreadPriority
        Set(ByVal Value As System.Threading.ThreadPriority)
            m_lPriority = Value
            If Not m_cThreads Is Nothing Then
                Dim oThreadBase As BaseThread
                For Each oThreadBase In m_cThreads
                    oThreadBase.priority = Value
                Next
            End If
        End Set
    End Property

    ''' <summary>
    ''' Uses the non-waiting abort() on each worker.
    ''' </summary>
    Public Sub abortAll()
        m_oThreadEx.WaitOne()
        Try
            Dim oBaseThread As BaseThread
            For Each oBaseThread In m_cThreads
                oBaseThread.abort()
                oBaseThread.isLocked = False
            Next
        Finally
            m_oThreadEx.ReleaseMutex()
        End Try
    End Sub

    ''' <summary>
    ''' Creates lSize workers but starts no threads; each worker starts its threads lazily on first
    ''' use. A value of zero or less gives an empty pool, so getFreeThreadBase returns Nothing.
    ''' </summary>
    Public Sub initThreadPool(ByRef lSize As Int32)
        m_oThreadEx.WaitOne()
        Try
            m_cThreads = New List(Of BaseThread)()
            For i As Int32 = 1 To lSize
                Dim oNewThreadBase As BaseThread = createThread()
                oNewThreadBase.priority = m_lPriority
                oNewThreadBase.setThreadPool(Me)
                m_cThreads.Add(oNewThreadBase)
            Next
        Finally
            m_oThreadEx.ReleaseMutex()
        End Try
    End Sub

    ''' <summary>
    ''' Only reports; it reserves nothing, so another caller may take the free worker before
    ''' getFreeThreadBase runs.
    ''' </summary>
    Public ReadOnly Property hasFreeThread() As Boolean
        Get
            Dim res As Boolean = False

            m_oThreadEx.WaitOne()
            Try

                For Each oBaseThread As BaseThread In m_cThreads
                    If Not oBaseThread.isLocked Then
                        Return True
                    End If
                Next


            Finally
                m_oThreadEx.ReleaseMutex()
            End Try


            Return False
        End Get
    End Property

    ''' <summary>
    ''' Test and set happen under the mutex, so two callers cannot reserve the same worker. It
    ''' returns the first unlocked worker in list order, or Nothing when all are busy.
    ''' </summary>
    Public Function getFreeThreadBase() As BaseThread
        m_oThreadEx.WaitOne()
        Try
            For Each oBaseThread As BaseThread In m_cThreads
                If Not oBaseThread.isLocked Then
                    oBaseThread.isLocked = True
                    Return oBaseThread
                End If
            Next
        Finally
            m_oThreadEx.ReleaseMutex()
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' True while any worker is marked busy.
    ''' </summary>
    Public ReadOnly Property isRunning() As Boolean
        Get
            For Each freeThreadBase As BaseThread In m_cThreads
                If freeThreadBase.isLocked() Then Return True
            Next
            Return False
        End Get
    End Property
End Class
