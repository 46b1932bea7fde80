''' <summary>
''' Writes diagnostic text into log files in INavOptions.tmpPath. ThrowException records the message
''' and the current call stack before throwing. WriteLog appends timestamped lines only when the
''' "logging" option is on. A shared mutex serialises WriteLog appends across threads and instances.
''' </summary>
Public Class iNavTools
    Private Shared mt As New Threading.Mutex(False)

    Public Sub ThrowException(ByVal excTxt As String)
        Dim iNavC As New iNavTools
        iNavC.LogStack(excTxt)
        Throw New System.Exception(excTxt)
    End Sub

    Public Sub LogStack(ByVal txt As String)
        ' This constructor captures no file information, so GetFileLineNumber reports 0 for each
        ' frame. Frame 0 is LogStack itself.
        Dim stack As New StackTrace()
        Dim fl As New DataBase.Common.FileTools()
        Dim exfile = DataBase.Common.INavOptions.tmpPath & "\imgDwnldExcept.log"

        Dim st As String = vbCrLf & vbCrLf & "----------  Exception: " & txt & " (" & Date.Now & ")  -----------" & vbCrLf
        For i As Integer = 0 To stack.FrameCount - 1
            Dim m As StackFrame = stack.GetFrame(i)
            st &= vbCrLf & "   " & m.GetMethod.ReflectedType.Name & "." & m.GetMethod.Name & " - Line: " & m.GetFileLineNumber
        Next

        fl.appendToFile(exfile, st)
    End Sub

    Public Sub WriteLog(ByVal val As String)
        Static bFr As Boolean = True
        Static bLogging As Boolean = False

        ' The Static flags are shared by all instances, so the "logging" option is read only on
        ' the first call. Later changes to it are not seen by this process.
        If bFr Then
            bLogging = DataBase.Common.INavOptions.GetOptValBool("logging", False)
            bFr = False
        End If

        If Not bLogging Then Return

        Dim fl As New DataBase.Common.FileTools()
        mt.WaitOne()
        Dim logfile As String = DataBase.Common.INavOptions.tmpPath & "\imgDwnld.log"
        Dim lg As String = vbCrLf & Now & "   " & val
        fl.appendToFile(logfile, lg)
        mt.ReleaseMutex()
    End Sub

End Class
