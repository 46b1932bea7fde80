Namespace Threading
Partial Public Class MultipleCallHandler
  Partial Private Class WaitObject
    ''' <summary>
    ''' A new wait may handle the call once inTimeLimit milliseconds have passed, unless a later
    ''' call cancels it first.
    ''' </summary>
    Public Sub New(ByVal inTimeLimit As Long)
      meTime = DateTime.Now
      meTimeLimit = inTimeLimit
      meMayHandle = True
      meForceExit = False
    End Sub
  End Class
End Class
End Namespace
