' Base for event managers that either raise events directly on the caller's thread or hand them to
' a dedicated "ComEvents" thread. A derived class calls raise and implements raiseNow. In MT mode,
' raise queues the data and signals, and the thread calls raiseNow for each queued item in FIFO
' order. Close signals the thread, waits up to one second, then aborts it.
Namespace common
    Friend MustInherit Class BasicEventManager
        Private m_oBlockedEvents As Queue
        Private m_oRaiseThread As Threading.Thread
        Private ReadOnly m_oWork As New Threading.AutoResetEvent(False)
        Private ReadOnly m_oClose As New Threading.ManualResetEvent(False)
        ''' <summary>
        ''' Fixed at construction; only when it is True does the raiser thread exist.
        ''' </summary>
        Protected m_bMT As Boolean

        ''' <summary>
        ''' raises the event immediatly (no MT-Mgmt)
        ''' </summary>
        Protected MustOverride Function raiseNow(ByVal oEventData As [Object]) As Boolean

        Public Sub New(ByVal bMT As Boolean)
            m_oBlockedEvents = Queue.Synchronized(New Queue())
            m_bMT = bMT
            If m_bMT Then
                initThread()
            End If
        End Sub

        ''' <summary>
        ''' The reference is copied to a local because the raiser thread clears m_oRaiseThread
        ''' itself when it exits.
        ''' </summary>
        Public Sub Close()
            m_oClose.Set()
            Dim oThread As Threading.Thread = m_oRaiseThread
            If Not oThread Is Nothing Then
                If Not oThread.Join(1000) Then
                    oThread.Abort()
                End If
                m_oRaiseThread = Nothing
            End If
        End Sub

        Private Sub initThread()
            ' only start the thread if we are MT
            m_oRaiseThread = New Threading.Thread(AddressOf THREAD_raiser)
            m_oRaiseThread.Name = "ComEvents"
            m_oRaiseThread.Start()
        End Sub

        ''' <summary>
        ''' Work comes first in the array, so a pending batch is raised before close is noticed.
        ''' Items queued after the last wake are not raised once close wins.
        ''' </summary>
        Private Sub THREAD_raiser()
            Dim waiters() As System.Threading.WaitHandle = {m_oWork, m_oClose}
            Dim bContinue As Boolean = True
            Try
                While bContinue
                    If waiters(Threading.WaitHandle.WaitAny(waiters)) Is m_oClose Then
                        m_oRaiseThread = Nothing
                        Exit While
                    Else
                        raiseBlocked()
                    End If
                End While
            Catch oEx As Threading.ThreadAbortException
                m_oRaiseThread = Nothing
            End Try
        End Sub

        ''' <summary>
        ''' shall be called by the Implementation to prepare a Event-Raise
        ''' </summary>
        Protected Sub raise(ByVal oEventData As [Object])
            If m_bMT Then
                m_oBlockedEvents.Enqueue(oEventData)
                m_oWork.Set()
            Else
                raiseNow(oEventData)
            End If
        End Sub

        ''' <summary>
        ''' raises the blocked Events (if any)
        ''' </summary>
        Private Sub raiseBlocked()
            Dim oEventData As Object
            While m_oBlockedEvents.Count > 0
                oEventData = m_oBlockedEvents.Dequeue
                raiseNow(oEventData)
            End While
        End Sub

    End Class
End Namespace
