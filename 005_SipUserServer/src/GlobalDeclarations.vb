' Holds the process-wide settings and helpers reached through Glob: the log, the config database
' password, the user database path and the private key. InitUserDbPw must run before
' InitUserDBInfo and the other config.db readers, because config.db is opened with that password.
' UserDBPath must be set before GetDatabaseObject or PrivateKey is used. A user database on a UNC
' share is mapped to a drive letter, which DisconnectDrive releases later.
Imports IxsaLix.Types
Imports SipServerComm
Imports INavOptions
Public Class GlobalDeclarations
    Dim mNtwDrive As New NetworkDrive
    Private mUserDBPath As String = ""
    Private mUserDBPw As String = ""
    Private mLog As Log = Nothing
    Private _PrivateKey As String = ""
    ''' <summary>
    ''' Read lazily from the Keys table. While the read fails or finds no rows the value stays
    ''' empty, and the next access tries again.
    ''' </summary>
    Public ReadOnly Property PrivateKey As String
        Get
            If String.IsNullOrEmpty(_PrivateKey) Then
                ReadPrivateKeyFromDb()
            End If
            Return _PrivateKey
        End Get
    End Property

    Public Sub New()
        ' Trailing slashes are trimmed so the separator is not doubled: a base directory of
        ' C:\svc\ gives C:\svc\SipUserServer.log.
        mLog = New Log(AppDomain.CurrentDomain.BaseDirectory.Trim().TrimEnd("\"c).TrimEnd("/"c) & "\SipUserServer.log")
    End Sub

    ''' <summary>
    ''' Each failure is logged and leaves _PrivateKey unchanged. The connection is closed on every
    ''' path.
    ''' </summary>
    Private Sub ReadPrivateKeyFromDb()
        Dim db As IxsaLix.Data.Database.Connector
        db = GetDatabaseObject()
        If db.ConnectionState = ConnectionState.Open Then
            Dim rs As IxsaLix.Data.Database.RecordSet
            rs = GetRecordSet(db, "SELECT pvtKey FROM Keys")
            If rs.LastQuerySuccessful Then
                If rs.HasRows Then
                    _PrivateKey = rs.ValStr("pvtKey")
                    rs.Close()
                Else
                    rs.Close()
                    Glob.Log("Cannont read pvt key. Recordset has no rows")
                End If
            Else
                Glob.Log("Cannont read pvt key. Recordset query was not successful")
            End If
        Else
            Glob.Log("Cannont read pvt key. Database connection is not open")
        End If
        db.Close()
    End Sub

    Public Sub Log(ByVal inText As String)
        Me.mLog.Write(inText)
    End Sub

    Public Property UserDBPath() As String
        Get
            Return mUserDBPath
        End Get
        Set(ByVal value As String)
            mUserDBPath = value
        End Set
    End Property

    Public ReadOnly Property UserDBPw() As String
        Get
            Return mUserDBPw
        End Get
    End Property

    ''' <summary>
    ''' Returns the connector even when connecting failed, so callers check ConnectionState, as
    ''' ReadPrivateKeyFromDb does.
    ''' </summary>
    Public Function GetDatabaseObject() As IxsaLix.Data.Database.Connector
        Dim dbObj As New IxsaLix.Data.Database.Connector
        Dim ex As Exception = Nothing
        dbObj.UseOpenedConnections = False
        If Not dbObj.Connect(Glob.UserDBPath, ex) Then
            If ex Is Nothing Then
                Glob.Log("Cannot open database, unkown error")
            Else
                Glob.Log("Cannot open database, error: " & ex.Message)
            End If
        End If
        Return dbObj
    End Function

    ''' <summary>
    ''' Only paths starting with .\ or ./ are anchored to the executable's directory, and strings
    ''' IsOraConnection accepts are left alone. For example, C:\svc\ and ./config.db give
    ''' C:\svc\./config.db.
    ''' </summary>
    Public Function CorrectPath(ByVal inPath As String) As String
        Dim mainPath As String = AppDomain.CurrentDomain.BaseDirectory
        If Not IxsaLix.Data.Database.SipConnection.IsOraConnection(inPath) AndAlso (inPath.StartsWith(".\") Or inPath.StartsWith("./")) Then inPath = (mainPath.TrimEnd("\"c).TrimEnd("/"c)) & "\" & inPath
        Return inPath
    End Function

    ''' <summary>
    ''' The tree id from config.ini selects the server network options whose UsrSvrDBPw value
    ''' becomes the config database password.
    ''' </summary>
    Public Sub InitUserDbPw()
        Dim treeId As Long = GetTreeId()
        mUserDBPw = GetConfigDbPw(treeId)
    End Sub

    Public Sub DisconnectDrive()
        ' Only a drive that InitUserDBInfo mapped for a UNC path is unmapped.
        If Not String.IsNullOrEmpty(mNtwDrive.UncPath) Then mNtwDrive.UnMapDrive()
    End Sub


    Public Sub InitUserDBInfo()
        Dim mainDbPath As String = CorrectPath("./config.db")
        Dim dbNavOpt As New INavOptions.SimpleInterface(mainDbPath, mUserDBPw, OptionList.DatabaseType.SQLite3)
        Dim dbPath As String = dbNavOpt.OptionText("dbUsrData").Trim()
        If dbPath.StartsWith("\\") Then
            Dim ntwPath As String = dbPath.Substring(0, dbPath.LastIndexOf("\"))
            Dim usrDbPath As String = dbPath.Substring(dbPath.LastIndexOf("\") + 1)
            Dim ntwUsrName As String = "", ntwUsrPw As String = "", ntwDriveLetter As String = ""
            Dim errCode As Integer = 0

            GetNtwDriveInfo(ntwDriveLetter, ntwUsrName, ntwUsrPw)
            mNtwDrive.UncPath = ntwPath
            ' Spaces and colons are stripped because MapDrive appends its own colon, so " Z: "
            ' becomes Z.
            mNtwDrive.DriveLetter = ntwDriveLetter.Trim().Trim(":"c).Trim()
            If Not mNtwDrive.MapDrive(ntwUsrName, ntwUsrPw, errCode) Then
                Me.Log("Can't connect to network path (" & errCode.ToString() & "): " & ntwPath)
                If errCode = 85 Then ' ERROR_ALREADY_ASSIGNED (85) - The device is already connected
                    Me.Log("Drive (" & mNtwDrive.DriveLetter & ") already exists")
                ElseIf errCode = &H4C3 Then ' ERROR_SESSION_CREDENTIAL_CONFLICT (1219) - The server is already connected with other credentials
                    Me.Log("Credential conflict, is this network path already mounted?")
                ElseIf errCode = 5 Then ' ERROR_ACCESS_DENIED (5) - Access is denied.
                    Me.Log("Access denied")
                End If
            End If
            ' The path is set to the drive letter even when mapping failed, for example with error
            ' 85 for a drive that already exists.
            mUserDBPath = (mNtwDrive.DriveLetter & ":\" & usrDbPath)
        Else
            mUserDBPath = dbNavOpt.OptionText("dbUsrData")
        End If
    End Sub

    Private Sub GetNtwDriveInfo(ByRef outDriveLetter As String, ByRef outName As String, ByRef outPW As String)
        Dim navOptions As New INavOptions.SimpleInterface(CorrectPath("./config.db"), mUserDBPw, OptionList.DatabaseType.SQLite3)
        outDriveLetter = navOptions.OptionText("networkdriveletter")
        outName = navOptions.OptionText("networkusrnme")
        outPW = navOptions.OptionText("networkusrpw")
    End Sub

    Public Function GetUserInfo() As User
        Dim navOptions As New INavOptions.SimpleInterface(CorrectPath("./config.db"), mUserDBPw, OptionList.DatabaseType.SQLite3)
        Dim userInfo As New User
        userInfo.TreeId = CInt(navOptions.OptionNum("treeid"))
        userInfo.Name = navOptions.OptionText("usrnme")
        userInfo.PW = navOptions.OptionText("usrpw")
        userInfo.Id = navOptions.OptionNum("usrid")
        Return userInfo
    End Function

    Private Function GetConfigDbPw(treeId As Long) As String
        Dim si As New SipServerComm.SimpleInterface()
        Dim navUsr As New ServerNetworkOptions(treeId, True, si)
        Return navUsr.ValStr("UsrSvrDBPw")
    End Function

    ''' <summary>
    ''' Runs first during startup, so a missing config.ini is detected here; a template is written
    ''' and the exception stops startup. A non-numeric value, or a file that fails to load, gives
    ''' tree id 0.
    ''' </summary>
    Private Function GetTreeId() As Long
        Dim iniPath As String = AppDomain.CurrentDomain.BaseDirectory & "config.ini"
        If Not System.IO.File.Exists(iniPath) Then 'Config File does not exist
            CreateIniFile(iniPath)
            Throw New Exception("Config File Created, please edit it to change settings ...")
        End If
        Dim iniFile As New IxsaLix.IniFile(iniPath) 'Load Config File
        If iniFile.TryLoad(iniPath) Then
            Dim treeSt As String = iniFile.GetValue("UserData", "treeid", 0).ToString()
            If IsNumeric(treeSt) Then
                Return System.Convert.ToInt32(treeSt)
            Else
                Return 0
            End If
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Appends rather than overwrites, and both callers run it only when the file is missing. The
    ''' template sets treeid under [UserData], the key GetTreeId reads.
    ''' </summary>
    Public Sub CreateIniFile(ByVal fileName As String)
        Dim msg As String
        Using fs As New System.IO.FileStream(fileName, IO.FileMode.Append, IO.FileAccess.Write)
            Using sw As New System.IO.StreamWriter(fs, System.Text.Encoding.ASCII)
                msg = "[UserData]"
                sw.WriteLine(msg)
                msg = "# Enter the treeId of your Network in the line below"
                sw.WriteLine(msg)
                msg = "treeid = 4"
                sw.WriteLine(msg)
                sw.Flush()
                sw.Close()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Escapes "&", "<" and ">" for the text of an XML element, "&" first.
    ''' </summary>
    Public Function XmlText(ByVal inText As String) As String
        Return inText.Replace("&", "&#38;").Replace("<", "&lt;").Replace(">", "&gt;")
    End Function

    ''' <summary>
    ''' The last insert id the connector reports is discarded. The result only says whether
    ''' execution succeeded, and the reason is logged on failure.
    ''' </summary>
    Public Function ExecuteSQL(ByVal db As IxsaLix.Data.Database.Connector, ByVal sql As String) As Boolean
        Dim ex As Exception = Nothing
        Dim lastInsId As Integer = 0 ' Not needed here, only for insert statement
        If db.Execute(sql, lastInsId, ex) Then
            Return True
        Else
            Dim msg As String = "Execute SQL failed, reason: "
            If ex IsNot Nothing Then msg &= ex.Message
            Glob.Log(msg)
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns the record set even when the query failed, after logging the reason, so callers
    ''' check LastQuerySuccessful.
    ''' </summary>
    Public Function GetRecordSet(db As IxsaLix.Data.Database.Connector, sql As String) As IxsaLix.Data.Database.RecordSet
        Dim ex As Exception = Nothing
        GetRecordSet = db.GetRecordSet(sql, ex)
        If GetRecordSet.LastQuerySuccessful Then
            'all ok
        Else
            Dim msg As String = "Get Recordsetfailed, reason: "
            If ex IsNot Nothing Then msg &= ex.Message
            Glob.Log(msg)
        End If
    End Function

End Class
