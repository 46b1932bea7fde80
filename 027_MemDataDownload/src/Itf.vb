''' <summary>
''' Tracks download requests for members and raises DownloadReady once every requested parameter is
''' loaded. Init must run before any other call, because it creates the DownloadQueue whose MemList
''' holds every member's state. AddMember clears earlier cancellations for those ids, queues the
''' work and starts a worker thread. The worker polls until the members are Ready and then raises
''' the event with the members that were not cancelled. The cancel list is shared between the caller
''' and the workers, so it is read and changed only under SyncLock Me.
''' </summary>
Public Class Itf
    Public Event DownloadReady(ByVal mem As MemberList, ByVal opt As DownloadParameterType)
    Private meDownloadQueue As DownloadQueue = Nothing
    ''' <summary>
    ''' Holds cancelled member ids as keys, with each value equal to its key, so the dictionary
    ''' serves as a set.
    ''' </summary>
    Private meCancelList As New Dictionary(Of Integer, Integer)

  Public Sub Init(ByVal usrId As Long)
    meDownloadQueue = New DownloadQueue(usrId)
  End Sub

  Public Sub ClearCache()
    meDownloadQueue.MemList.Clear()
  End Sub

  Public Sub SetMemFamId(memId As Integer, famId As Integer)
    ' Replaces any earlier mapping. XMLCreator.AddTab reads this map to fill the famId column of
    ' each request row.
    If Glob.MemFamIdLst.ContainsKey(memId) Then Glob.MemFamIdLst.Remove(memId)
    Glob.MemFamIdLst.Add(memId, famId)
  End Sub

  Public Sub SetMemDocId(memId As Integer, docId As Integer)
    ' XMLCreator sends this document id in place of the member id when the table's additional
    ' parameters contain "ISDOCID: TRUE".
    If Glob.MemDocIdLst.ContainsKey(memId) Then Glob.MemDocIdLst.Remove(memId)
    Glob.MemDocIdLst.Add(memId, docId)
  End Sub

    Public Sub AddMember(ByVal mem() As Integer, ByVal opt As DownloadParameterType)
        AddMember(mem, opt, {})
    End Sub

  Public Sub AddMember(ByVal mem() As Integer, ByVal opt As DownloadParameterType, ByVal inAddPar() As AddDownloadPar)
    ' Clearing cancellations first means a member that is requested again after Cancel is reported
    ' in DownloadReady once more.
    RemoveFromCancelList(mem)
    meDownloadQueue.AddMember(mem, opt, inAddPar)
    ' Returns at once, and the event arrives later on a separate thread.
    WaitTillMemDownloadReady(mem, opt)
  End Sub

  Public Sub RemoveFromCache(ByVal mem() As Integer)
    ' The next AddMember for these ids creates fresh Member objects with every status set to None,
    ' so everything is requested again.
    meDownloadQueue.MemList.Remove(mem)
  End Sub

  Public Sub Cancel(ByVal mem As Integer)
    Cancel({mem})
  End Sub

  Public Sub Cancel(ByVal mem() As Integer)
    ' Cancelling does not stop loading. It only filters the ids out of the member list that
    ' DownloadReady delivers.
    AddToCancelList(mem)
  End Sub

    Private Sub WaitTillMemDownloadReady(ByVal mem() As Integer, ByVal opt As DownloadParameterType)
        Dim thrd As New Threading.Thread(AddressOf THREAD_WaitTillMemDownloadReady)
        thrd.Start({mem, opt})
    End Sub

  Private Sub THREAD_WaitTillMemDownloadReady(ByVal par() As Object)
    Try
      Dim mem() As Integer = par(0)
      Dim opt As DownloadParameterType = par(1)

      ' Polls every 200 ms. The loop ends only when each listed id present in MemList has every
      ' flag of opt at Ready.
      Do While meDownloadQueue.MemList.MemberParameterHasStatus(mem, opt, DownloadParameterStatus.Ready) = False
        Threading.Thread.Sleep(200)
      Loop
      Dim cancelSnapshot As Dictionary(Of Integer, Integer)
      SyncLock Me
        ' The copy is taken under the lock, so filtering uses a consistent set while other threads
        ' may call Cancel.
        cancelSnapshot = New Dictionary(Of Integer, Integer)(meCancelList)
      End SyncLock
      ' The event is raised on the worker thread, so handlers that touch the UI must marshal back
      ' to it.
      RaiseEvent DownloadReady(meDownloadQueue.MemList.GetMemberList(mem, cancelSnapshot), opt)
    Catch ex As Exception
      ' Errors are reported and not rethrown, because an unhandled exception on a worker thread
      ' would end the process.
      IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
    End Try
  End Sub

  Private Sub AddToCancelList(ByVal mem() As Integer)
    SyncLock Me
      Dim id As Integer
      For Each id In mem
        If meCancelList.ContainsKey(id) = False Then
          meCancelList.Add(id, id)
        End If
      Next
    End SyncLock
  End Sub


  Private Sub RemoveFromCancelList(ByVal mem() As Integer)
    SyncLock Me
      Dim id As Integer
      For Each id In mem
        If meCancelList.ContainsKey(id) Then
          meCancelList.Remove(id)
        End If
      Next
    End SyncLock
  End Sub
End Class
