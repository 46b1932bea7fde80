' A wait handle that gives many threads shared, re-entrant access through WaitOne and release, and
' one thread exclusive access through lock and unlock. m_oOwners counts each thread's shared holds
' and m_lAccCount their total, both under m_oInternalLock. m_oLocker is held by the exclusive
' owner, and m_oOwnerCheck is set on each release so a thread in lock re-checks. Every WaitOne
' needs a matching release, and unlock must run on the thread that called lock, since only its
' owner can release a mutex.
Imports System.Threading

Namespace common
Friend Class LockableSemaphore
  Inherits WaitHandle

  Private m_oInternalLock As New Mutex(False)
  Private m_oLocker As New Mutex
  Private m_oOwnerCheck As New AutoResetEvent(True)
  Protected m_oOwners As New Dictionary(Of Integer, Integer)(50)
  Protected m_iExcOwner As Integer
  Private m_lAccCount As Long

  Public Sub New(ByVal bInitiliallyOwned As Boolean)
    If (bInitiliallyOwned = True) Then
      Call m_oLocker.WaitOne()
    End If
  End Sub

  Private Sub initThread()
    Call m_oInternalLock.WaitOne()
    Try
      If (m_oOwners.ContainsKey(Thread.CurrentThread.ManagedThreadId) = False) Then
        m_oOwners.Item(Thread.CurrentThread.ManagedThreadId) = 0
      End If
    Finally
      Call m_oInternalLock.ReleaseMutex()
    End Try
  End Sub

  Protected Function getAccess() As Integer
    Dim lAccesses As Integer = 0
    Return If(m_oOwners.TryGetValue(Thread.CurrentThread.ManagedThreadId, lAccesses), lAccesses, 0)
  End Function

  Protected Function isExcOwner() As Boolean
    Return (Thread.CurrentThread.ManagedThreadId = m_iExcOwner)
  End Function

  Private Function incAccess() As Boolean
    Dim lOld As Object = m_oOwners.Item(Thread.CurrentThread.ManagedThreadId)
    Call m_oInternalLock.WaitOne()
    Try
      ' A thread that already holds shared access may add more without touching m_oLocker, so its
      ' nested waits still succeed while another thread sits in lock.
      If (lOld > 0) Then
        m_oOwners.Item(Thread.CurrentThread.ManagedThreadId) += 1
        m_lAccCount += 1
        Return True
      End If

      ' The mutex is taken without waiting and released at once, which only checks that no other
      ' thread holds exclusive access. The exclusive owner itself passes, because a mutex is
      ' re-entrant.
      If Not m_oLocker.WaitOne(0, False) Then Return False

      m_oOwners.Item(Thread.CurrentThread.ManagedThreadId) += 1
      m_lAccCount += 1
      Call m_oLocker.ReleaseMutex()

      Return True
    Finally
      Call m_oInternalLock.ReleaseMutex()
    End Try
  End Function

  Private Sub decAccess()
    Call m_oInternalLock.WaitOne()
    m_oOwners.Item(Thread.CurrentThread.ManagedThreadId) -= 1
    m_lAccCount -= 1
    Call m_oInternalLock.ReleaseMutex()
    Call m_oOwnerCheck.Set()
  End Sub

  Public Overridable Sub [lock]()
    Dim bExitLoop As Boolean = False
    Dim bLockedInternal As Boolean = False
    Dim lCurrentThreadId As Long = Thread.CurrentThread.ManagedThreadId
    Call initThread()
    Call m_oInternalLock.WaitOne()
    ' The caller's own shared holds are taken out of the counts while it waits for m_oLocker.
    ' Otherwise a second thread already inside lock could never find its count equal to the total,
    ' and both would wait forever. The holds are added back once the mutex is taken.
    Dim lLastSnapshot As Long = m_oOwners.Item(Thread.CurrentThread.ManagedThreadId)
    m_oOwners.Item(Thread.CurrentThread.ManagedThreadId) -= lLastSnapshot
    m_lAccCount -= lLastSnapshot
    Call m_oInternalLock.ReleaseMutex()
    If (lLastSnapshot > 0) Then Call m_oOwnerCheck.Set()

    Call m_oLocker.WaitOne()
    Call m_oInternalLock.WaitOne()
    m_oOwners.Item(Thread.CurrentThread.ManagedThreadId) += lLastSnapshot
    m_lAccCount += lLastSnapshot
    Call m_oInternalLock.ReleaseMutex()

    Do Until (bExitLoop = True)
      Dim c As Integer
      Dim cAcc As Long

      ' After a second with no release, the total is rebuilt from the per-thread counts, and the
      ' internal lock is kept for the check below.
      If (m_oOwnerCheck.WaitOne(1000, False) = False) Then
        c = 0
        cAcc = 0
        Call m_oInternalLock.WaitOne()
        bLockedInternal = True
        For Each c In m_oOwners.Values
          cAcc += c
        Next
        m_lAccCount = cAcc
      End If

      If (bLockedInternal = False) Then
        Call m_oInternalLock.WaitOne()
      End If

      ' Thread A with 2 holds and thread B with 1 give a total of 3, so A keeps looping; once B
      ' releases, 2 equals 2 and A becomes the sole owner.
      If (m_oOwners.Item(Thread.CurrentThread.ManagedThreadId) = m_lAccCount) Then
        ' if we get here then our thread is the sole owner of the object
        bExitLoop = True
        m_iExcOwner = Thread.CurrentThread.ManagedThreadId
      End If

      Call m_oInternalLock.ReleaseMutex()

      bLockedInternal = False
    Loop

    Call m_oOwnerCheck.Set()
  End Sub

  Public Overridable Sub unlock()
    ' Managed thread ids are positive, so -1 makes isExcOwner false for every thread.
    m_iExcOwner = -1
    Call m_oLocker.ReleaseMutex()
  End Sub

  Public Overrides Function WaitOne(ByVal millisecondsTimeout As Integer, ByVal exitContext As Boolean) As Boolean
    Dim lCurrentThread As Integer = Thread.CurrentThread.ManagedThreadId
    Call initThread()

    If (incAccess() = True) Then Return True
    ' Here the mutex serves only as a wait for the exclusive owner to leave, so it is released at
    ' once. If another thread takes it before incAccess runs, the wait starts again with the full
    ' timeout.
    If (m_oLocker.WaitOne(millisecondsTimeout, False) = True) Then
      Call m_oLocker.ReleaseMutex()
      If (incAccess() = True) Then Return True
      Return WaitOne(millisecondsTimeout, exitContext)
    End If
    Return False
  End Function

  Public Overrides Function WaitOne(ByVal timeout As TimeSpan, ByVal exitContext As Boolean) As Boolean
    Return WaitOne(timeout.TotalMilliseconds, exitContext)
  End Function

  Public Overrides Function WaitOne() As Boolean
    Return WaitOne(-1, False)
  End Function

  Public Overridable Sub release()
    Call decAccess()
  End Sub
End Class
End Namespace
