Imports System.Net
Imports System.IO
Public Class WebCall

    ''' <summary>
    ''' Written by the completion handler and read by DownloadStringData after readComplete turns
    ''' True. They are reset at the start of each download.
    ''' </summary>
    Private result As String
    Private errMsg As String
    Private readComplete As Boolean

    ''' <summary>
    ''' Starts an async read and polls for completion. Returns True with the body in ret, or False
    ''' with an error text in ret. CheckTxtFile looks in that text for the proxy status code.
    ''' </summary>
    Public Function DownloadStringData(ByVal url As String, ByVal proxy As IWebProxy, ByVal tmeout As Integer, ByRef ret As String) As Boolean
        Dim webLoader As New WebClient()
        Dim myUri As Uri = Nothing
        Dim tmeoutCntr As Integer = 0
        AddHandler webLoader.OpenReadCompleted, AddressOf wc_OpenReadCompleted
        Try
            Net.ServicePointManager.Expect100Continue = False
            Log.SvrLog.Wrte("DownloadStringData: " & url, False)
            If Not Uri.TryCreate(url, UriKind.Absolute, myUri) Then
                ret = "DownloadStringData: unable to create uri: " & url
                Log.SvrLog.Wrte(ret, False)
                Return False
            End If

            errMsg = Nothing
            result = Nothing
            readComplete = False
            webLoader.Proxy = proxy
            webLoader.OpenReadAsync(myUri)
            ' tmeout is in seconds, giving ten 100 ms polls per second; for example, 5 allows up
            ' to 50 polls. DoEvents lets messages queued to this thread run, which is where
            ' WebClient raises its completion event when started on a UI thread.
            While tmeoutCntr < (tmeout * 10) And Not readComplete
                System.Threading.Thread.Sleep(100)
                tmeoutCntr += 1
                System.Windows.Forms.Application.DoEvents()
            End While
            ' A read that is still busy or not reported done counts as a timeout and is cancelled.
            If webLoader.IsBusy Or Not readComplete Then
                webLoader.CancelAsync()
                ret = "DownloadStringData: " & url & " timed out!"
                Log.SvrLog.Wrte(ret, False)
                Return False
            End If
            If errMsg IsNot Nothing Then
                ret = "DownloadStringData: " & url & " failed: " & errMsg
                Log.SvrLog.Wrte(ret, False)
                Return False
            End If
            If result Is Nothing Then
                ret = "DownloadStringData: " & url & " failed: unable to get result"
                Log.SvrLog.Wrte(ret, False)
                Return False
            End If

            ret = result
            Log.SvrLog.Wrte("DownloadStringData: " & url & " success: '" & ret & "'", False)
            Return True
        Catch ex As Exception
            ret = "DownloadStringData: " & url & " failed: " & ex.Message
            Log.SvrLog.Wrte(ret, False)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Records the error, preferring the inner exception's message, or reads the whole stream into
    ''' result. readComplete is set last, after result or errMsg.
    ''' </summary>
    Private Sub wc_OpenReadCompleted(ByVal sender As Object, ByVal e As OpenReadCompletedEventArgs)
        Try
            If e.Error IsNot Nothing Then
                errMsg = e.Error.Message
                If e.Error.InnerException IsNot Nothing Then errMsg = e.Error.InnerException.Message
            End If
        Catch ex As Exception
        End Try
        Try
            If errMsg Is Nothing Then
                Dim reader As StreamReader
                reader = New StreamReader(e.Result)
                result = reader.ReadToEnd()
                reader.Close()
            End If
        Catch ex As Exception
            ' With no inner exception, reading its message throws. That is swallowed, and the
            ' outer message is used instead.
            Try : errMsg = ex.InnerException.Message : Catch ex1 As Exception : End Try
            If errMsg Is Nothing Then errMsg = ex.Message
        End Try
        readComplete = True
    End Sub


End Class
