' Two static loggers live here. Log appends timestamped lines to a fixed file name in a
' configurable directory, starting one thread per message and serializing appends with a shared
' mutex. ErrorReporting writes exception details to one open StreamWriter set up by
' EnableErrorReporting. Neither writes until configured: Log needs Active set and a non-blank
' LogDirectory, and ErrorReporting needs a successful EnableErrorReporting call. Log passes its
' write errors to ErrorReporting, and a failed ErrorReporting write closes and drops its writer.
Imports System.IO
Imports System.Threading

Namespace Diagnostics
Public Class Log
    Private Shared meWriteMutex As Mutex = New Mutex
    Private Shared meLogActive As Boolean = False
    Private Shared meLogDirectory As String = ""

    Public Shared Sub Write(ByVal inMsg As String)
        If meLogActive = True Then
            ' Each message gets its own thread, so the caller never waits on file I/O. Threads
            ' take the mutex in no fixed order, so lines can reach the file in a different order
            ' than the calls.
            Dim writeThread As New Thread(AddressOf THREAD_Write)
            writeThread.Start(inMsg)
        Else
            Return
        End If
    End Sub

    Private Shared Sub THREAD_Write(ByVal inMsg As String)
        Try
            ' Active is checked again here, so turning logging off stops messages whose threads
            ' have not run yet.
            If meLogActive = True Then
                WriteMutex.WaitOne()
                ' Errors from the append are caught inside the mutex section, so ReleaseMutex
                ' below still runs and later writers are not blocked.
                Try
                    If meLogDirectory.Trim.Length > 0 Then
                        File.AppendAllText(meLogDirectory & "\" & "Inav6Log.log",
                                              Date.Now.ToString & " " & inMsg & System.Environment.NewLine)
                    End If
                Catch ex As Exception
                    ErrorReporting.ReportError(ex)
                End Try
                WriteMutex.ReleaseMutex()
            End If
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try
    End Sub

    Public Shared Property LogDirectory() As String
        Get
            Return meLogDirectory
        End Get
        Set(ByVal inVal As String)
            meLogDirectory = inVal
        End Set
    End Property

    Public Shared Property Active() As Boolean
        Get
            Return meLogActive
        End Get
        Set(ByVal inVal As Boolean)
            meLogActive = inVal
        End Set
    End Property

    Private Shared ReadOnly Property WriteMutex() As Mutex
        Get
            ' The mutex is recreated if the shared field is ever Nothing.
            If meWriteMutex Is Nothing Then
                meWriteMutex = New Mutex
            End If
            Return meWriteMutex
        End Get
    End Property


End Class

