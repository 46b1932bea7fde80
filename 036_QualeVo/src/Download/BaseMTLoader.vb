Namespace Download
    ''' <summary>
    ''' Asynchronic loader model - Multithreaded
    ''' - Implements the MT (Multithreaded) Save part for the loader. It will be used 
    '''   as base class for all activeThread loaders
    ''' - Implements the dual-threaded save and load procedure for all 
    '''   active thread loaders
    ''' - Needs the procedure LoadNow() to be subclassed
    ''' </summary>
    ''' <remarks></remarks>
    Friend MustInherit Class BaseMTLoader : Inherits BaseLoader
        ''' <summary>
        ''' The list with responses not saved yet
        ''' </summary>
        ''' <remarks></remarks>
        Private m_oRspList As Queue
        ''' <summary>
        ''' Wether or not the threads are initialized for loading
        ''' </summary>
        ''' <remarks></remarks>
        Private m_bThreadsInitialized As Boolean
        ''' <summary>
        ''' The thread that downloads new PATENT_OBJ from the database
        ''' </summary>
        ''' <remarks></remarks>
        Private m_oLoadThread As System.Threading.Thread
        ''' <summary>
        ''' The thread that saves the PATENT_OBJ if they are loaded
        ''' </summary>
        ''' <remarks></remarks>
        Private m_oSaveThread As System.Threading.Thread
        ''' <summary>
        ''' Event for the threads to close
        ''' </summary>
        ''' <remarks></remarks>
        Private m_oCloseThreads As New Threading.ManualResetEvent(False)
        ''' <summary>
        ''' Event if more documents shal be loaded
        ''' </summary>
        ''' <remarks></remarks>
        Private m_oSomethingToLoadEvent As New Threading.AutoResetEvent(True)
        ''' <summary>
        ''' Event if there is something to save
        ''' </summary>
        ''' <remarks></remarks>
        Private m_oSomethingToSaveEvent As New Threading.AutoResetEvent(False)
        ''' <summary>
        ''' Separate load and save threads share this queue, so it is wrapped with
        ''' Queue.Synchronized.
        ''' </summary>
        Public Sub New(ByVal oDwnld As BaseDownload)
            MyBase.New(oDwnld)
            m_oRspList = Queue.Synchronized(New Queue)
        End Sub
        ''' <summary>
        ''' Threads are stopped before the subclass cancel hook and before the base clears the
        ''' download reference they use.
        ''' </summary>
        Public Overrides Sub Close()
            CancelThreads()
            Notify_Cancel()
            MyBase.Close()
        End Sub
        ''' <summary>
        ''' An overrideable responsor method for subclassed loaders.
        ''' If it returns false, the signal threadCount will be canceled
        ''' </summary>
        ''' <param name="oRsp"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Protected MustOverride Function handleResponse( _
            ByVal oRsp As BaseDwnldThreadResponse) As Boolean
        ''' <summary>
        ''' Loads a short batch of images from the database
        ''' </summary>
        ''' <remarks></remarks>
        Protected MustOverride Sub loadNow()
        Protected Overridable Sub Notify_StartLoading()

        End Sub
        Protected Overridable Sub Notify_Cancel()

        End Sub
        ''' <summary>
        ''' Starts the loading process. Initializes the Threads if needed 
        ''' and then loads documents and saves them
        ''' </summary>
        ''' <remarks></remarks>
        Public Overrides Sub StartLoading()
            Notify_StartLoading()
            InitThreads()
        End Sub
        ''' <summary>
        ''' The number of threads which run syncroneously
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Protected Overridable ReadOnly Property threadCount() As Integer
            Get
                Return 2
            End Get
        End Property
        ''' <summary>
        ''' Sets the signal that there is something to save, then the
        ''' neede threads will run the save routines
        ''' </summary>
        ''' <remarks></remarks>
        Protected Sub signalSave()
            m_oSomethingToSaveEvent.Set()
        End Sub
        ''' <summary>
        ''' Sets the Signal that there is something to load, then the
        ''' needed threads will run the loduadThread
        ''' </summary>
        ''' <remarks></remarks>
        Protected Sub signalLoad()
            m_oSomethingToLoadEvent.Set()
        End Sub
        ''' <summary>
        ''' The thread which saves finished patents
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub THREAD_response()
            ' Index 0 is the close event. WaitAny returns the lowest signalled index, so a close
            ' wins over pending saves.
            Dim oWHLst(1) As Threading.WaitHandle

            oWHLst(0) = m_oCloseThreads
            oWHLst(1) = m_oSomethingToSaveEvent

            Try
                Do While True
                    If oWHLst(Threading.WaitHandle.WaitAny(oWHLst)) Is m_oCloseThreads Then Exit Do
                    ' Loop through the list of patents to save
                    Dim bDidSave As Boolean = False
                    Dim lSaveCnt As Integer
                    ' Handles at most 3 responses per wake. If the queue runs dry, lSaveCnt is set
                    ' to 0 and Next moves it to -1.
                    For lSaveCnt = 3 To 1 Step -1
                        Dim oPat As BaseDwnldThreadResponse = _
                            CType(getAndDropNextRsp(), BaseDwnldThreadResponse)

                        If oPat Is Nothing Then
                            lSaveCnt = 0
                        Else
                            ' Save and release it
                            If DorviRenGlob.dwnldManager.loadData.contains(oPat.oPat.relatedDoc) Then
                                Me.handleResponse(oPat)
                            ElseIf m_oDwnld.loadData.contains(oPat.oPat) Then
                                ' The document left the manager's load list (canceled, paused or done) while
                                ' this loader took it: it leaves this loader too, which would else ask for it
                                ' again and again and stay active. An answer of an earlier try leaves the
                                ' item of a new try alone.
                                m_oDwnld.loadData.deleteFromLoadlist(oPat.oPat, False)
                            End If
                            oPat.oPat.Loading = False  ' DONE
                            bDidSave = True
                        End If
                    Next
                    ' lSaveCnt is 0 only after a full batch of 3. The save event is then set
                    ' again, so the rest of the queue is handled on the next pass.
                    If lSaveCnt > -1 Then signalSave()
                    ' Loading resumes only after something was saved and fewer than threadCount *
                    ' 2 responses are waiting. With the default, that is fewer than 4.
                    If bDidSave = True And m_oRspList.Count < threadCount * 2 Then signalLoad()
                Loop
            Catch ex As Threading.ThreadAbortException
                ' Do not worry, it's finished
            End Try
        End Sub
        ''' <summary>
        ''' The thread which loads new patens from the database
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub THREAD_load()
            Dim oWHLst(1) As Threading.WaitHandle

            oWHLst(0) = m_oCloseThreads
            oWHLst(1) = m_oSomethingToLoadEvent

            Try
                Do While True
                    If oWHLst(Threading.WaitHandle.WaitAny(oWHLst)) Is m_oCloseThreads Then Exit Do
                    ' Back-pressure: while the response queue is full, no new batch is loaded. The
                    ' save thread signals again once it drains.
                    If m_oRspList.Count < threadCount * 2 Then

                        loadNow()
                    End If
                Loop
            Catch ex As Threading.ThreadAbortException
                ' Do not worry, it's finished
            End Try
        End Sub
        ''' <summary>
        ''' Closes the threads
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub CancelThreads()
            ' The close event is set first, so both threads leave their wait loop.
            m_oCloseThreads.Set()
            If m_oLoadThread Is Nothing = False Then
                ' Cancel OtherThread
                If m_oLoadThread.ManagedThreadId <> _
                    System.Threading.Thread.CurrentThread.ManagedThreadId Then

                    ' Each thread gets up to one second to stop before it is aborted.
                    If m_oLoadThread.Join(1000) = False Then
                        m_oLoadThread.Abort()
                    End If
                End If
                m_oLoadThread = Nothing
            End If
            If m_oSaveThread Is Nothing = False Then
                If m_oSaveThread.ManagedThreadId <> _
                    System.Threading.Thread.CurrentThread.ManagedThreadId Then

                    If m_oSaveThread.Join(1000) = False Then
                        m_oSaveThread.Abort()
                    End If
                End If
                m_oSaveThread = Nothing
            End If
            ' Pending responses are dropped, and the flag is cleared so the next StartLoading
            ' creates new threads.
            clearRsp()
            m_bThreadsInitialized = False
        End Sub
        ''' <summary>
        ''' Initializes the threads if they are not initialized yet
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub InitThreads()
            ' A Static local in an instance method exists once per instance, so this mutex guards
            ' only this loader's threads.
            Static oLoadThreadMutex As New Threading.Mutex()
            ' Set before the initialized check, so threads that are already running wake up for
            ' the new work.
            m_oSomethingToLoadEvent.Set()
            If m_bThreadsInitialized = True Then Exit Sub
            oLoadThreadMutex.WaitOne()
            Try
                ' Checked again under the mutex, so two callers cannot both start threads.
                If Me.m_bThreadsInitialized = True Then Exit Sub
                ' The close event is reset before starting, so new threads do not exit at once.
                m_oCloseThreads.Reset()
                If m_oSaveThread Is Nothing = False Then
                    ' Threads that have ended are replaced rather than reused.
                    If m_oSaveThread.IsAlive = False Then m_oSaveThread = Nothing
                End If
                If m_oSaveThread Is Nothing Then
                    m_oSaveThread = New Threading.Thread(AddressOf THREAD_response)
                    m_oSaveThread.Start()
                End If
                If m_oLoadThread Is Nothing = False Then
                    If m_oLoadThread.IsAlive = False Then m_oLoadThread = Nothing
                End If
                If m_oLoadThread Is Nothing Then
                    m_oLoadThread = _
                        New Threading.Thread(AddressOf THREAD_load)
                    m_oLoadThread.Start()
                End If
                m_bThreadsInitialized = True
            Finally
                oLoadThreadMutex.ReleaseMutex()
            End Try
        End Sub
        ''' <summary>
        ''' Sets the queue of not processed loaded documents to an new
        ''' empty object
        ''' </summary>
        ''' <remarks></remarks>
        Protected Sub clearRsp()
            m_oRspList = Queue.Synchronized(New Queue)
        End Sub
        ''' <summary>
        ''' Adds a new entry to the queue of not processed loaded PATENT_OBJ
        ''' and starts the save thread
        ''' </summary>
        ''' <param name="oRsp"></param>
        ''' <remarks></remarks>
        Protected Sub addRsp(ByVal oRsp As BaseThreadResponse)
            ' Enqueues first, then wakes the save thread, so the wake always finds the response.
            m_oRspList.Enqueue(oRsp) : signalSave()
        End Sub
        ''' <summary>
        ''' Gets and drops the latest result of the list of not processed
        ''' request results
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Protected Function getAndDropNextRsp() As BaseThreadResponse
            ' Returns the oldest queued response, or Nothing when the queue is empty.
            If m_oRspList.Count = 0 Then Return Nothing
            Try
                ' Dequeue throws if another thread empties the queue after the Count check.
                ' Nothing is returned in that case.
                Return CType(m_oRspList.Dequeue, BaseThreadResponse)
            Catch ex As Exception
                Return Nothing
            End Try
        End Function
    End Class
End Namespace
