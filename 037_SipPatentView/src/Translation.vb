' Downloads a document translation by polling the server on a background thread. Each unfinished
' poll raises GotTranslation with the partial result. A last GotTranslation is raised when the
' server reports completion, an error message appears or the time limit passes. Cancel stops the
' polling and also suppresses that last event. All events are raised on the worker thread.
Imports SipServerComm
Imports DocDataDownload
Imports IxsaLix.Diagnostics

Public Class Translation

  Public Event GotTranslation(ByVal docTrans As DocumentTranslation, getTitle As Boolean, getAbst As Boolean, getClm As Boolean, getDsc As Boolean)

  ''' <summary>
  ''' Polls are 5000 ms apart, and the whole run is capped at 180000 ms measured from the first
  ''' poll.
  ''' </summary>
  Private mCallInterval As Integer = 5 * 1000
  Private mTimeLimit As Integer = 3 * 60 * 1000

  Private mIsCancelled As Boolean = False


  Public Sub StartDownloadTranslation(docId As Long, targetLng As String,
                                      getTitle As Boolean, getAbst As Boolean, getClm As Boolean, getDsc As Boolean, doc As String)
    Dim th As New System.Threading.Thread(AddressOf TH_DownloadTranslation) With {.Name = "DownloadTranslation"}
    ' The arguments are packed into an object array that TH_DownloadTranslation unpacks by
    ' position, so the order here must match that code.
    th.Start({docId, targetLng, getTitle, getAbst, getClm, getDsc, doc})
  End Sub

  Private Sub TH_DownloadTranslation(par() As Object)
    Try
      Dim docId As Long = par(0)
      Dim targetLng As String = par(1)
      Dim getTitle As Boolean = par(2)
      Dim getAbst As Boolean = par(3)
      Dim getClm As Boolean = par(4)
      Dim getDsc As Boolean = par(5)
      Dim doc As String = par(6)

      Dim outTrans As New DocumentTranslation
      Dim startTime As DateTime = DateTime.Now

      Dim first As Boolean = True
      ' The flag is True only on the first call, so only the first request passes reloadIfFailed
      ' as True.
      While Not GetTranslation(docId, targetLng, outTrans, first, getTitle, getAbst, getClm, getDsc, doc)
        first = False

        ' On an error the loop stops and the error result is still delivered by the final raise
        ' below.
        If Not String.IsNullOrEmpty(outTrans.ErrMsg) Then
          'error 
          Exit While
        ElseIf mIsCancelled Then
          Exit While
        End If

        RaiseEvent GotTranslation(outTrans, getTitle, getAbst, getClm, getDsc)
        If mIsCancelled Then Exit While

        System.Threading.Thread.Sleep(mCallInterval)
        If mIsCancelled Then Exit While

        ' The 180-second limit allows about 36 polls at 5 seconds each. After that, the result is
        ' replaced by one with Status False and ErrMsg "Timeout".
        If (DateTime.Now - startTime).TotalMilliseconds > mTimeLimit Then
          outTrans = New DocumentTranslation
          outTrans.Status = False
          outTrans.ErrMsg = "Timeout"
          Exit While
        End If

      End While

      If mIsCancelled Then Exit Sub

      RaiseEvent GotTranslation(outTrans, getTitle, getAbst, getClm, getDsc)
    Catch ex As Exception
      ErrorReporting.ReportError(ex)
    End Try
  End Sub

  'True if we have finished
  Private Function GetTranslation(docId As Long, targetLng As String,
                       ByRef outTrans As DocumentTranslation,
                       reloadIfFailed As Boolean,
                       getTitle As Boolean, getAbst As Boolean, getClm As Boolean, getDsc As Boolean,
                       doc As String) As Boolean
    ' A new server client is created for every poll. The run counts as finished when the returned
    ' Status is True.
    outTrans = New ServerDocTranslation(GlobMain.Glob.User).GetTranslation(docId, targetLng, reloadIfFailed, getTitle, getAbst, getClm, getDsc, doc)
    Return outTrans.Status
  End Function

  Public Sub Cancel()
    mIsCancelled = True
  End Sub

End Class