Partial Public Class ErrorReporting
    Private Shared g_fileName As String
    Private Shared g_sw As StreamWriter

    Public Enum ErrorSeverity
        information
        critical
    End Enum

    Public Shared Sub EnableErrorReporting(ByVal fileName As String)
        Try
            g_fileName = fileName
            Dim oldSw As StreamWriter = g_sw
            ' The old writer is closed under its own lock, so a ReportError already writing to it
            ' finishes first.
            If oldSw IsNot Nothing Then
                SyncLock oldSw
                    oldSw.Close()
                End SyncLock
                g_sw = Nothing
            End If
            g_sw = New StreamWriter(fileName, True, System.Text.Encoding.UTF8)
            g_sw.WriteLine("")
            g_sw.WriteLine(Now.ToLongDateString)
        Catch ex As Exception
            MsgBox("Could not create logfile at " & fileName, MsgBoxStyle.Critical)
            ' Clearing both fields turns reporting off: ReportError skips writing and IsLogFile
            ' returns False.
            g_sw = Nothing
            g_fileName = Nothing
        End Try
    End Sub

    Public Shared Sub ReportError(ByVal ex As Exception, ByVal text As String, ByVal severity As ErrorSeverity)
        Try
            If g_sw IsNot Nothing Then
                ' Locking on the writer instance keeps concurrent reports from interleaving their
                ' lines. The timestamp and exception type are joined with no separator. The flush
                ' at the end puts each report on disk at once.
                SyncLock g_sw
                    g_sw.WriteLine("")
                    g_sw.WriteLine(DateAndTime.Now.ToString + ex.GetType().ToString)
                    g_sw.WriteLine(text)
                    g_sw.WriteLine(ex.Message.ToString)
                    g_sw.WriteLine(ex.StackTrace)

                    If ex.InnerException IsNot Nothing Then
                        WriteInnerException(ex.InnerException)
                    End If

                    g_sw.Flush()
                End SyncLock
            End If
        Catch ex2 As Exception
            ' Any write failure closes and drops the writer, so later reports are skipped until
            ' EnableErrorReporting runs again.
            DropWriter()
        End Try
    End Sub

    Public Shared Sub ReportError(ByVal ex As Exception, ByVal text As String)
        Try
            If g_sw IsNot Nothing Then
                SyncLock g_sw
                    g_sw.WriteLine("")
                    g_sw.WriteLine(Now.ToString + ex.GetType().ToString)
                    g_sw.WriteLine(text)
                    g_sw.WriteLine(ex.Message.ToString)
                    g_sw.WriteLine(ex.StackTrace)

                    If ex.InnerException IsNot Nothing Then
                        WriteInnerException(ex.InnerException)
                    End If

                    g_sw.Flush()
                End SyncLock
            End If
        Catch ex2 As Exception
            DropWriter()
        End Try
    End Sub

    Public Shared Sub ReportError(ByVal ex As Exception)
        Try
            If g_sw IsNot Nothing Then
                SyncLock g_sw
                    g_sw.WriteLine("")
                    g_sw.WriteLine(Now.ToString + ex.GetType().ToString)
                    g_sw.WriteLine(ex.Message.ToString)
                    g_sw.WriteLine(ex.StackTrace)

                    If ex.InnerException IsNot Nothing Then
                        WriteInnerException(ex.InnerException)
                    End If

                    g_sw.Flush()
                End SyncLock
            End If
        Catch ex2 As Exception
            DropWriter()
        End Try
    End Sub

    ''' <summary>
    ''' This runs while the caller holds the writer lock. Recursion writes the whole inner chain,
    ''' outermost first.
    ''' </summary>
    Private Shared Sub WriteInnerException(ByVal ex As Exception)
        g_sw.WriteLine("Inner Exception: ")
        g_sw.WriteLine(Now.ToString + ex.GetType().ToString)
        g_sw.WriteLine(ex.Message.ToString)
        g_sw.WriteLine(ex.StackTrace)

        If ex.InnerException IsNot Nothing Then
            WriteInnerException(ex.InnerException)
        End If
    End Sub

    Public Shared Sub DeleteLogFile()
        Try
            Dim sw As StreamWriter = g_sw
            If sw IsNot Nothing Then
                SyncLock sw
                    sw.Close()
                End SyncLock
                g_sw = Nothing
            End If
            ' The file is deleted only after its writer is closed. Clearing the name makes
            ' IsLogFile return False afterwards.
            If g_fileName IsNot Nothing Then
                File.Delete(g_fileName)
                g_fileName = Nothing
            End If
        Catch ex As Exception
            MsgBox("Error while closing error report " + ex.Message)
        End Try

    End Sub

    Private Shared Sub DropWriter()
        Dim sw As StreamWriter = g_sw
        ' The field is cleared before closing so other callers stop writing at once. Close errors
        ' are ignored because the writer is discarded anyway.
        g_sw = Nothing
        If sw Is Nothing Then Return
        SyncLock sw
            Try
                sw.Close()
            Catch
            End Try
        End SyncLock
    End Sub
    Public Shared Function IsLogFile(ByVal errorFile As String) As Boolean
        If g_fileName Is Nothing Then Return False
        ' The comparison is exact and case-sensitive, so the same path spelled differently does
        ' not match.
        Return g_fileName.Equals(errorFile)
    End Function
End Class
End Namespace
