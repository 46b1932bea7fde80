Imports System
Imports System.Threading

Namespace Threading
Public Class Thread
  Private Shared meMutex As Mutex = New Mutex

  ''' <summary>
  ''' Nothing gives False, and any exception is reported and also gives False.
  ''' </summary>
  Public Shared Function IsAlive(ByRef inTrhead As System.Threading.Thread) As Boolean
    Dim ret As Boolean = False
    Try
      If Not inTrhead Is Nothing Then
        If inTrhead.IsAlive Then
          ret = True
        End If
      End If
    Catch ex As Exception
      Diagnostics.ErrorReporting.ReportError(ex)
      ret = False
    End Try
    Return ret
  End Function

  ''' <summary>
  ''' Aborts a running thread held in inThread and puts a new thread for methodToRun into the
  ''' caller's variable. That thread is not started, so the caller must call Start.
  ''' </summary>
  Public Shared Sub SetThread(ByRef inThread As System.Threading.Thread, ByVal methodToRun As ParameterizedThreadStart)
    If Not inThread Is Nothing Then
      If inThread.IsAlive Then
        inThread.Abort()
      End If
      inThread = Nothing
    End If
    inThread = New System.Threading.Thread(methodToRun)
  End Sub

  ''' <summary>
  ''' Only a live thread is aborted and its variable cleared; a finished thread's reference is left
  ''' as it is.
  ''' </summary>
  Public Shared Sub Kill(ByRef inThread As System.Threading.Thread)
    If IsAlive(inThread) Then
      Try
        inThread.Abort()
        inThread = Nothing
      Catch ex As Exception
        Diagnostics.ErrorReporting.ReportError(ex)
      End Try
    End If
  End Sub

  ''' <summary>
  ''' All callers of this overload share one mutex. Each lock must be matched by ReleaseThread on
  ''' the same thread.
  ''' </summary>
  Public Shared Sub LockThread()
    LockThread(Mutex)
  End Sub

  Public Shared Sub LockThread(ByRef inMutex As Mutex)
    Try
      inMutex.WaitOne()
    Catch ex As Exception
      Diagnostics.ErrorReporting.ReportError(ex)
    End Try
  End Sub

  ''' <summary>
  ''' Returns False if the mutex is not acquired within ms milliseconds.
  ''' </summary>
  Public Shared Function LockThread(ByRef inMutex As Mutex, ByVal ms As Long) As Boolean
    Try
      Return inMutex.WaitOne(ms, True)
    Catch ex As Exception
      Diagnostics.ErrorReporting.ReportError(ex)
      ' The wait that meets an abandoned mutex acquires it all the same.
      Return TypeOf ex Is AbandonedMutexException
    End Try
  End Function

  Public Shared Sub ReleaseThread()
    ReleaseThread(Mutex)
  End Sub

  ''' <summary>
  ''' ReleaseMutex throws when the calling thread does not own the mutex, and that exception is
  ''' reported and swallowed.
  ''' </summary>
  Public Shared Sub ReleaseThread(ByRef inMutex As Mutex)
    Try
      inMutex.ReleaseMutex()
    Catch ex As Exception
      Diagnostics.ErrorReporting.ReportError(ex)
    End Try
  End Sub

  Private Shared ReadOnly Property Mutex() As Mutex
    Get
      If meMutex Is Nothing Then
        meMutex = New Mutex
      End If
      Return meMutex
    End Get
  End Property

End Class
End Namespace
