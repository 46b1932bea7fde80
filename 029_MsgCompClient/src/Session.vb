' Obtains and caches the session string used with the remote object, keeping it in a Shared field
' so all Session instances see one value. GetSnStr reloads it from MySettings and, only when none
' is stored, asks the server through a retry loop and saves the result. EmptySnStr clears both
' copies so the next request starts over.
Imports MsgCompRemObj
Imports System.Threading
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class Session
    Public Shared snStr As String
    Public Function GetSnStr(ByVal Rmtng As Itf, ByVal pubKeyClient As String, ByRef errMsg As String) As String
        SyncLock Me
            'reads From config file
            Dim myStngs As New MySettings()
            snStr = myStngs.LoadSnStr()
            If snStr = "" Then

                ' On a server error nothing is saved and Nothing is returned, leaving snStr with
                ' whatever value the remote call left.
                snStr = GetNewSnStr(Rmtng, pubKeyClient, errMsg)
                If errMsg <> "" Then
                    Return Nothing
                End If
                myStngs.SveSnStr(snStr)
            End If
            Return snStr
        End SyncLock
    End Function
    ''' <summary>
    ''' Follows the same retry pattern as the server key request, with its own config.ini counts. A
    ''' ThreadAbortException is caught without a message box, while any other exception shows one;
    ''' either way the current snStr is returned.
    ''' </summary>
    Private Function GetNewSnStr(ByVal rmtng As Itf, ByVal pubKeyClient As String, ByRef errMsg As String) As String
        Dim defaltVals As New IniDefaultValues
        Dim success As Integer
        Dim tries As Integer
        Dim tls As New Tools
        tries = 0
        success = 0
        Dim confPath = tls.GetConfigPath
        Dim tries2getSnStr As Integer = tls.GetIniVal("config.ini", "Client", "Session request tries", defaltVals.GetTries2getSnStr, confPath)
        Dim time2getSnStr As Integer = tls.GetIniVal("config.ini", "Client", "Session request waiting time(sec.)", defaltVals.GetTime2getSnStr, confPath)
        Try
            While success <> 1 And tries < tries2getSnStr
                If tries > 0 Then
                    Thread.Sleep(time2getSnStr * 1000)
                End If
                success = rmtng.GetSnStr(snStr, pubKeyClient, errMsg)
                tries += 1
                If errMsg <> "" Then
                    Return Nothing
                End If
            End While
        Catch ex As System.Threading.ThreadAbortException
        Catch ex As Exception
            MsgBox(ex.Message & Environment.NewLine & errMsg)
        End Try
        Return snStr
    End Function
    Public Sub EmptySnStr()
        SyncLock Me
            Dim mstt As New MySettings()
            mstt.SveSnStr("")
            snStr = ""
        End SyncLock
    End Sub
    ''' <summary>
    ''' Drops the first 14 characters, so a 20-character string yields its last 6 and a 14-character
    ''' one yields "". A non-empty string shorter than 14 characters throws
    ''' ArgumentOutOfRangeException.
    ''' </summary>
    Public Function GetSnId(ByVal snString As String) As String
        If snString = "" Then
            Return ""
        End If
        Return snString.Substring(14, snString.Length - 14)
    End Function
End Class
