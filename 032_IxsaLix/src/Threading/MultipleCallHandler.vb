Imports System.Threading
Imports System.Collections.Generic

Namespace Threading
Partial Public Class MultipleCallHandler
  Partial Private Class WaitObject
    Private meMayHandle As Boolean
    Private meForceExit As Boolean
    Private meTime As DateTime
    Private meTimeLimit As Long

    Public Sub Cancel()
      meMayHandle = False
      meForceExit = True
    End Sub

    Public ReadOnly Property Ready() As Boolean
      Get
        Return (DateTime.Now - meTime).TotalMilliseconds >= meTimeLimit
      End Get
    End Property

    ''' <summary>
    ''' Polls every 50 ms until Cancel is called or meTimeLimit ms have passed since meTime, then
    ''' returns meMayHandle, which Cancel sets to False.
    ''' </summary>
    Public Function Wait() As Boolean
      Do While Not (meForceExit Or Ready)
        System.Threading.Thread.Sleep(50)
      Loop
      Return meMayHandle
    End Function
  End Class

  Private meList As New List(Of WaitObject)
  Private mFirstCallMayHandle As Boolean = True

  Public Sub New()
  End Sub

  Public Sub New(ByVal firstCallMayHandle As Boolean)
    Me.mFirstCallMayHandle = firstCallMayHandle
  End Sub

  ''' <summary>
  ''' Each call cancels every pending waiter, whose Wait then returns False. On an empty list it
  ''' returns True at once if mFirstCallMayHandle is set. Waiting runs outside the lock so later
  ''' calls can cancel it.
  ''' </summary>
  Public Function MayHandle(ByVal inTimeLimit As Long) As Boolean
    Dim newWait As New WaitObject(inTimeLimit)
    SyncLock Me
      HandleObjects()
      If meList.Count = 0 Then
        meList.Add(newWait)
        If mFirstCallMayHandle Then
          Return True
        End If
      Else
        meList.Add(newWait)
      End If
    End SyncLock
    Return newWait.Wait()
  End Function

  Private Sub HandleObjects()
    If meList.Count > 0 Then
      ' Cancelled waiters stay listed until their limit passes, so a call arriving soon after is
      ' not treated as first.
      For index As Long = meList.Count - 1 To 0 Step -1
        meList(index).Cancel()
        If meList(index).Ready = True Then
          meList.RemoveAt(index)
        End If
      Next
    End If
  End Sub

End Class
End Namespace
