Namespace Log

    ''' <summary>
    ''' Log of the client's server calls. Lines go to MsgComp.log beside config.ini when config.ini
    ''' [Client] has log=y; a call with force = True is written also when the log is off. Init reads
    ''' the setting; the first Wrte calls it when nothing has yet.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(False)> _
    Public Class SvrLog

        Private Shared meInitDone As Boolean = False
        Private Shared meActive As Boolean = False
        Private Shared meLogFile As String = ""
        Private Shared meLock As New Object

        Public Shared Sub Init()
            ' Set first: reading the config path may itself write to the log.
            meInitDone = True
            Try
                Dim tool As New Tools
                Dim cnfPath As String = tool.GetConfigPath
                ' The folder of config.ini, as CreateIniFile takes it.
                meLogFile = cnfPath.Substring(0, cnfPath.Length - 10) & "MsgComp.log"
                meActive = (tool.GetIniVal("config.ini", "Client", "log", "n", cnfPath) = "y")
            Catch ex As Exception
                meActive = False
            End Try
        End Sub

        Public Shared Sub Wrte(ByVal msg As String, Optional ByVal force As Boolean = False)
            If Not meInitDone Then Init()
            If Not (meActive Or force) Or meLogFile = "" Then Exit Sub
            Try
                SyncLock meLock
                    IO.File.AppendAllText(meLogFile, Date.Now.ToString & " " & msg & Environment.NewLine)
                End SyncLock
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Writes an HTML error page to HtmlErrMsg.html in the current directory, where the callers
        ''' open it.
        ''' </summary>
        Public Shared Sub WrteHtmlFile(ByVal html As String)
            Try
                IO.File.WriteAllText(Environment.CurrentDirectory & "\HtmlErrMsg.html", html)
            Catch ex As Exception
                Wrte("WrteHtmlFile failed: " & ex.Message)
            End Try
        End Sub

    End Class

End Namespace
