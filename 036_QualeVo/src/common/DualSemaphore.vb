Imports System
Imports System.Threading

Namespace common
    ''' <summary>
    ''' A kind of semaphore
    ''' With two counters in one class
    ''' The incrementing of A is only possible if B = 0 (so WaitOneSecond followed by WaitOne has to end with WaitOne, releaseOne and are needed)
    ''' Same for B.
    ''' The counters can both be incremented at the same time.
    ''' Be sure to run the races only for the allowed time or shorter because blocking a long time is forbidden as it keeps one side empty. 
    ''' If one side is empty no increasing on the other side is allowed, it has to wait.
    ''' The shortest race allowed is one side at a time (while the other is not incrementing).  
    ''' </summary>
    Class DualSemaphore
        Inherits System.Threading.WaitHandle

        ''' <summary>
        ''' Auto-reset, so each successful wait on either side consumes it. It is set again only
        ''' when one side's count falls to zero. Until then a further WaitOne or WaitOneSecond
        ''' blocks here.
        ''' </summary>
        Private m_oRaceLock As New AutoResetEvent(True)

        Private m_oInternalLock As New Mutex(False)

        ''' <summary>
        ''' Set means that side has no holders. It is taken on the count's 0→1 step and set again on
        ''' the 1→0 step.
        ''' </summary>
        Private m_oFirstNullLock As New AutoResetEvent(True)
        Private m_oSecondNullLock As New AutoResetEvent(True)

        Private m_oFirstLock As New ManualResetEvent(True)
        Private m_oSecondLock As New ManualResetEvent(True)

        Private m_iFirstAccessCount As Int64
        Private m_iSecondAccessCount As Int64

        Private Sub incFirst()
            ' internal mutex fuer accesscount
            m_oInternalLock.WaitOne()
            ' Only the first holder of this side takes the null event, so the event stays reset
            ' while any holder of this side remains.
            If m_iFirstAccessCount = 0 Then
                ' sind wir die ersten, dann ur auf alle Threads des alten counters warten
                m_oFirstNullLock.WaitOne()
            End If

            m_iFirstAccessCount = m_iFirstAccessCount + 1

            m_oInternalLock.ReleaseMutex()
        End Sub

        Private Sub decFirst()
            ' internal mutex fuer accesscount
            m_oInternalLock.WaitOne()

            m_iFirstAccessCount = m_iFirstAccessCount - 1
            ' A release with no matching successful wait drives the count below zero and throws
            ' here.
            If m_iFirstAccessCount < 0 Then
                Throw New AbandonedMutexException
            ElseIf m_iFirstAccessCount = 0 Then
                m_oFirstNullLock.Set()
                ' The last holder leaving also sets the race event, which lets the next waiter of
                ' either side through.
                m_oRaceLock.Set()
            End If

            m_oInternalLock.ReleaseMutex()
        End Sub

        Private Sub incSecond()
            ' internal mutex fuer accesscount
            m_oInternalLock.WaitOne()
            If m_iSecondAccessCount = 0 Then
                ' sind wir die ersten, dann ur auf alle Threads des alten counters warten
                m_oSecondNullLock.WaitOne()
            End If

            m_iSecondAccessCount = m_iSecondAccessCount + 1

            m_oInternalLock.ReleaseMutex()
        End Sub

        Private Sub decSecond()
            ' internal mutex fuer accesscount
            m_oInternalLock.WaitOne()

            m_iSecondAccessCount = m_iSecondAccessCount - 1
            If m_iSecondAccessCount < 0 Then
                Throw New AbandonedMutexException
            ElseIf m_iSecondAccessCount = 0 Then
                m_oSecondNullLock.Set()
                m_oRaceLock.Set()
            End If

            m_oInternalLock.ReleaseMutex()
        End Sub

        ''' <summary>
        ''' Call only after a successful WaitOne; each call undoes exactly one increment of the
        ''' first count.
        ''' </summary>
        Public Sub releaseOne()
            decFirst()
        End Sub

        Public Overrides Function WaitOne(ByVal millisecondsTimeout As Integer, _
        ByVal exitContext As Boolean) As Boolean
            ' wait for permission
            If WaitHandle.WaitAll(New System.Threading.WaitHandle() {m_oRaceLock, m_oSecondNullLock, m_oFirstLock}, millisecondsTimeout, exitContext) = False Then
                Return False
            End If

            ' WaitAll took the second null event only to check that the second side was empty.
            incFirst()

            ' The event is set again so the check above does not keep the second side blocked
            ' while this side is held.
            m_oSecondNullLock.Set()
            Return True
        End Function
        Public Overrides Function WaitOne(ByVal timeout As TimeSpan, _
        ByVal exitContext As Boolean) As Boolean
            ' -1 ms, as from an infinite TimeSpan, becomes -1 and waits without limit. More than
            ' Integer.MaxValue ms throws OverflowException in CInt.
            Return WaitOne(CInt(timeout.TotalMilliseconds), exitContext)
        End Function
        Public Overrides Function WaitOne() As Boolean
            ' -1 means no timeout.
            Return WaitOne(-1, False)
        End Function

        ''' <summary>
        ''' Call only after a successful WaitOneSecond.
        ''' </summary>
        Public Sub releaseSecond()
            decSecond()
        End Sub

        Public Function WaitOneSecond(ByVal millisecondsTimeout As Integer, _
        ByVal exitContext As Boolean) As Boolean
            ' wait for permission
            If WaitHandle.WaitAll(New System.Threading.WaitHandle() {m_oRaceLock, m_oFirstNullLock, m_oSecondLock}, millisecondsTimeout, exitContext) = False Then
                Return False
            End If

            incSecond()

            ' Mirror of WaitOne: the first null event is only checked, then set again.
            m_oFirstNullLock.Set()
            Return True
        End Function
        Public Function WaitOneSecond(ByVal timeout As TimeSpan, _
        ByVal exitContext As Boolean) As Boolean
            Return WaitOneSecond(CInt(timeout.TotalMilliseconds), exitContext)
        End Function
        Public Function WaitOneSecond() As Boolean
            Return WaitOneSecond(-1, False)
        End Function
    End Class
End Namespace
