' Main runs the startup sequence, then sleeps in one-second steps until Stop clears the run flag,
' and finally shuts down. Startup goes in a fixed order: config database password, user database
' path, table setup, network info update, then the WCF service. Each step relies on what the
' earlier ones stored on Glob.
Imports IxsaLix.WCF
Imports SipServerComm
Imports IxsaLix.Data.Database
Module GlobMain
    Dim m_run As Boolean
    Public Glob As New GlobalDeclarations
    Dim mService As New IxsaLix.WCF.Server

    Sub Main()
        m_run = True
        StartService()
        While m_run
            Threading.Thread.Sleep(1000)
        End While
        CloseService()
    End Sub

    Public Sub [Stop]()
        m_run = False
    End Sub

    Public Sub StartService()
        ' The number of completed steps is logged on failure; an exception in InitUserDB, for
        ' example, logs Progress: 2.
        Dim progress As Integer = 0 ' Show where an error occurs 
        Dim usrMsg As String = ""
        Glob.Log("Try start service . . .")
        Try
            Glob.InitUserDbPw()
            progress += 1

            Glob.InitUserDBInfo()
            progress += 1

            InitUserDB()
            progress += 1

            NetworkInfoUpdater.Update(Glob.UserDBPath, Glob.GetUserInfo())
            progress += 1

            If mService.Start(GetType(IServerInterface), GetType(ServerInterface), GetPort, "MsgCompWCFSvc", usrMsg) Then
                Glob.Log("Start OK")
            Else
                Glob.Log("Start failed")
                Glob.Log("")
                Glob.Log(usrMsg)
                Glob.Log("Progress: " & progress.ToString())
            End If
            progress += 1
        Catch ex As Exception
            IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
            Glob.Log("Start failed")
            Glob.Log("")
            Glob.Log(ex.Message)
            Glob.Log("Progress: " & progress.ToString())
            ' A startup exception ends the loop in Main, which then runs CloseService. A false
            ' return from mService.Start does not.
            [Stop]()
        End Try
    End Sub

    ''' <summary>
    ''' Reads Port under [Server] in the config.ini beside the executable. A non-numeric value, or a
    ''' file that fails to load, gives 80, and so does the template CreateIniFile writes, which has
    ''' no [Server] section.
    ''' </summary>
    Private Function GetPort() As Integer
        Dim ntwConfigFile As String = AppDomain.CurrentDomain.BaseDirectory & "config.ini"
        If Not System.IO.File.Exists(ntwConfigFile) Then 'Configfile does not exist
            Glob.CreateIniFile(ntwConfigFile)
            Throw New Exception("Config File Created, please edit it to change settings ...")
        End If

        Dim ntwIni As New IxsaLix.IniFile 'Load Config File
        If ntwIni.TryLoad(ntwConfigFile) Then
            Dim portSt As String = ntwIni.GetValue("Server", "Port", 80).ToString()
            If IsNumeric(portSt) Then
                Return Convert.ToInt32(portSt)
            Else
                Return 80
            End If
        Else
            Return 80
        End If

    End Function

    Public Sub CloseService()
        Try
            mService.Close()
            Glob.DisconnectDrive()
            Glob.Log("Closed")
        Catch ex As Exception
            IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
            Glob.Log("Close failed")
            Glob.Log("")
            Glob.Log(ex.Message)
        End Try
    End Sub

    Private Sub InitUserDB()
        Dim servObjTypes As Dictionary(Of Long, Type) = ServerInterface.GetObjectTypes()
        ' Creates the tables of each registered server object in the database that object opens by
        ' default. Itf.InitUserDB, by contrast, sets a specific path first.
        For Each t As Integer In servObjTypes.Keys
            Dim obj As ServerObject = ServerInterface.GetObject(t)
            obj.OpenDatabase()
            obj.InitTables()
            obj.CloseDatabase()
        Next
    End Sub
End Module
