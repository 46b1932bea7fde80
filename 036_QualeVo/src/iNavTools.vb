' Logging helpers append text to files in the configured temp folder, with one shared lock
' serializing writes across all instances. ThrowException records the call stack through LogStack
' before throwing. WriteLog writes only when the "logging" option is on.
Option Strict Off
Option Explicit On
Imports QualeVo.Common
Public Class iNavTools
    '##ModelId=46C8D63C0242
    Private Shared sh_WrtLock As New Object
    Public Sub ThrowException(ByVal excTxt As String)
        Dim sTools As New iNavTools
        sTools.LogStack(excTxt)
        Throw New System.Exception(excTxt)
    End Sub

    Public Sub LogStack(ByVal txt As String)
        ' Any failure while logging is swallowed, so a logging error does not replace the
        ' exception that ThrowException raises next.
        Try
            Dim oSt As New System.Diagnostics.StackTrace
            Dim oWriter As New Common.FileTools
            Dim fName As String = INavOptions.tmpPath & "\imgDwnldExcept.log"
            Dim val As String = vbCrLf & vbCrLf & "----------  Exception: " & txt & " (" & DateTime.Now & ")  -----------" & vbCrLf & oSt.ToString()
            SyncLock sh_WrtLock
                oWriter.appendToFile(fName, val)
            End SyncLock
        Catch ex As System.Exception
        End Try
    End Sub

    '##ModelId=46C8D63C024F
    Public Sub WriteLog(ByVal val As String)
        Try
            ' The option is read once per instance and kept in static locals, so a change affects
            ' only new iNavTools instances.
            Static logInit As Boolean = True
            Static logging As Boolean = False
            If logInit Then
                logging = INavOptions.GetOptValBool("logging", False)
                logInit = False
            End If
            If Not logging Then
                Return
            End If
            Dim oWriter As New Common.FileTools
            SyncLock sh_WrtLock
                Dim OpenFile As String = INavOptions.tmpPath & "\imgDwnld.log"
                ' Each entry starts on a new line with the current time.
                val = vbCrLf & Now() & "   " & val
                oWriter.appendToFile(OpenFile, val)
            End SyncLock
        Catch ex As System.Exception

        End Try
    End Sub

End Class
