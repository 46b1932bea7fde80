''' <summary>
''' Exposes the application's settings as typed properties, each forwarding a fixed key to a
''' SimpleInterface instance: options through OptionText, OptionBool, OptionNum and OptionInt,
''' start-up values through InitParam and InitParamNum, and overrides through SpecOption. Database
''' locations are built by GetCorrectPath. It resolves a stored setting that may be a keyword, an
''' existing file or a directory. Base directories come from a Registry object created on each read,
''' or from a Paths.ini beside the executable. The shared Default instance is created on first use.
''' Passwords are encrypted with PasswordEncryption before storing and decrypted after reading.
''' </summary>
Public Class ExtendedInterface

    ''' <summary>
    ''' Backing field for Default, filled on its first read and reused afterwards.
    ''' </summary>
    Private Shared g_extendedItf As ExtendedInterface

    ''' <summary>
    ''' Held only in memory on this instance; unlike the other settings it is not written through
    ''' smplItf.
    ''' </summary>
    Private _GoToTestServer As Boolean
    Public Property GoToTestServer() As Boolean
        Get
            Return _GoToTestServer
        End Get
        Set(ByVal value As Boolean)
            _GoToTestServer = value
        End Set
    End Property

    ''' <summary>
    ''' Every option read and write goes through this object; it is assigned once, in a constructor,
    ''' and not replaced afterwards.
    ''' </summary>
    Private smplItf As SimpleInterface = Nothing

    Public Shared ReadOnly Property [Default]() As ExtendedInterface
        Get
            ' The first read builds the instance with the public constructor, so the singleton is
            ' bound to SimpleInterface.Default.
            If g_extendedItf Is Nothing Then
                g_extendedItf = New ExtendedInterface()
            End If
            Return g_extendedItf
        End Get
    End Property

    Public Sub New()
        smplItf = SimpleInterface.Default
    End Sub

    ''' <summary>
    ''' Lets an instance wrap a given SimpleInterface instead of the shared default one.
    ''' </summary>
    Private Sub New(ByVal inSmplItf As SimpleInterface)
        smplItf = inSmplItf
    End Sub

    Public Property InavPortableDbPath() As String
        Get
            Return smplItf.OptionText("InavPortableDbPath")
        End Get
        Set(ByVal value As String)
            smplItf.OptionText("InavPortableDbPath") = value
        End Set
    End Property

    Public ReadOnly Property LoggingActive() As Boolean
        Get
            Return smplItf.OptionBool("logging")
        End Get
    End Property

    Public Property DefaultPublicSegment() As Long
        Get
            Return smplItf.OptionNum("DefaultPubSgt")
        End Get
        Set(ByVal value As Long)
            smplItf.OptionNum("DefaultPubSgt") = value
        End Set
    End Property

    Public Property Language() As String
        Get
            Return smplItf.OptionText("language")
        End Get
        Set(ByVal value As String)
            smplItf.OptionText("language") = value
        End Set
    End Property

    Public Property ViewerLanguage() As String
        Get
            Dim viewerLang As String = smplItf.OptionText("ViewerLanguage")
            ' An empty stored value falls back to Language, e.g. ViewerLanguage "" with language
            ' "de" returns "de"; assigning "" therefore restores that fallback.
            If viewerLang.Length = 0 Then viewerLang = Language
            Return viewerLang
        End Get
        Set(ByVal value As String)
            smplItf.OptionText("ViewerLanguage") = value
        End Set
    End Property

#Region " database directories "
    Public ReadOnly Property TempPath() As String
        Get
            ' AppDataPath normally goes through the directory branch of GetCorrectPath, e.g.
            ' "C:\Data" gives "C:\Data\Temp".
            Return GetCorrectPath(AppDataPath, "Temp")
        End Get
    End Property

    ''' <summary>
    ''' Directory containing the constant databases
    ''' </summary>
    ''' <returns>full path without filename</returns>
    Public ReadOnly Property ConstPath() As String
        Get
            ' Same resolution as TempPath, but based on the install directory from the registry.
            Return GetCorrectPath(InavInstallPath, "Const")
        End Get
    End Property
#End Region

#Region "database file names"

    Public ReadOnly Property OptionsDbPath() As String
        Get
            Dim strPath As String = ""
            ' A valid directory in Paths.ini overrides AppDataPath. Options.db also gets
            ' GetCorrectPath's ApplicationData fallback when the file is missing.
            If Not GetPathFromIniFile(strPath) Then
                strPath = AppDataPath
            End If
            Return GetCorrectPath(strPath, "Options.db")
        End Get
    End Property

    Public ReadOnly Property IPCDbPath() As String
        Get
            Dim strPath As String = ""
            If Not GetPathFromIniFile(strPath) Then
                strPath = AppDataPath
            End If
            Return GetCorrectPath(strPath, "IpcSelect.mdb")
        End Get
    End Property

    Public ReadOnly Property ConstDbPath() As String
        Get
            Dim strPath As String = ""
            If Not GetPathFromIniFile(strPath) Then
                strPath = AppDataPath
            End If
            Return GetCorrectPath(strPath, "Const.db")
        End Get
    End Property

    Public ReadOnly Property LanguageDbPath() As String
        Get
            Dim strPath As String = ""
            If Not GetPathFromIniFile(strPath) Then
                ' Unlike the other database files, the fallback here is the Const directory under
                ' the install path, not AppDataPath.
                strPath = ConstPath
            End If
            strPath = GetCorrectPath(strPath, "Lng.db")

            Return strPath
        End Get
    End Property

    Public ReadOnly Property LogDbPath() As String
        Get
            Return GetCorrectPath(AppDataPath, "LogDb.mdb")
        End Get
    End Property

    Public ReadOnly Property QuickXmlDbPath() As String
        Get
            Return GetCorrectPath(AppDataPath, "QuickXml.db")
        End Get
    End Property

    Public ReadOnly Property InitDbPath() As String
        Get
            Return GetCorrectPath(AppDataPath, "Init.db")
        End Get
    End Property

    Public ReadOnly Property SearchDbPath() As String
        Get
            ' The cSrchPath option may hold a GetCorrectPath keyword, a full file path or a
            ' directory that cSearch.db is appended to.
            Return GetCorrectPath(smplItf.OptionText("cSrchPath"), "cSearch.db")
        End Get
    End Property

#End Region

#Region "iNav connection information from registry"

    Public ReadOnly Property InavInstallPath() As String
        Get
            ' Each read constructs a new Registry and queries it again; nothing is cached on this
            ' class.
            Dim reg = New Registry()
            Return reg.GetInavInstallPath()
        End Get
    End Property

    Public ReadOnly Property AppDataPath() As String
        Get
            Dim reg = New Registry()
            Return reg.GetAppDataPath()
        End Get
    End Property

    Public ReadOnly Property Version() As Long
        Get
            Dim reg = New Registry()
            ' CLng raises an exception if the registry value cannot be converted to a number.
            Return CLng(reg.GetInavVersionNum())
        End Get
    End Property

#End Region

    Public ReadOnly Property License() As Long
        Get
            Return smplItf.InitParamNum("license")
        End Get
    End Property

    Public ReadOnly Property UserName() As String
        Get
            ' The parameterless form reads the start-up parameter copy (False), not the options
            ' database.
            Return UserName(False)
        End Get
    End Property

    Public Property UserPassword() As String
        Get
            ' Like UserName, both accessors use the start-up parameter copy; the setter encrypts
            ' before storing.
            Return UserPassword(False)
        End Get
        Set(ByVal value As String)
            UserPassword(False) = value
        End Set
    End Property

    Public ReadOnly Property AutoLogin() As Boolean
        Get
            Return smplItf.OptionBool("autoLogin")
        End Get
    End Property

    Public Property TextHighlightingSchemaFile() As String
        Get
            Return smplItf.OptionText("TextHighlightingSchemaFile")
        End Get
        Set(ByVal value As String)
            smplItf.OptionText("TextHighlightingSchemaFile") = value
        End Set
    End Property

    Public Property StopWordFileProject() As String
        Get
            Return smplItf.OptionText("StopWordFileProject")
        End Get
        Set(ByVal value As String)
            smplItf.OptionText("StopWordFileProject") = value
        End Set
    End Property

    Public Property StopWordFileGlobal() As String
        Get
            Return smplItf.OptionText("StopWordFileGlobal")
        End Get
        Set(ByVal value As String)
            smplItf.OptionText("StopWordFileGlobal") = value
        End Set
    End Property

#Region " KeyWords "

    Public ReadOnly Property UserPw() As Boolean
        Get
            Return smplItf.OptionBool("svePw")
        End Get
    End Property

    Public Property KeyWords_ShowWeightBar() As Boolean
        Get
            Return smplItf.OptionBool("KW_ShowWeightBar")
        End Get
        Set(ByVal value As Boolean)
            smplItf.OptionBool("KW_ShowWeightBar") = value
        End Set
    End Property

    Public Property KeyWords_ShowCount() As Boolean
        Get
            Return smplItf.OptionBool("KW_ShowCount")
        End Get
        Set(ByVal value As Boolean)
            smplItf.OptionBool("KW_ShowCount") = value
        End Set
    End Property

    Public Property KeyWords_ShowScore() As Boolean
        Get
            Return smplItf.OptionBool("KW_ShowScore")
        End Get
        Set(ByVal value As Boolean)
            smplItf.OptionBool("KW_ShowScore") = value
        End Set
    End Property

    Public Property KeyWords_ShowDetails() As Boolean
        Get
            Return smplItf.OptionBool("KW_ShowDetails")
        End Get
        Set(ByVal value As Boolean)
            smplItf.OptionBool("KW_ShowDetails") = value
        End Set
    End Property

    Public Property KeyWords_ShowThSynonyms() As Boolean
        Get
            Return smplItf.OptionBool("KW_ShowThSynonyms")
        End Get
        Set(ByVal value As Boolean)
            smplItf.OptionBool("KW_ShowThSynonyms") = value
        End Set
    End Property

    Public Property KeyWords_ShowThGroups() As Boolean
        Get
            Return smplItf.OptionBool("KW_ShowThGroups")
        End Get
        Set(ByVal value As Boolean)
            smplItf.OptionBool("KW_ShowThGroups") = value
        End Set
    End Property

    Public Property KeyWords_ShowAnonWords() As Boolean
        Get
            Return smplItf.OptionBool("KW_ShowAnonWords")
        End Get
        Set(ByVal value As Boolean)
            smplItf.OptionBool("KW_ShowAnonWords") = value
        End Set
    End Property

    Public Property KeyWords_ScoreAbstract() As Integer
        Get
            Return smplItf.OptionInt("KW_ScoreAbstract")
        End Get
        Set(ByVal value As Integer)
            smplItf.OptionInt("KW_ScoreAbstract") = value
        End Set
    End Property

    Public Property KeyWords_ScoreClaim() As Integer
        Get
            Return smplItf.OptionInt("KW_ScoreClaim")
        End Get
        Set(ByVal value As Integer)
            smplItf.OptionInt("KW_ScoreClaim") = value
        End Set
    End Property

    Public Property KeyWords_ScoreDescription() As Integer
        Get
            Return smplItf.OptionInt("KW_ScoreDescription")
        End Get
        Set(ByVal value As Integer)
            smplItf.OptionInt("KW_ScoreDescription") = value
        End Set
    End Property

    Public Property KeyWords_ScoreTitle() As Integer
        Get
            Return smplItf.OptionInt("KW_ScoreTitle")
        End Get
        Set(ByVal value As Integer)
            smplItf.OptionInt("KW_ScoreTitle") = value
        End Set
    End Property

    Public Property KeyWords_OptSet() As Boolean
        Get
            Return smplItf.OptionBool("KW_OptSet")
        End Get
        Set(ByVal value As Boolean)
            smplItf.OptionBool("KW_OptSet") = value
        End Set
    End Property

#End Region

    Public Function SetUsrNmePw(ByVal usrNme As String, ByVal pw As String) As Boolean
        ' Blank or whitespace-only passwords are passed on unencrypted, so an empty password stays
        ' recognisably empty; anything else is encrypted first.
        If pw.Trim <> "" Then pw = PasswordEncryption.Encrypt(pw)
        Return smplItf.SetLoginUsrNmePw(usrNme, pw)
    End Function

    Public Function GetUsrNmePw(ByRef lastUsr As String) As Hashtable
        Dim hshTbl As New Hashtable
        Dim outTbl As New Hashtable
        Dim strKey As String
        ' lastUsr is handed ByRef straight to GetLoginUsrNmePw; the returned table maps keys to
        ' stored, possibly encrypted, passwords.
        hshTbl = smplItf.GetLoginUsrNmePw(lastUsr)
        Try
            For Each strKey In hshTbl.Keys
                ' Empty values, and Nothing, which VB compares equal to "", are copied unchanged;
                ' this mirrors SetUsrNmePw, which stores blank passwords without encrypting them.
                If Not hshTbl.Item(strKey) = "" Then
                    outTbl.Add(strKey, PasswordEncryption.Decrypt(CStr(hshTbl.Item(strKey))))
                Else
                    outTbl.Add(strKey, hshTbl.Item(strKey))
                End If
            Next
        Catch ex As Exception
            ' A failure mid-loop is reported, and the entries already added to outTbl are still
            ' returned.
            IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
        End Try
        Return outTbl
    End Function

#Region " User "

    ''' <summary>
    ''' True selects the options store and False the start-up parameters; both keep the value under
    ''' the same "UsrName" key.
    ''' </summary>
    Public Property UserName(ByVal optionsDatabase As Boolean) As String
        Get
            If optionsDatabase Then
                Return smplItf.OptionText("UsrName")
            Else
                Return smplItf.InitParam("UsrName")
            End If
        End Get
        Set(ByVal value As String)
            If optionsDatabase Then
                smplItf.OptionText("UsrName") = value
            Else
                smplItf.InitParam("UsrName") = value
            End If
        End Set
    End Property

    Public Property UserPassword(ByVal optionsDatabase As Boolean) As String
        Get
            If optionsDatabase Then
                ' Values are stored encrypted by the setter below, so a set followed by a get
                ' returns the plain text.
                Return PasswordEncryption.Decrypt(smplItf.OptionText("UsrPw"))
            Else
                Return PasswordEncryption.Decrypt(smplItf.InitParam("UsrPw"))
            End If
        End Get
        Set(ByVal inVal As String)
            If optionsDatabase Then
                smplItf.OptionText("UsrPw") = PasswordEncryption.Encrypt(inVal)
            Else
                smplItf.InitParam("UsrPw") = PasswordEncryption.Encrypt(inVal)
            End If
        End Set
    End Property

#End Region

    Public ReadOnly Property MarkSearchWords() As Boolean
        Get
            Return smplItf.OptionBool("DownAreaMarkSrchWords")
        End Get
    End Property

    ''' <summary>
    ''' Reads the same "license" parameter as License.
    ''' </summary>
    Public ReadOnly Property LicenseValid() As Long
        Get
            Return smplItf.InitParamNum("license")
        End Get
    End Property

    Public ReadOnly Property IsLsPatDead20() As Boolean
        Get
            Dim ll As Long = smplItf.InavInitParamLng("lsPatDead20")
            ' Any nonzero value counts as true, e.g. -1 or 2, not only 1.
            If ll = 0 Then Return False Else Return True
        End Get
    End Property

    Public ReadOnly Property OraDbActive() As Boolean
        Get
            ' This flag decides whether LastInavDbPath reads the InvNavOraPath or the InvNavPath
            ' start-up parameter.
            Return smplItf.OptionBool("optInavDbPath")
        End Get
    End Property

    Public ReadOnly Property LastInavDbPath() As String
        Get
            If OraDbActive Then
                Return smplItf.InitParam("InvNavOraPath")
            Else
                Return smplItf.InitParam("InvNavPath")
            End If
        End Get
    End Property

    Public ReadOnly Property ApplicantPath() As String
        Get
            ' Both candidates are resolved, and the SpecOption one wins when non-empty. If it
            ' resolves to "" (for example the keyword "default"), the assPath option result is
            ' used.
            Dim asspath As String = GetCorrectPath(smplItf.OptionText("assPath"), "app.db")
            Dim asspath2 As String = If(String.IsNullOrEmpty(smplItf.SpecOption("assPath")), "", GetCorrectPath(smplItf.SpecOption("assPath"), "app.db"))
            If asspath2.Length > 0 Then
                Return asspath2
            Else
                Return asspath
            End If
        End Get
    End Property

    Public ReadOnly Property EvDataPath() As String
        Get
            ' Same precedence as ApplicantPath: a non-empty SpecOption path beats the evDataPath
            ' option.
            Dim optPath As String = GetCorrectPath(smplItf.OptionText("evDataPath"), "evData.db")
            Dim specPath As String = If(String.IsNullOrEmpty(smplItf.SpecOption("evDataPath")), "", GetCorrectPath(smplItf.SpecOption("evDataPath"), "evData.db"))
            If specPath.Length > 0 Then
                Return specPath
            Else
                Return optPath
            End If
        End Get
    End Property

    ''' <summary>
    ''' Keyword checks are case-insensitive through LCase. "inavdb" returns LastInavDbPath and
    ''' ignores inFile, and "default" leaves the result as "". Any other value is used as-is if it
    ''' names an existing file; otherwise it is treated as a directory.
    ''' </summary>
    Private Function GetCorrectPath(ByVal inPath As String, ByVal inFile As String) As String
        Dim returnPath As String = ""
        If LCase(inPath) = "inavdb" Then
            returnPath = LastInavDbPath
        ElseIf LCase(inPath) = "inusrdb" Then
            ' "inusrdb" means the per-user AppDataPath directory plus the file name.
            returnPath = AddFileNameToPath(AppDataPath, inFile)
        ElseIf LCase(inPath) = "inavdbpath" Then
            ' Uses the folder of the last database, e.g. LastInavDbPath "C:\db\main.mdb" with
            ' "app.db" gives "C:\db\app.db".
            returnPath = AddFileNameToPath(New System.IO.FileInfo(LastInavDbPath).Directory.FullName, inFile)
        ElseIf LCase(inPath) = "default" Then
        ElseIf System.IO.File.Exists(inPath) Then
            ' An existing file path wins outright, and inFile is ignored.
            returnPath = inPath
        Else
            returnPath = AddFileNameToPath(inPath, inFile)
            ' Only for options.db, a missing file is redirected to the ValteTor folder under the
            ' user's ApplicationData; that location is not checked for existence.
            If System.IO.File.Exists(returnPath) = False And LCase(inFile) = "options.db" Then
                returnPath = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + "\ValteTor\" + inFile
            End If
        End If
        Return returnPath
    End Function
    
    Private Function GetPathFromIniFile(ByRef outPath As String) As Boolean
        Dim PathIsSet As Boolean = False
        ' Trailing separators are stripped so that appending "\Paths.ini" yields exactly one
        ' separator.
        Dim Ordner As String = AppDomain.CurrentDomain.BaseDirectory.Trim.TrimEnd("\"c).TrimEnd("/"c)
        Dim IniFile As New IxsaLix.IniFile()
        If IniFile.TryLoad(Ordner & "\Paths.ini") Then
            ' A missing key yields ".\", which resolves below to the application directory itself.
            Dim OptionsPath As String = IniFile.GetValue("DatabasePaths", "Path", ".\")
            If OptionsPath.Length > 0 Then
                ' Paths starting with "\", "/" or "." are taken as relative to the application
                ' directory, e.g. "C:\App" and ".\" give "C:\App\.\"; drive-qualified paths are
                ' kept unchanged.
                If OptionsPath.StartsWith("\") Or OptionsPath.StartsWith("/") Or OptionsPath.StartsWith(".") Then
                    OptionsPath = Ordner & "\" + OptionsPath
                End If
                ' Only an existing directory is accepted; otherwise the function returns False,
                ' outPath keeps its incoming value, and the caller's fallback applies.
                If IO.Directory.Exists(OptionsPath) Then
                    outPath = OptionsPath
                    PathIsSet = True
                End If
            End If
        End If
        Return PathIsSet
    End Function

    ''' <summary>
    ''' Joins with exactly one separator after trimming both parts, e.g. "C:\a" and "\x.db" give
    ''' "C:\a\x.db", and "C:\a/" with "x.db" gives "C:\a/x.db"; only one leading separator is
    ''' removed from the file name.
    ''' </summary>
    Private Function AddFileNameToPath(ByVal inPath As String, ByVal inFile As String) As String
        Dim retPath As String = inPath.Trim
        Dim retFile As String = inFile.Trim
        If Not (retPath.EndsWith("\") Or retPath.EndsWith("/")) Then
            retPath += "\"
        End If
        If retFile.StartsWith("\") Or retFile.StartsWith("/") Then
            retFile = retFile.Substring(1)
        End If
        Return retPath + retFile
    End Function

End Class
