' Appends exception reports to a text log whose folder is read from the local-machine registry,
' and can also show a message box. The log path is worked out once per process and cached in a
' shared field. A leading "file:\" prefix on the configured folder is stripped before the fixed
' file name is added. If writing the report fails, a message box reports the original exception
' instead.
Imports System
Imports System.IO
Imports System.Windows.Forms

Namespace Diagnostics

Partial Public Class ErrorReporting
    ''' <summary>
    ''' Empty means the path has not been worked out yet; ReportError fills it on first use and
    ''' reuses it afterwards.
    ''' </summary>
    Private Shared meErrorLogFilePath As String = ""


    Public Shared Function GetErrorDir() As String
        Return Registry.GetSetting(Registry.Classes.LOCAL_MACHINE, "Logging", "Directory")
    End Function


    Friend Shared Sub ReportError(ByVal e As Exception, Optional ByVal ShowUIMessageBox As Boolean = False)


        Try
            If meErrorLogFilePath = "" Then
                Dim folder As String
                Dim startIndex As Integer
                Dim len As Integer
                folder = GetErrorDir()
                startIndex = folder.IndexOf("file:\")
                ' The prefix is stripped only when it starts the value, e.g. "file:\C:\Logs\"
                ' becomes "C:\Logs\".
                If startIndex = 0 Then
                    len = folder.Length
                    folder = folder.Substring(6, len - 6).Trim
                End If

                ' The folder and file name are joined with no separator, so the configured folder
                ' must end with one.
                meErrorLogFilePath = folder & "SIPPixelErrorReporting.txt"
            End If
            ' True opens the file for appending and creates it if absent.
            Using errorFileStream As StreamWriter = New StreamWriter(meErrorLogFilePath, True)
                errorFileStream.WriteLine("Date and time of the error: " & DateTime.Now)
                errorFileStream.WriteLine(e.ToString)
                errorFileStream.Close()
            End Using

            If ShowUIMessageBox Then
                Dim msgText = "Error occured: " & e.Message()
                MessageBox.Show(msgText, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Catch
            MessageBox.Show("Error occured while reporting an error: " & e.Message)

        End Try
    End Sub
End Class

End Namespace
