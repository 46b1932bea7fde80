Imports QualeVo.Common
Imports SipServerComm
Imports IxsaLix.Data.Database
Imports IxsaLix.Data.Database.SipConnection

Namespace common
''' <summary>
''' Cache over one Access database file or one Oracle connection. An instance is either the control
''' file or a data file. The control file reads sisdocrel_5, docinfo_5 and datainfo_5 and keeps its
''' data files in m_Df. A data file has its dfid set and works on img_5 rows. Most methods take
''' m_oFileAccess and release it in Finally. Nested and recursive calls take it again, which
''' System.Threading.Mutex allows for the owning thread as long as every WaitOne is paired with a
''' ReleaseMutex.
''' </summary>
Friend Class ImgDwnldAccessCache
  Inherits ImgDwnldCache
  '
  '  am 16.11.2006 erstellt
  '
  '  Kapselt den Zugriff auf eine Access Datenbank
  '  bzw den teilweisen Zugriff auf eine Mischung aus
  '  Aclive directory und Access Datenbank wie in IsiNav.
  '

  Private m_oFileAccess As New System.Threading.Mutex

  'ConnectionsSchreib/Leserechtprobleme
  Private m_RootFld As String
  Private m_ConnStr As String 'DB Connection string, e.g. "D:\Projekte\ImgServer\serv\"
  Private m_DbFile As String 'DB file to actuall open, e.g. "D:\Projekte\ImgServer\serv\controlfile.db"

  'für den Access Connection string
  Private m_User As String
  Private m_Pw As String

  'für ein Datafile, welchen Platz belegt es im Vergleich zu seinem Max_Size?
  'in KB
  Private m_CrtSize As Long
  'für ein Datafile die id
  Private m_DfId As Integer
  '(id kann auch in der ctrlfile gesehen werden)

  'Wenn nur als Datenfile verwendet dann hier uncreated
  Private m_FrcDf As Boolean


  '
  ' Steuerung der Bilddaten
  '
  'Nur in der ControlFile True am Anfang
  Private m_UseDataFiles As Boolean
  'Nur in der ControlFile True am Anfang
  Private m_NewDataFiles As Boolean
  'Nur in der ControlFile True am Anfang
  Private m_InFileCache As Boolean


  '
  ' Connection
  '
  Private m_oDb As Connector
  '
  ' Nur ControlFile, alle Datafiles
  '
  Private m_Df As Hashtable
  '
  ' Control file oder data file?
  '
  Private m_IsCtFl As Boolean
  Private m_bIsOutdated As Boolean
  Private m_bUpdateNecessary As Boolean


  ''' <summary>
  ''' Both versions are equal, so checkVersion marks a database either current, or both outdated and
  ''' in need of an update.
  ''' </summary>
  Private Const DBVSN_CURRENT As Integer = 500000
  Private Const DBVSN_MINNEEDED As Integer = 500000

  Private Const DF_UNLIMITED As Integer = 2147483647
  Private Const DF_MAXSIZE As Integer = 2147483647
  Private Const DF_MAXINFILESIZE As Integer = 2147483647

  ''' <summary>
  ''' Thresholds counted in deleted rows: a data file calls forceCompress after 5000, the control
  ''' file after 100000.
  ''' </summary>
  Private Const DF_MAXGARBAGE As Int16 = 5000
  Private Const CF_MAXGARBAGE As Integer = 100000

  ''' <summary>
  ''' Shared by all instances, so the broken-cache message shows once per process until
  ''' PrepareConnection finds the cache usable again.
  ''' </summary>
  Private Shared m_bBadMsg As Boolean


  ''' <summary>
  ''' Short-lived copy of a docinfo_5 row. The key is cc, docno and kd joined without a separator,
  ''' e.g. "EP", "1234567" and "A1" give "EP1234567A1".
  ''' </summary>
  Private Class tDocCacheItem
    Public Sub New(ByVal sNCc As String, ByVal sNDocNo As String, ByVal sNKd As String)
      cc = sNCc
      docno = sNDocNo
      kd = sNKd
    End Sub
    Public cc As String
    Public docno As String
    Public kd As String
    Public ReadOnly Property id() As String
      Get
        Return cc & docno & kd
      End Get
    End Property
    Public Shared ReadOnly Property id(ByVal sNCc As String, ByVal sNDocNo As String, ByVal sNKd As String) As String
      Get
        Return sNCc & sNDocNo & sNKd
      End Get
    End Property

    Public iPgCnt As Integer
    Public iBibs As Integer
    Public iDscs As Integer
    Public iClms As Integer
    Public iFigs As Integer
    Public iReps As Integer
    Public dDate As Date
  End Class
  Private m_oDocCache As New Dictionary(Of String, tDocCacheItem)
  ''' <summary>
  ''' An entry with zero counts marks a deleted document, so getDocFromCache reports a miss for it.
  ''' Eviction runs only once 200 or more entries are held. It drops entries older than two seconds
  ''' per page, e.g. a 10-page document after 20 s. Zero-page entries go as soon as any time has
  ''' passed.
  ''' </summary>
  Private Sub pushDocToCache(ByVal cc As String, ByVal docno As String, ByVal kd As String, ByVal iPgCnt As Integer, ByVal iBibs As Integer, ByVal iDscs As Integer, ByVal iClms As Integer, ByVal iFigs As Integer, ByVal iReps As Integer)
    Dim oItm As tDocCacheItem = Nothing
    If Not m_oDocCache.TryGetValue(tDocCacheItem.id(cc, docno, kd), oItm) Then
      oItm = New tDocCacheItem(cc, docno, kd)
      m_oDocCache.Add(oItm.id, oItm)
    End If
    oItm.iPgCnt = iPgCnt
    oItm.iBibs = iBibs
    oItm.iDscs = iDscs
    oItm.iClms = iClms
    oItm.iFigs = iFigs
    oItm.iReps = iReps
    oItm.dDate = Now

    If m_oDocCache.Count >= 200 Then
      ' Ids are collected first because a Dictionary can't be changed while it is being
      ' enumerated.
      Dim oLst As New List(Of String)
      For Each oItm In m_oDocCache.Values
        If (Now - oItm.dDate).TotalSeconds > (oItm.iPgCnt * 2) Then
          'Raus
          oLst.Add(oItm.id)
        End If
      Next oItm
      For Each sId As String In oLst
        m_oDocCache.Remove(sId)
      Next sId
    End If
  End Sub
  ''' <summary>
  ''' The outputs are overwritten whenever an entry exists, even a zero-count entry that returns
  ''' False.
  ''' </summary>
  Private Function getDocFromCache(ByVal cc As String, ByVal docno As String, ByVal kd As String, ByRef iPgCnt As Integer, ByRef iBibs As Integer, ByRef iDscs As Integer, ByRef iClms As Integer, ByRef iFigs As Integer, ByRef iReps As Integer) As Boolean
    Dim oItm As tDocCacheItem = Nothing
    If m_oDocCache.TryGetValue(tDocCacheItem.id(cc, docno, kd), oItm) Then
      iPgCnt = oItm.iPgCnt
      iBibs = oItm.iBibs
      iDscs = oItm.iDscs
      iClms = oItm.iClms
      iFigs = oItm.iFigs
      iReps = oItm.iReps
      Return oItm.iPgCnt > 0
    Else
      Return False
    End If
  End Function

  ''' <summary>
  ''' The extension compare ignores case. With no file set yet, the cache isn't treated as .inav.
  ''' </summary>
  Private Function IsInavDb() As Boolean
    Dim oFl As New FileTools()
    If m_DbFile Is Nothing Then Return False
    If LCase(oFl.getExtension(m_DbFile)) = ".inav" Then
      Return True
    Else
      Return False
    End If
  End Function

  Private Sub timer_m_unusedtimer()
    '
    ' disconnect database and free all space
    ' after 120s of non use.
    '
    If DateDiff(DateInterval.Second, m_dLastUsed, Now) > 120 Then
      Me.Close()
    End If
  End Sub

  ''' <summary>
  ''' A control file also closes every data file it holds. Connections reopen on the next
  ''' PrepareConnection.
  ''' </summary>
  Public Overrides Sub Close()
    Dim oDf As ImgDwnldAccessCache
    m_oFileAccess.WaitOne()
    Try
      If m_oDb IsNot Nothing Then
        m_oDb.Close()
        m_oDb = Nothing
        GC.Collect()
      End If
      If m_IsCtFl AndAlso m_Df IsNot Nothing Then
        For Each oDf In m_Df.Values
          oDf.Close()
        Next
      End If
    Finally
      m_oFileAccess.ReleaseMutex()
    End Try
  End Sub
  Public Overloads Overrides Property MaxSize() As Integer
    Get
      Return MyBase.MaxSize
    End Get
    Set(ByVal Value As Integer)
      If IsInavDb() And (Value > Int32.MaxValue) Then
        ' do nothing
      Else
        MyBase.MaxSize = Value
      End If
    End Set
  End Property


  ''' <summary>
  ''' Root folder and connection string joined by "##".
  ''' </summary>
  Public Overrides Function getConnectionId() As String
    Return m_RootFld & "##" & m_ConnStr
  End Function

  ''' <summary>
  ''' Validates and stores the folders, then initializes the cache. Reads stay disallowed while this
  ''' runs, so PrepareConnection refuses access until the root folder is known to exist. A blank
  ''' connection string throws before the mutex is taken. A missing root folder shows a message and
  ''' leaves reads disallowed; the Exit Sub still releases the mutex through Finally.
  ''' </summary>
  Public Sub SetFolders(ByRef sRootFld As String, ByRef sConnStr As String)
    '
    '  sets the root and connection string (i.e. path)
    '  end is used to set the number of backup faildes
    '  and checks the connection in the ControlFile
    '
    Dim oFl As New FileTools()
    Dim oNav As New iNavTools()

    m_bReadAllowed = False
    If sConnStr.Trim().Length = 0 Then
      oNav.LogStack("Invalid image cache connection string: " & sConnStr)
      Throw New ArgumentException("Invalid image cache connection string: " & sConnStr, vbCritical)
    End If

    m_oFileAccess.WaitOne()
    Try

      If Not oFl.DirExists(sRootFld) Then
        MessageBox.MBox(Language.getTxt(2084).Replace("%1", sRootFld), MessageBox.SipmboxStyle.vbCritical)
        m_bReadAllowed = False
        Exit Sub
      Else
        m_bReadAllowed = True
      End If

      m_RootFld = sRootFld
      If Right(m_RootFld, 1) <> "\" Then
        m_RootFld = m_RootFld & "\"
      End If

      m_ConnStr = sConnStr
      ' Oracle connection strings skip the path checks.
      If IxsaLix.Data.Database.Connector.IsOraConnection(m_ConnStr) Then
        '
        ' ora conn
        '
      ElseIf Not oFl.IsFile(sConnStr) Then
        If Not System.IO.Directory.Exists(m_ConnStr) Then
          oNav.LogStack("Invalid image cache connection string (not found): " & m_ConnStr)
          Throw New ArgumentException("Invalid image cache connection string (not found): " & m_ConnStr, vbCritical)
        End If
        ' The trailing backslash is needed because ReadDatafiles drops the last character and
        ' appends relPath. E.g. "D:\cache\" and "\datafile3.db" give "D:\cache\datafile3.db".
        If Right(m_ConnStr, 1) <> "\" Then
          m_ConnStr = m_ConnStr & "\"
        End If
      Else
        If Not System.IO.File.Exists(m_ConnStr) Then
          oNav.LogStack("Invalid image cache connection string (not found): " & m_ConnStr)
          Throw New ArgumentException("Invalid image cache connection string (not found): " & m_ConnStr, vbCritical)
        End If
      End If

      If InitializeCache() Then
        m_bReadAllowed = True
      End If

    Finally
      m_oFileAccess.ReleaseMutex()
    End Try
  End Sub
  'für ein Datafile
  'sonst nicht benutzt und sonst wegwarnen
  Public Property dfid() As Integer
    Get
      Return m_DfId
    End Get
    Set(ByVal Value As Integer)
      ' Setting dfid marks this instance as a data file, so InitializeCache skips the control-file
      ' setup. dfid must therefore be set before SetFolders.
      m_FrcDf = True
      m_DfId = Value
    End Set
  End Property


  Public ReadOnly Property relPath() As String
    Get
      Dim oFl As New FileTools()
      ' Stored in the path column of datainfo_5 and joined again with the control file folder in
      ' ReadDatafiles.
      Return "\" & oFl.GetFileName(m_DbFile)
    End Get
  End Property
  ''' <summary>
  ''' Size in KB. Any negative value marks an error and is returned at once; CacheOkay maps it to
  ''' CO_BAD. A control file adds the size of every entry in m_Df, including entry "0" when it
  ''' exists.
  ''' </summary>
  Public ReadOnly Property getSize() As Integer
    Get
      'called from control file
      '
      ' Get and return the current file size in kb
      '
      Dim oDf As ImgDwnldAccessCache
      Dim iTmp As Integer
      Dim iRet As Integer

      RegainSize()
      iRet = m_CrtSize
      If iRet < 0 Then Return iRet
      If m_IsCtFl Then
        For Each oDf In m_Df.Values
          iTmp = oDf.getSize
          If iTmp < 0 Then Return iTmp
          iRet = iRet + iTmp
        Next
      End If
      Return iRet
    End Get
  End Property

  ''' <summary>
  ''' CacheOkay recomputes the size at most every 120 seconds and returns the last status in
  ''' between.
  ''' </summary>
  Private m_lastDfChk As Date
  Private m_dfStatus As eCacheOkay

  Private Function GetDbPw() As String
    Dim sPw As String
    sPw = "<DB_PASSWORD>"
    Return sPw
  End Function

  Public Overrides Function isOutdated() As Boolean
    Return m_bIsOutdated
  End Function

  Public Overrides Function updateNecessary() As Boolean
    Return m_bUpdateNecessary
  End Function

  ''' <summary>
  ''' Returns False only when the Oracle table setup or the database update reports failure. Handles
  ''' three shapes: an Oracle connection, a single database file, or a folder that gets
  ''' controlfile.db. The flags start True and ReadDatafiles narrows them.
  ''' </summary>
  Private Function InitializeCache() As Boolean
    'called from controlfile, files. After set root folder and connStr
    Dim oFl As New FileTools()

    ' init

    If m_oDb IsNot Nothing Then
      m_oDb.Close()
      m_oDb = Nothing
    End If
    m_UseDataFiles = True
    m_NewDataFiles = True
    m_InFileCache = True

    If IxsaLix.Data.Database.Connector.IsOraConnection(m_ConnStr) Then
      MaxSize = Int32.MaxValue
      m_DbFile = m_ConnStr
      If Not oraPrepareTables() Then Return False
      If Not m_FrcDf Then
        m_IsCtFl = True
        ReadDatafiles()
      Else
        m_IsCtFl = False
      End If
    Else
      Try
        ' Late-bound COM call. Any exception, such as the component not being registered, is
        ' ignored and setup goes on. An explicit False stops setup.
        Dim oObj As Object = CreateObject("DbUpdate.Interface")
        If oObj.UpdateImgDb(m_ConnStr, GetDbPw()) = False Then
          Return False
        End If
      Catch
      End Try

      If oFl.IsFile(m_ConnStr) Then
        If Not m_FrcDf Then
          ' A single database file holds its images itself, so no data files are used.
          m_UseDataFiles = False
          m_DbFile = m_ConnStr
          ' for Db security
          m_User = "admin"
          m_Pw = GetDbPw()
          m_ConnStr = oFl.GetParentFolder(m_ConnStr)
          ReadDatafiles()
        Else
          m_DbFile = m_ConnStr
          ' for Db security
          m_User = "admin"
          m_Pw = GetDbPw()
          m_ConnStr = oFl.GetParentFolder(m_ConnStr)
        End If
      Else
        oFl.CreateDir(m_ConnStr)
        ' A new folder gets a copy of emptycontrolfile.db from the root folder. An existing
        ' control file is kept.
        If Not oFl.FileExists(m_ConnStr & "controlfile.db") Then
          FileCopy(m_RootFld & "emptycontrolfile.db", m_ConnStr & "controlfile.db")
        End If
        m_DbFile = m_ConnStr & "controlfile.db"
        ' for Db security
        m_User = "admin"
        m_Pw = GetDbPw()
        m_IsCtFl = True
        MaxSize = Int32.MaxValue
        ReadDatafiles()
      End If
    End If
    Return True
  End Function
  ''' <summary>
  ''' Creates each missing table with its keys and connects without the CacheOkay check. The unique
  ''' index on cc, docno, kd lets a document hold only one sisdocrel_5 row.
  ''' </summary>
  Private Function oraPrepareTables() As Boolean
    Dim sql As String

    If Not PrepareConnection(False) Then Return False

    If Not m_oDb.TableExists("datainfo_5") Then
      sql = "create table datainfo_5 ( dfid NUMBER, path Varchar2(255) )"
      m_oDb.Execute(sql)
      sql = "alter table datainfo_5 add constraint pk_datainfo_5 primary key(dfid)"
      m_oDb.Execute(sql)
    End If

    If Not m_oDb.TableExists("docinfo_5") Then
      sql = "create table docinfo_5 ( sisid NUMBER, imgcnt NUMBER, bibpos NUMBER, dscpos NUMBER, clmpos NUMBER, figpos NUMBER, reppos NUMBER )"
      m_oDb.Execute(sql)
      sql = "alter table docinfo_5 add constraint pk_docinfo_5 primary key(sisid)"
      m_oDb.Execute(sql)
    End If

    If Not m_oDb.TableExists("sisdocrel_5") Then
      sql = "create table sisdocrel_5 ( sisid NUMBER, dfid NUMBER, cc Varchar2(2), docno varchar2(20), kd varchar2(2) )"
      m_oDb.Execute(sql)
      sql = "alter table sisdocrel_5 add constraint pk_sisdocrel_5 primary key(sisid)"
      m_oDb.Execute(sql)
      sql = "create unique index uix_sisdocrel_5ccdocnokd on sisdocrel_5(cc, docno, kd)"
      m_oDb.Execute(sql)
    End If

    If Not m_oDb.TableExists("img_5") Then
      sql = "create table img_5 ( sisid NUMBER, pgno NUMBER, img BLOB, rot NUMBER, zoom NUMBER, vsn NUMBER )"
      m_oDb.Execute(sql)
      sql = "alter table img_5 add constraint pk_img_5 primary key( sisid, pgno )"
      m_oDb.Execute(sql)
      sql = "create index ix_img_5sisid on img_5( sisid )"
      m_oDb.Execute(sql)
    End If
    Return True
  End Function


  'PrepareConnection prepares the m_oDb connection object and
  '  member.
  Private Function PrepareConnection(Optional ByVal chkFile As Boolean = True) As Boolean
    'm_oDb object. Opens a file.
    Try
      ' Connects lazily. A failed connect leaves m_oDb Nothing, so the next call tries again. With
      ' chkFile, CacheOkay is consulted. CacheOkay calls back here only while m_oDb is Nothing,
      ' and m_oDb is set before the check, so the two don't loop. Any exception yields False.
      If Not m_bReadAllowed Then Return False
      setUse()

      Dim bIsNull As Boolean
      If m_oDb Is Nothing Then
        bIsNull = True
      End If

      If bIsNull Then
        m_oDb = New Connector()
        If Not m_oDb.Connect(m_DbFile) Then
          ' Has occured an error
          m_oDb = Nothing
          Return False
        End If
      End If
      If chkFile Then
        If CacheOkay() = eCacheOkay.CO_BAD Then
          If Not m_bBadMsg Then
            MessageBox.MBox(Language.getTxt(2085), MessageBox.SipmboxStyle.vbCritical)
            m_bBadMsg = True
          End If
          Return False
        Else
          ' The cache was reported bad and is usable again. Data file connections are dropped and
          ' this one is reopened, so all of them see the recovered files. m_bBadMsg is cleared
          ' first so the recursive call doesn't repeat this branch.
          If m_bBadMsg And m_IsCtFl Then
            Dim oEn As IDictionaryEnumerator = m_Df.GetEnumerator()
            Dim oDf As ImgDwnldAccessCache
            While oEn.MoveNext()
              oDf = oEn.Value
              oDf.Close()
            End While
            m_bBadMsg = False
            If m_oDb IsNot Nothing Then m_oDb.Close()
            m_oDb = Nothing
            Return PrepareConnection()
          End If
        End If
      End If
      Return True
    Catch oEx As Exception
      '  vbStdError. i.e. file is bad
      Return False
    End Try
  End Function


  ''' <summary>
  ''' True only when the stored IS_DbVersion is at least DBVSN_CURRENT. A missing row counts as
  ''' outdated and needing an update.
  ''' </summary>
  Private Function checkVersion() As Boolean
    Dim sql As String
    Dim rs As RecordSet
    Dim dbVsn As Integer

    m_oFileAccess.WaitOne()
    Try
      If Not PrepareConnection(False) Then Return False
      m_bIsOutdated = False : m_bUpdateNecessary = False

      sql = "select * from init where Par='IS_DbVersion'"
      rs = m_oDb.GetRecordSet(sql)
      If rs.HasRows Then
        rs.ReadNext()
        dbVsn = rs.ValNum("valLng")
        If dbVsn < DBVSN_MINNEEDED Then m_bIsOutdated = True
        If dbVsn < DBVSN_CURRENT Then m_bUpdateNecessary = True
      Else
        m_bIsOutdated = True
        m_bUpdateNecessary = True
      End If
      rs.Close()
      Return Not m_bUpdateNecessary
    Catch oEx As Exception
      ' Static locals are kept per instance. The counter allows up to three nested retries. Each
      ' retry takes the mutex again, and each level's Finally releases it once. After the third
      ' retry the failure value is returned. The same pattern recurs in the Catch blocks below.
      Static cnt As Int32
      '  vbStdError. i.e. file is bad
      If cnt < 3 Then
        cnt += 1
        Dim bR As Boolean = checkVersion()
        cnt -= 1
        Return bR
      Else
        Return False
      End If
    Finally
      m_oFileAccess.ReleaseMutex()
    End Try
  End Function

  ''' <summary>
  ''' Rebuilds m_Df. When this database has IMG_5, a second instance on the same file is entered as
  ''' data file "0" and the control file stores images itself. Oracle and .inav caches use only that
  ''' entry and never create data files. Without IMG_5, m_InFileCache is cleared so GetFreeDataFile
  ''' never picks entry 0.
  ''' </summary>
  Private Sub ReadDatafiles()
    'called from controlfile. this: GetDatafiles.
    ' Create the Hash object used to store all known
    ' data files, too.
    Dim rs As RecordSet
    Dim oDf As ImgDwnldAccessCache
    Dim sqlDf As String
    Dim newInf As String

    m_oFileAccess.WaitOne()
    Try
      If Not PrepareConnection() Then Exit Sub
      If Not checkVersion() Then Exit Sub

      m_Df = New Hashtable

      If HasDataTable() Then
        oDf = New ImgDwnldAccessCache()
        ' dfid is set before SetFolders so the new instance initializes as a data file.
        oDf.dfid = 0 'Control file has no dfid
        oDf.SetFolders(m_RootFld, m_DbFile)
        If IsInavDb() Then
          oDf.MaxSize = Int32.MaxValue
        End If
        If m_oDb.DatabaseType = ConnectionType.CT_ORACLE Then
          oDf.MaxSize = Int32.MaxValue
        End If

        m_Df.Add("0", oDf)
        If m_oDb.DatabaseType = ConnectionType.CT_ORACLE Or IsInavDb() Then
          m_UseDataFiles = False
          m_NewDataFiles = False
          If IsInavDb() Then
            MaxSize = Int32.MaxValue
          End If
          Exit Sub
        End If
      Else
        m_InFileCache = False
      End If

      sqlDf = "select distinct dfid, path from datainfo_5"
      rs = m_oDb.GetRecordSet(sqlDf)
      While rs.ReadNext()
        oDf = New ImgDwnldAccessCache()
        oDf.dfid = rs.ValNum("dfid")
        ' m_ConnStr ends with a backslash and path starts with one, so one of them is dropped.
        newInf = Microsoft.VisualBasic.Left(m_ConnStr, Len(m_ConnStr) - 1) & rs.ValStr("path")
        If Not System.IO.File.Exists(newInf) Then
          MessageBox.MBox("Missing image cache data file!" & vbNewLine & "Path: " & newInf, MessageBox.SipmboxStyle.vbCritical)
        End If
        oDf.SetFolders(m_RootFld, newInf)
        oDf.MaxSize = Int32.MaxValue

        ' A repeated dfid keeps the first entry.
        If Not m_Df.ContainsKey(oDf.dfid.ToString) Then
          m_Df.Add(oDf.dfid.ToString(), oDf)
        End If
      End While
      rs.Close()
    Finally
      m_oFileAccess.ReleaseMutex()
    End Try
  End Sub
  ''' <summary>
  ''' Appends one datainfo_5 row holding dfid and relPath. Callers must not pass a dfid that is
  ''' already listed.
  ''' </summary>
  Private Sub AddDataFile(ByRef df As ImgDwnldAccessCache)
    'called from ControlFile
    ' Adds the passed data file to our list.
    ' Assumes that no file with this id exists.
    ' (calling function will know that)
    Dim sql As String
    Dim rs As RecordSet

    m_oFileAccess.WaitOne()
    Try
      If Not PrepareConnection() Then Exit Sub

      sql = "select dfid, path from datainfo_5"
      rs = m_oDb.GetRecordSet(sql)
      rs.AddNew()
      rs.ValNum("dfid") = df.dfid
      rs.ValStr("path") = df.relPath
      rs.Update()
      rs.Close()
    Catch oEx As Exception
      Static cnt As Int32
      '  vbStdError. i.e. file is bad
      If cnt < 3 Then
        cnt += 1
        AddDataFile(df)
        cnt -= 1
      End If
    Finally
      m_oFileAccess.ReleaseMutex()
    End Try
  End Sub

  ''' <summary>
  ''' E.g. it's becomes it''s. Nothing gives an empty string.
  ''' </summary>
  Private Shared Function sqlStr(ByVal sVal As String) As String
    'doubles single quotes for use inside a SQL string literal
    If sVal Is Nothing Then Return ""
    Return sVal.Replace("'", "''")
  End Function

  ''' <summary>
  ''' Looks up a document and, unless told not to, registers it. sisid receives the document id, or
  ''' -1 when there is none or none could be assigned. dfid 0 is the control file, a positive dfid
  ''' is a data file, and -1 is a document known without a data file. With dontcreate nothing is
  ''' written. With dummydf, an unknown document is entered with dfid -1 (0 for .inav) and no file
  ''' is returned.
  ''' </summary>
  Private Function GetDfOf(ByRef cc As String, ByRef docno As String, ByRef kd As String, ByRef sisid As Integer, Optional ByRef dontcreate As Boolean = False, Optional ByRef dummydf As Boolean = False) As ImgDwnldCache
    'called from a ImgDwnldDatafile instance in the CTRLfile

    ' Retrieves the datafile that contains/should contain the
    ' passed document.

    ' NOTE: IF the document is not yet associated with a datafile, 
    ' a new one is assigned. This function is supposed to be called
    ' when the first page of the document gets read AND cached.
    ' SO: The data file is returned init-ed (at least rootfld-ed)
    '
    Dim oDf As ImgDwnldAccessCache = Nothing
    Dim dfid As Integer

    m_oFileAccess.WaitOne()
    Try


      ' One-entry memo per instance, keyed by the full select text. Only lookups that returned a
      ' file are kept. dontcreate calls clear the memo, so they always read the database.
      Static oldSelect As String
      Static iOldSisid As Integer
      Static oldDf As ImgDwnldAccessCache

      If Not PrepareConnection(False) Then Return Nothing

      ' mit 3-4 ms Aufwand wohl bei einem Kopiervorgang
      ' mit (eienge) hundert Kopiervorgängen pro Sekunde
      ' vernachlässigbar, falls Cachen nicht nach Anwendung
      ' des Lbername erfolgt. 
      ' allerdings ist es evtl. auch möglich das keine 100 Paralelln Kopiervorgepläne
      ' zu erwarten/nicht sinnvoll zu realisieren sind
      ' 
      Dim sel As String = "select sisid, dfid, cc, docno, kd from sisdocrel_5 where (cc='" & sqlStr(cc) & "' and docno='" & sqlStr(docno) & "' and kd='" & sqlStr(kd) & "')" & IIf(IsInavDb(), " and dfid in (-1, 0)", "")
      Dim selectStr As String = sel
      If dontcreate Then
        oldSelect = ""
        iOldSisid = 0
        oldDf = Nothing
      End If
      If oldSelect = selectStr Then
        sisid = iOldSisid
        Return oldDf
      End If

      '
      ' Cache database stores changes at once; we always read
      ' to avoid problems with filse being open by two instances
      '
      Dim rs As RecordSet = m_oDb.GetRecordSet(sel)

      ' #####   BEGIN
      ' Avoid locking problems in multiprocess env.
      '
      '
      sisid = -1
      If rs.HasRows Then
        'Document has been read before.
        ' We have to look in which datafile/control file this document
        ' is stored.
        ' IF the file exists in a datafile since it has been read before
        ' BUT the file has been moved to a data file AFTER this CacheProcess
        ' has read the connection string of the file it will be looked for in
        ' THE WRONG datafile.
        ' It will be created again in the new datafile.
        rs.ReadNext()
        dfid = rs.ValNum("dfid")
        ' sisid die interne doc id
        sisid = CType(rs.ValNum("sisid"), Integer)

        ' A positive dfid resolves only while data files are in use. -1 never resolves.
        If (dfid = 0 Or m_UseDataFiles) And dfid > -1 Then
          '0 = is ctrl file
          oDf = m_Df.Item(dfid.ToString)
        End If
      End If
      rs.Close()
      ' Reached for unknown documents and for documents whose file can't be resolved. When no row
      ' was found, dfid is still 0.
      If oDf Is Nothing AndAlso Not dontcreate Then
        '
        ' CASE: a) Has been in abandoned datafile (case happens)
        ' CASE: b) File is created new or was unknown in cached file
        '

        Dim bCrtRel As Boolean = True
        If dummydf Then
          ' An existing entry without a data file is kept as it is, sisid included.
          If dfid = -1 Then
            ' Irgend ein Zwischending
            bCrtRel = False
          Else
            If IsInavDb() Then
              dfid = 0
            Else
              dfid = -1
            End If
            sisid = GetNewSisId()
          End If
        Else
          'We look for the first avaliable data file and use it
          oDf = GetFreeDataFile(m_NewDataFiles)
          ' With no free file and no new one created, nothing is registered and sisid is -1.
          If oDf Is Nothing Then
            '
            ' Not even a single data file is uncreated
            '
            sisid = -1 : dfid = -1
            bCrtRel = False
          ElseIf dfid = -1 Then
            dfid = oDf.dfid
          Else
            sisid = GetNewSisId()
            dfid = oDf.dfid
          End If

        End If

        If bCrtRel Then
          '
          ' Document unknown. Enter into file.
          '
          'Ensure that by renaming a old data file not by chance 
          ' double entries back
          sel = "delete from sisdocrel_5 where sisid=" & sisid
          m_oDb.Execute(sel)
          '
          '
          '
          sel = "insert into sisdocrel_5 (sisid, dfid, cc, docno, kd) values( " & _
            sisid.ToString() & "," & dfid.ToString() & ",'" & sqlStr(cc) & "','" & sqlStr(docno) & "','" & sqlStr(kd) & "' )"
          ' The insert can fail when the document is still listed under another sisid, which the
          ' unique index on cc, docno, kd rejects. Those rows are deleted and the insert is
          ' repeated.
          If Not m_oDb.Execute(sel) Then
            ' Strange
            Dim sDel As String
            sDel = String.Format("delete from sisdocrel_5 where cc='{0}' and docno='{1}' and kd='{2}'", sqlStr(cc), sqlStr(docno), sqlStr(kd))
            m_oDb.Execute(sDel)
            m_oDb.Execute(sel)
          End If
        End If
      End If

      ' #####   END

      If oDf IsNot Nothing Then
        oldSelect = selectStr
        iOldSisid = sisid
        oldDf = oDf
      End If

      Return oDf

    Catch oEx As Exception
      Static cnt As Int32
      oDf = Nothing
      If cnt < 3 Then
        cnt += 1
        oDf = GetDfOf(cc, docno, kd, sisid, dontcreate, dummydf)
        cnt -= 1
      End If
      Return oDf
    Finally
      m_oFileAccess.ReleaseMutex()
    End Try

  End Function

  'GetDfOf calls GetFreeDataFile.
  Private Function GetFreeDataFile(ByRef crtnew As Boolean) As ImgDwnldAccessCache
    'Returns and underutilized datafile and the ctrl file if no datafile is available.
    Static idx As Integer = 0

    ' Returns the first file, from the resume point on, whose CacheOkay is CO_YES. Entry 0 counts
    ' only when the control file stores images. Without a match it creates a data file when crtnew
    ' is set, else returns Nothing.
    m_oFileAccess.WaitOne()

    Try
      If Not PrepareConnection(False) Then Return Nothing

      ' idx is Static, so the scan resumes at the last returned file. After a full pass, only
      ' files added later are checked.
      For idx = idx To m_Df.Count
        Dim oDf As ImgDwnldAccessCache = CType(m_Df.Item(idx.ToString), ImgDwnldAccessCache)
        If oDf IsNot Nothing AndAlso (m_InFileCache Or oDf.dfid <> 0) AndAlso oDf.CacheOkay() = eCacheOkay.CO_YES Then
          Return oDf
        End If
      Next
      If Not crtnew Then
        Return Nothing
      End If

      'No free file found, create one
      Dim dfid As Integer = GetNewDfId()
      ' E.g. dfid 4 gives datafile4.db in the control file folder, copied from emptydatafile.db in
      ' the root folder. The file is added to m_Df before it is listed in datainfo_5.
      Dim newInf As String = m_ConnStr & "datafile" & dfid & ".db"
      FileCopy(m_RootFld & "emptydatafile.db", newInf)

      Dim fl As ImgDwnldAccessCache = New ImgDwnldAccessCache()
      fl.dfid = dfid
      fl.SetFolders(m_RootFld, newInf)
      fl.MaxSize = Int32.MaxValue

      m_Df.Add(dfid.ToString(), fl)
      AddDataFile(fl)

      Return fl


    Catch oEx As Exception
      Static cnt As Int32
      '  vbStdError. i.e. file is bad
      Dim oDf As ImgDwnldAccessCache
      oDf = Nothing
      If cnt < 3 Then
        cnt += 1
        oDf = GetFreeDataFile(crtnew)
        cnt -= 1
      End If
      Return oDf
    Finally
      m_oFileAccess.ReleaseMutex()
    End Try
  End Function
  ''' <summary>
  ''' The next sisid is one above the largest in use, e.g. 41 gives 42. An empty table or a result
  ''' below 1 gives 1. The id is claimed only once the caller inserts the sisdocrel_5 row. Returns
  ''' -1 without a connection and 0 after repeated errors.
  ''' </summary>
  Private Function GetNewSisId() As Integer
    'called from GetDfOf
    'used to tranlate document to Sisid
    Dim sel As String
    Dim rs As RecordSet
    Dim nextSisId As Integer

    m_oFileAccess.WaitOne()
    Try
      If Not PrepareConnection(False) Then Return -1

      sel = "select max( sisid + 1 ) as nsisid from sisdocrel_5"
      rs = m_oDb.GetRecordSet(sel)

      If Not rs.HasRows Then
        nextSisId = 1
      Else
        rs.ReadNext()
        If rs.ValNum("nsisid") < 1 Then
          nextSisId = 1
        Else
          nextSisId = rs.ValNum("nsisid")
        End If
      End If
      rs.Close()


      Return nextSisId
    Catch oEx As Exception
      Static cnt As Int32
      '  vbStdError. i.e. file is bad
      Dim newId As Integer = 0
      If cnt < 3 Then
        cnt += 1
        newId = GetNewSisId()
        cnt -= 1
      End If
      Return newId
    Finally
      m_oFileAccess.ReleaseMutex()
    End Try
  End Function
  ''' <summary>
  ''' Same scheme as GetNewSisId. A result of 0 becomes 1, so no data file takes id 0, which
  ''' ReadDatafiles gives to the control file.
  ''' </summary>
  Private Function GetNewDfId() As Integer
    'called from GetFreeDataFile
    'used to translate datafile name to dfid
    Dim sel As String
    Dim rs As RecordSet
    Dim ndfid As Integer

    m_oFileAccess.WaitOne()
    Try
      If Not PrepareConnection(False) Then Return -1

      sel = "select max( dfid + 1 ) as ndfid from datainfo_5"
      rs = m_oDb.GetRecordSet(sel)

      If Not rs.HasRows Then
        ndfid = 1
      Else
        rs.ReadNext()
        If IsDBNull(rs.ValNum("ndfid")) Then
          ndfid = 1
        Else
          ndfid = rs.ValNum("ndfid")
          If ndfid = 0 Then ndfid = 1
        End If
      End If
      rs.Close()

      Return ndfid
    Catch oEx As Exception
      Static cnt As Int32
      '  vbStdError. i.e. file is bad
      Dim nid As Integer = 0
      If cnt < 3 Then
        cnt += 1
        nid = GetNewDfId()
        cnt -= 1
      End If
      Return nid
    Finally
      m_oFileAccess.ReleaseMutex()
    End Try
  End Function

  ''' <summary>
  ''' IMG_5 decides whether the control file stores images itself. An unreadable file counts as
  ''' having none.
  ''' </summary>
  Private Function HasDataTable() As Boolean
    m_oFileAccess.WaitOne()
    Try
      If Not PrepareConnection(False) Then Return False
      If m_oDb.TableExists("IMG_5") Then
        Return True
      Else
        Return False
      End If
    Catch oEx As Exception
      ' probably no access to file (rast data file)
      Return False
    Finally
      m_oFileAccess.ReleaseMutex()
    End Try
  End Function
  ''' <summary>
  ''' Pure lookup: GetDfOf is called with dontcreate and dummydf, and dfId receives the sisid. The
  ''' document is complete when the page count in its file equals imgcnt in docinfo_5, and otherwise
  ''' only partly available. Unknown documents and documents without a data file are PG_LOCALNA.
  ''' </summary>
  Public Overrides Function GetDocStatus(ByRef cc As String, ByRef docno As String, ByRef kd As String, Optional ByRef iPgCnt As Integer = 0) As Int32
    'defined in ImgDwnldCache. this is: GetReady
    'defined in ImgDwnldAPI.GetDocStatus called from CacheProcess.ProcessStatic
    ' Returns FALSE if REALLY NOT ANY PAGE was processed
    ' AND the cfile and the datafile in the cfile does not exist.
    Dim dfo As ImgDwnldAccessCache
    Dim dfId As Integer
    Dim DocStatus As IsDefs.IStatusCode
    m_oFileAccess.WaitOne()
    Try

      If Not PrepareConnection(False) Then Return CInt(IsDefs.IStatusCode.OS_UNKNOWN)

      Dim ret As Integer
      '
      Dim rs As RecordSet
      Dim sql As String

      ' geht nur bei existierendem controlfile problemlos!
      dfo = GetDfOf(cc, docno, kd, dfId, True, True)
      ' 20091119: Dummy DF was returned.
      If dfId < 0 Then
        ret = 0
        DocStatus = IsDefs.IStatusCode.PG_LOCALNA
        Return DocStatus
      End If
      If dfo Is Nothing Then
        ret = 0
        DocStatus = IsDefs.IStatusCode.PG_LOCALNA
        Return DocStatus
      End If

      ' geht nur bei existierender datafile problemlos
      ret = dfo.GetReadyPageCount(dfId)

      sql = "select imgcnt from docinfo_5 where sisid=" & dfId
      rs = m_oDb.GetRecordSet(sql)
      If Not rs.HasRows Then
        rs.Close()
        Return IsDefs.IStatusCode.PG_LOCALNA
      End If
      rs.ReadNext()
      iPgCnt = rs.ValNum("imgcnt")
      rs.Close()

      If ret = iPgCnt Then
        DocStatus = IsDefs.IStatusCode.DC_COMPLETE
        Return DocStatus
      Else
        DocStatus = IsDefs.IStatusCode.DC_INITAVAIL
        Return DocStatus
      End If
    Catch ex As Exception
      Static cnt As Int32
      DocStatus = IsDefs.IStatusCode.OS_UNKNOWN
      If cnt < 3 Then
        cnt += 1
        DocStatus = CType(GetDocStatus(cc, docno, kd, iPgCnt), IsDefs.IStatusCode)
        cnt -= 1
      End If
      Return DocStatus
    Finally
      m_oFileAccess.ReleaseMutex()
    End Try
  End Function

  Public Overrides Function GetPageStatus(ByRef cc As String, ByRef docno As String, ByRef kd As String, ByRef pgno As Integer) As Int32
    ' Returns FALSE if REALLY NOT ANY PAGE was processed
    ' AND the cfile and the datafile in the cfile does not exist.
    m_oFileAccess.WaitOne()
    Try
      If Not PrepareConnection(False) Then Return IsDefs.IStatusCode.PG_LOCALNA

      Dim sisid As Integer
      Dim dfo As ImgDwnldAccessCache
      ' Lookup only. Page availability comes from the file that holds the document.
      dfo = GetDfOf(cc, docno, kd, sisid, True, False)
      ' 20091119: Dummy DF was returned.
      If sisid < 0 Then Return IsDefs.IStatusCode.PG_LOCALNA
      If dfo Is Nothing Then Return IsDefs.IStatusCode.PG_LOCALNA
      Return dfo.df_GetPageStatus(sisid, pgno)

    Finally
      m_oFileAccess.ReleaseMutex()
    End Try
  End Function


  ''' <summary>
  ''' Counts the img_5 rows for the sisid in this file.
  ''' </summary>
  Public Overrides Function GetReadyPageCount(ByRef sisid As Integer) As Integer
    'calld from GetReady
    'GetReady is called from CacheProcess.ProcessStatic
    'CacheProcess.ProcessStatic is called from CacheProcess.PorcessRequest. 
    'This is: pushing pages from global cache to local cache.

    m_oFileAccess.WaitOne()
    Try
      If Not PrepareConnection(False) Then Return 0

      Dim rs As RecordSet
      Dim sel As String
      Dim ret As Integer = 0

      sel = "select count(pgno) as cnt from img_5 where sisid = " & sisid
      rs = m_oDb.GetRecordSet(sel)
      If rs.HasRows Then
        rs.ReadNext()
        ret = rs.ValNum("cnt")
        rs.Close()
      End If

      Return ret
    Catch oEx As Exception
      Static cnt As Int32
      Dim bIsOk As Boolean
      If cnt < 3 Then
        cnt += 1
        bIsOk = GetReadyPageCount(sisid) <> 0
        cnt -= 1
      End If
      ' True converts to -1, so after an error this returns 1 when the retry found pages and 0
      ' otherwise, not the page count.
      Return -1 * bIsOk
    Finally
      m_oFileAccess.ReleaseMutex()
    End Try
  End Function
  ''' <summary>
  ''' Deletes the docinfo_5 and sisdocrel_5 rows first, then the images in the data file. The
  ''' garbage counter grows by the number of docinfo_5 rows removed. The memo entry is zeroed even
  ''' for unknown documents, so later HandleDoc reads go to the database.
  ''' </summary>
  Public Overrides Function deleteDoc(ByRef cc As String, ByRef docno As String, ByRef kd As String) As Boolean
    'called from CacheProcess.RemoveDocReference
    'this is a DeleteByDoc menthod
    'Remove page data of the passed document.

    m_oFileAccess.WaitOne()
    Try
      If Not PrepareConnection(False) Then Return False

      Dim sql As String
      Dim dfo As ImgDwnldAccessCache
      Dim sisId As Integer
      Dim cnt As Integer

      dfo = GetDfOf(cc, docno, kd, sisId, True, False)
      If sisId > -1 Then
        sql = "delete from docinfo_5 where sisid=" & sisId
        m_oDb.Execute(sql, cnt)

        'Remove entry from SIS-DOC-REL table
        sql = "delete from sisdocrel_5 where sisid=" & sisId
        m_oDb.Execute(sql)
        If dfo IsNot Nothing Then
          'Remove ImgInfo table in datafile
          dfo.df_DeleteDoc(sisId)
        End If
        ' A lookup with dontcreate clears the one-entry memo of GetDfOf.
        Dim iMemoSis As Integer
        GetDfOf("", "", "", iMemoSis, True)
        collectGarbage(cnt)
      End If
      pushDocToCache(cc, docno, kd, 0, 0, 0, 0, 0, 0)
      Return True
    Catch oEx As Exception
      Static cnt As Integer
      '  vbStdError. i.e. file is bad
      Dim bIsOk As Boolean = False
      If cnt < 3 Then
        cnt += 1
        bIsOk = deleteDoc(cc, docno, kd)
        cnt -= 1
      End If
      Return bIsOk
    Finally
      m_oFileAccess.ReleaseMutex()
    End Try

  End Function


  ''' <summary>
  ''' Deletes in batches of 500 and returns the number of docinfo_5 rows removed. Hashtable.Add
  ''' throws on a repeated cc+docno+kd key, so each document may appear only once.
  ''' </summary>
  Public Overrides Function deleteDocs(ByVal oDocs As System.Collections.ICollection) As Integer
    Dim allDels As Integer = 0
    Dim iCnt As Integer
    Dim oHtb As New Hashtable
    For Each oDoc As BasicPatentDocument In oDocs
      oHtb.Add(oDoc.cc & oDoc.docno & oDoc.kd, oDoc)
      If oHtb.Count >= 500 Then
        iCnt = deleteDocs(oHtb)
        allDels = allDels + iCnt
        oHtb = New Hashtable
      End If
    Next
    If oHtb.Count > 0 Then
      iCnt = deleteDocs(oHtb)
      allDels = allDels + iCnt
    End If
    Return allDels
  End Function

  Private Function createTmpTable(ByVal sCrtSql As String) As String
    Dim sTmpTable As String
    Dim sCrtComp As String

    ' Names run from tmp_docs0 to tmp_docs10000. A failed create, e.g. on a name already taken,
    ' draws a new name and tries again.
    sTmpTable = "tmp_docs" & Convert.ToString(Convert.ToUInt32((Rnd() * 10000)))
    sCrtComp = sCrtSql.Replace("#TABLE#", sTmpTable)
    While Not tryExecute(sCrtComp)
      ' Again sinle connection, do not risk multiple tries.
      sTmpTable = "tmp_docs" & Convert.ToString(Convert.ToUInt32((Rnd() * 10000)))
      sCrtComp = sCrtSql.Replace("#TABLE#", sTmpTable)
    End While
    Return sTmpTable
  End Function
  Private Function tryExecute(ByVal sSql As String) As Boolean
    Try
      m_oDb.Execute(sSql)
      Return True
    Catch oEx As Exception
      Return False
    End Try
  End Function
  Private Function createTempDoclst(ByVal oDocs As Hashtable) As String
    ' develop hashtbabe
    ' create temporary
    ' insert temporary, write statistic
    '
    Dim sSel As String
    Dim sTmpTable As String
    '
    ' Next line returns a "tmp_docs..." table
    '
    sTmpTable = createTmpTable("create table #TABLE# ( cc char(2), docno char(20), kd char(2) )")
    For Each doc As BasicPatentDocument In oDocs.Values
      sSel = "insert into " & sTmpTable & " values('" & sqlStr(doc.cc) & "', '" & sqlStr(doc.docno) & "', '" & sqlStr(doc.kd) & "')"
      m_oDb.Execute(sSel)
    Next
    Return sTmpTable
  End Function
  ''' <summary>
  ''' Matches the batch against sisdocrel_5 through a temporary table. Rows come ordered by dfid, so
  ''' each file's sisids form one run and are deleted with one statement per file. Returns the
  ''' docinfo_5 rows removed. With no match, the table is dropped and 0 is returned.
  ''' </summary>
  Private Overloads Function deleteDocs(ByVal oDocs As Hashtable) As Integer
    ' -2 matches no dfid, so the first row always starts a run.
    Dim iDfId As Integer = -2
    Dim oDfo As ImgDwnldAccessCache = Nothing
    Dim oDoca As ArrayList
    Dim iDelAll As Integer = 0
    Dim iCrtAll As Integer

    Dim oSisIds As New ArrayList
    oDoca = New ArrayList()
    Dim bFirst As Boolean = True
    m_oFileAccess.WaitOne()
    Try
      If Not PrepareConnection(False) Then Return 0

      ' Select sisdocrel.sisid, sisdocrel.dfid directly from input hashtable using a temporary table

      '#########
      ' build cc/ddocno/kd para
      Dim sSel As String
      Dim rs As RecordSet
      Dim tmpTb As String

      tmpTb = createTempDoclst(oDocs)

      ' Query to retrieve linked database information
      sSel = String.Format("SELECT sisdocrel_5.SisId, sisdocrel_5.dfid, sisdocrel_5.CC, sisdocrel_5.Docno, sisdocrel_5.Kd FROM sisdocrel_5 INNER JOIN {0} ON (sisdocrel_5.Kd = {0}.kd) AND (sisdocrel_5.Docno = {0}.docno) AND (sisdocrel_5.CC = {0}.cc) order by dfid", tmpTb)

      ' ###open rs order by dfid
      rs = m_oDb.GetRecordSet(sSel)
      If Not rs.HasRows Then
        ' oooops
        rs.Close()
        dropTable(tmpTb)
        Return 0
      End If

      While rs.ReadNext()
        ' if dfid diffwrent or alst
        If rs.ValNum("dfid") <> iDfId Then
          '
          ' aufbrauchen
          '
          If oDoca.Count > 0 And oDfo IsNot Nothing Then
            oDfo.df_DeleteDocs(oDoca)
          End If

          '
          ' NEUEN SETZEN
          '
          oDoca = New ArrayList()
          iDfId = rs.ValNum("dfid")
          ' Runs for dfid -1, or for data files not in use, have no file; only their control file
          ' rows are deleted.
          If (iDfId = 0 Or m_UseDataFiles) And iDfId > -1 Then
            '
            ' Check. All docs of one data file reside in /are entered to the same file
            ' But we found an additional problem with 99% Cpu, that had to come from this entry.
            ' Therefore we ADDtionally take these question.
            '
            oDfo = m_Df.Item(iDfId.ToString)
          Else
            oDfo = Nothing
          End If
        End If

        ' add to aufbrauch-arr
        oDoca.Add(Convert.ToInt32(rs.ValNum("sisid")))
        oSisIds.Add(Convert.ToInt32(rs.ValNum("sisid")))

      End While

      rs.Close()

      '
      ' deletr last iteration
      '
      If oDoca.Count > 0 And oDfo IsNot Nothing Then
        oDfo.df_DeleteDocs(oDoca)
      End If

      '   
      ' single delete by sisid
      '
      bFirst = True
      Dim sWSinIds As String = ""
      For Each iCrtAll In oSisIds
        If Not bFirst Then sWSinIds &= ","
        bFirst = False
        sWSinIds &= iCrtAll.ToString
      Next

      sSel = "delete from docinfo_5 where sisid in (" & sWSinIds & ")"
      m_oDb.Execute(sSel, iDelAll)

      sSel = "delete from sisdocrel_5 where sisid in (" & sWSinIds & ")"
      m_oDb.Execute(sSel)
      ' A lookup with dontcreate clears the one-entry memo of GetDfOf.
      Dim iMemoSis As Integer
      GetDfOf("", "", "", iMemoSis, True)

      dropTable(tmpTb)

      For Each doc As BasicPatentDocument In oDocs.Values
        pushDocToCache(doc.cc, doc.docno, doc.kd, 0, 0, 0, 0, 0, 0)
      Next

      Return iDelAll

    Catch oEx As Exception
      Static cnt As Int32
      '  vbStdError. i.e. file is bad
      iDelAll = 0
      If cnt < 3 Then
        cnt += 1
        iDelAll = deleteDocs(oDocs)
        cnt -= 1
      End If
      Return iDelAll
    Finally
      m_oFileAccess.ReleaseMutex()
    End Try
  End Function
  Private Sub dropTable(ByVal sNm As String)
    Try
      m_oDb.Execute("drop table " & sNm)
    Catch oEx As Exception
      ' no drop temp table, fine.
    End Try
  End Sub

  ''' <summary>
  ''' Callers pass a non-empty list, and the ids form one IN list. The deleted row count feeds this
  ''' file's garbage counter.
  ''' </summary>
  Private Function df_DeleteDocs(ByVal oSisIds As ICollection) As Integer
    'called from CacheProcess.Maintain
    'this is the DeleteBySisId method
    ' Removes all page data associated with the document
    ' addressed by the passed SisId
    Dim sql As String
    Dim iCnt As Integer
    Dim bFirst As Boolean

    bFirst = True
    m_oFileAccess.WaitOne()
    Try
      If Not PrepareConnection(False) Then Return 0

      sql = "delete from img_5 where sisid in ("
      For Each iIsum As Integer In oSisIds
        If Not bFirst Then sql = sql & ","
        bFirst = False
        sql = sql & iIsum.ToString
      Next
      sql = sql & ")"
      m_oDb.Execute(sql, iCnt)
      collectGarbage(iCnt)
      Return iCnt

    Catch oEx As Exception
      Static cnt As Int32
      '  vbStdError. i.e. file is bad
      iCnt = 0
      If cnt < 3 Then
        cnt += 1
        iCnt = df_DeleteDocs(oSisIds)
        cnt -= 1
      End If
      Return iCnt
    Finally
      m_oFileAccess.ReleaseMutex()
    End Try

  End Function

  Private Function df_DeleteDoc(ByRef sisid As Integer) As Boolean
    'called from CacheProcess.Maintain
    'this is the DeleteBySisId method
    'called from CacheProcess.RemoveDocReference, not called
    ' Removes all page data associated with the document
    ' addressed by the passed SisId

    Dim sql As String
    Dim iCnt As Integer

    m_oFileAccess.WaitOne()
    Try
      If Not PrepareConnection(False) Then Return False

      sql = "delete from img_5 where sisid=" & sisid
      m_oDb.Execute(sql, iCnt)
      collectGarbage(iCnt)
      Return True

    Catch oEx As Exception
      Static cnt As Int32
      '  vbStdError. i.e. file is bad
      If cnt < 3 Then
        cnt += 1
        df_DeleteDoc = df_DeleteDoc(sisid)
        cnt -= 1
        Exit Function
      End If
      df_DeleteDoc = False
    Finally
      m_oFileAccess.ReleaseMutex()
    End Try

  End Function

  ''' <summary>
  ''' Adds the deleted rows to IS_GarbageCount in this file's init table. If that row is missing, it
  ''' is created with 0, forceCompress runs except for .inav files, and the passed count is dropped.
  ''' Errors are swallowed.
  ''' </summary>
  Private Sub collectGarbage(ByVal gc As Integer)
    'called from df_DeleteDoc, df_DeleteDocs
    'called from CacheProcess.Maintain, Reorganize. this is the reorganize method
    ' Let the garbage counter garbage in the ctrlFile be incremented
    ' by the parameter.

    m_oFileAccess.WaitOne()
    Try
      If Not PrepareConnection(False) Then Exit Sub

      Dim rs As RecordSet
      Dim sql As String

      sql = "select * from init where Par='IS_GarbageCount'"
      rs = m_oDb.GetRecordSet(sql)
      If Not rs.HasRows Then
        rs.AddNew()
        rs.ValStr("Par") = "IS_GarbageCount"
        rs.ValNum("valLng") = 0
        rs.Update()
        rs.Close()
        If Not IsInavDb() Then
          forceCompress()
        End If
        gc = 0
      Else
        rs.ReadNext()
        gc = rs.ValNum("valLng") + gc
        rs.Close()
      End If

      m_oDb.Execute("update init set valLng=" & gc.ToString() & " where Par='IS_GarbageCount'")

    Catch oEx As Exception
    Finally
      m_oFileAccess.ReleaseMutex()
    End Try
  End Sub
  ''' <summary>
  ''' Lists, as XML rows of cc, docno and kd, the documents that have at least one image row in any
  ''' file of m_Df. Sisids are resolved 100 per query, e.g. 250 ids need queries of 100, 100 and 50.
  ''' </summary>
  Public Overrides Function GetContent() As String
    'defined in ImgDwnldCache
    'called from CacheProcess.persistState
    ' return cc, doc, kd list for xml file

    Dim iCnt As Integer
    Dim dfo As ImgDwnldAccessCache
    Dim isas As New ArrayList()
    Dim ias As ArrayList
    Dim rs As RecordSet
    Dim sql As String
    Dim iso As VariantObject

    Dim oXml As myXml = New myXml()

    m_oFileAccess.WaitOne()
    Try

      If Not PrepareConnection(False) Then Return ""

      '
      '
      '
      For Each dfo In m_Df.Values
        isas.Add(dfo.df_GetContent())
      Next

      '
      '
      '
      oXml.AddTable("patlist")
      oXml.SetTable("patlist")

      oXml.AddAttribute("cc")
      oXml.AddAttribute("docno")
      oXml.AddAttribute("kd")

      '' Add cc, docno, kd
      sql = "select cc, docno, kd from sisdocrel_5 where sisid in ("
      For Each ias In isas
        For Each iso In ias
          iCnt += 1
          sql = sql & iso.integerVal & ","
          If iCnt = 100 Then
            iCnt = 0
            ' Drops the trailing comma before closing the list.
            sql = Microsoft.VisualBasic.Left(sql, Len(sql) - 1) & ")"
            rs = m_oDb.GetRecordSet(sql)
            Do While rs.ReadNext()
              oXml.AddNew()
              oXml.SetValue("cc", rs.ValStr("cc"))
              oXml.SetValue("docno", rs.ValStr("docno"))
              oXml.SetValue("kd", rs.ValStr("kd"))
            Loop
            rs.Close()
            sql = "select cc, docno, kd from sisdocrel_5 where sisid in ("
          End If
        Next
      Next

      If iCnt > 0 Then
        sql = Microsoft.VisualBasic.Left(sql, Len(sql) - 1) & ")"
        rs = m_oDb.GetRecordSet(sql)
        Do While rs.ReadNext()
          oXml.AddNew()
          oXml.SetValue("cc", rs.ValStr("cc"))
          oXml.SetValue("docno", rs.ValStr("docno"))
          oXml.SetValue("kd", rs.ValStr("kd"))
        Loop
        rs.Close()
      End If

      Return oXml.GetSource()
    Catch oEx As Exception
      Static cnt As Int32
      Dim ret As String = ""
      If cnt < 3 Then
        cnt += 1
        ret = GetContent()
        cnt -= 1
      End If
      Return ret
    Finally
      m_oFileAccess.ReleaseMutex()
    End Try
  End Function
  Private Function df_GetContent() As ArrayList
    'called from GetContent
    ' Used for CPERSISTINFO. This function returns an array
    ' list of SisIds (i.e., image ids) stored here

    Dim iso As VariantObject
    Dim iss As ArrayList = New ArrayList()

    m_oFileAccess.WaitOne()
    Try
      If Not PrepareConnection(False) Then Return Nothing

      Dim sql As String
      Dim rs As RecordSet

      sql = "select distinct sisid from img_5"
      rs = m_oDb.GetRecordSet(sql)
      While rs.ReadNext()
        iso = New VariantObject()
        iso.integerVal = rs.ValNum("sisid")
        iss.Add(iso)
      End While
      rs.Close()

      Return iss

    Catch oEx As Exception
      Static cnt As Int32
      '  vbStdError. i.e. file is bad
      If cnt < 3 Then
        cnt += 1
        iss = df_GetContent()
        cnt -= 1
      End If
      Return iss
    Finally
      m_oFileAccess.ReleaseMutex()
    End Try


  End Function
  ''' <summary>
  ''' Stores data when it holds bytes; otherwise reads the page into data, lRot and lZoom. A
  ''' document is registered with a file only when there is data to store. typ receives the section
  ''' code from GetPageTyp.
  ''' </summary>
  Public Overrides Function HandlePage(ByRef cc As String, ByRef docno As String, ByRef kd As String, ByRef pgno As Integer, ByRef typ As Integer, ByRef data() As Byte, ByRef lRot As Integer, ByRef lZoom As Integer) As Boolean
    '
    ' Page handling for door pushing
    '
    Dim sisid As Integer
    Dim dfo As ImgDwnldAccessCache
    Dim ret As Boolean
    Dim oIf As New IsTools()

    ret = False
    m_oFileAccess.WaitOne()
    Try
      If Not PrepareConnection(False) Then Return False

      typ = GetPageTyp(cc, docno, kd, pgno)

      dfo = GetDfOf(cc, docno, kd, sisid, IIf(oIf.ContainsData(data), False, True), False)
      If dfo IsNot Nothing Then
        ret = dfo.df_HandlePage(sisid, pgno, data, lRot, lZoom)
      Else
        ret = False
      End If

      Return ret
    Finally
      m_oFileAccess.ReleaseMutex()
    End Try
  End Function

  ''' <summary>
  ''' With pgCnt 0 it reads the document counts. With pgCnt above 0 it stores them once. Reads try
  ''' the memo first and never register the document; writes register it through GetDfOf. A missing
  ''' or incomplete row yields -1 for every output. Returns True only when pgCnt ends above 0.
  ''' </summary>
  Public Overrides Function HandleDoc(ByRef cc As String, ByRef docno As String, ByRef kd As String, ByRef pgCnt As Integer, ByRef bibs As Integer, ByRef dscs As Integer, ByRef clms As Integer, ByRef figs As Integer, ByRef reps As Integer) As Boolean

    ' Ret: FALSE: Even not 1 document page available AND never was

    Static bNoSeparatData As Boolean
    Dim bReturn As Boolean
    bReturn = False

    m_oFileAccess.WaitOne()
    Try

      If pgCnt = 0 AndAlso getDocFromCache(cc, docno, kd, pgCnt, bibs, dscs, clms, figs, reps) Then
        Return True
      End If
      If Not PrepareConnection(False) Then Return False
      Dim rs As RecordSet
      Dim sql As String
      Dim iSisid As Integer

      ' Load record set for desired document
      GetDfOf(cc, docno, kd, iSisid, IIf(pgCnt = 0, True, False), True)

      ' Add new record to doc info table if necessary
      sql = "select sisid, imgcnt, bibpos, dscpos, clmpos, figpos, reppos from docinfo_5 where sisid=" & iSisid
      rs = m_oDb.GetRecordSet(sql)
      If Not rs.HasRows Then
        ' A new docinfo_5 row is refused while the cache isn't CO_YES. The full-cache message
        ' shows once per instance.
        If pgCnt > 0 And Not CacheOkay() = eCacheOkay.CO_YES Then
          'Wenn schon mehr als eine Seite vorliegt ist pgcnt > 0 und es liegt keine Seite vor und eine Vorbedingung ist nicht erfüllt
          '(Cache kapute Datei darf aber auch nicht sein)
          If CacheOkay() = eCacheOkay.CO_FULL And Not bNoSeparatData Then
            MessageBox.MBox(Language.getTxt(2086).Replace("%1", m_MaxSize & "KB"), MessageBox.SipmboxStyle.vbInformation)
            bNoSeparatData = True
          End If
          rs.Close()
          Return False
        End If
        If pgCnt > 0 Then
          rs.AddNew()
          rs.ValNum("sisid") = iSisid
          rs.ValNum("imgcnt") = pgCnt
          rs.ValNum("bibpos") = bibs
          rs.ValNum("dscpos") = dscs
          rs.ValNum("clmpos") = clms
          rs.ValNum("figpos") = figs
          rs.ValNum("reppos") = reps
          rs.Update()
          pushDocToCache(cc, docno, kd, pgCnt, bibs, dscs, clms, figs, reps)
        Else
          pgCnt = -1
          bibs = -1 : dscs = -1 : clms = -1 : figs = -1 : reps = -1
        End If
      Else
        rs.ReadNext()
        If VarType(rs.ValNum("imgcnt")) = VariantType.Null Or VarType(rs.ValNum("bibpos")) = VariantType.Null Or VarType(rs.ValNum("dscpos")) = VariantType.Null Or VarType(rs.ValNum("clmpos")) = VariantType.Null Or VarType(rs.ValNum("figpos")) = VariantType.Null Or VarType(rs.ValNum("reppos")) = VariantType.Null Then
          pgCnt = -1
          bibs = -1 : dscs = -1 : clms = -1 : figs = -1 : reps = -1
        Else
          pgCnt = rs.ValNum("imgcnt")
          bibs = rs.ValNum("bibpos")
          dscs = rs.ValNum("dscpos")
          clms = rs.ValNum("clmpos")
          figs = rs.ValNum("figpos")
          reps = rs.ValNum("reppos")
          pushDocToCache(cc, docno, kd, pgCnt, bibs, dscs, clms, figs, reps)
        End If
      End If
      rs.Close()

      If pgCnt > 0 Then
        bReturn = True
      Else
        bReturn = False
      End If

      Return bReturn

    Catch oEx As Exception
      Static cnt As Int32
      '  vbStdError. i.e. file is bad
      bReturn = False
      If cnt < 3 Then
        cnt += 1
        bReturn = HandleDoc(cc, docno, kd, pgCnt, bibs, dscs, clms, figs, reps)
        cnt -= 1
      End If
      Return bReturn
    Finally
      m_oFileAccess.ReleaseMutex()
    End Try
  End Function
  Private Sub forceCompress()
    'find "20090618 TRACE COMPRESSION"
    ' glbal class uses its own forceCompress
    Dim isTl As New IsTools()

    m_oFileAccess.WaitOne()
    Try
      If Not PrepareConnection() Then Exit Sub
      If Not m_IsCtFl And Me.dfid <> 0 Then
      End If
    Finally
      m_oFileAccess.ReleaseMutex()
    End Try
  End Sub


  ''' <summary>
  ''' Oracle never compacts. The control file acts once its counter reaches CF_MAXGARBAGE, then asks
  ''' each data file, which uses DF_MAXGARBAGE. The counter is reset to 0 before forceCompress runs.
  ''' A missing counter row is created and forces it. Errors return False.
  ''' </summary>
  Public Overrides Function compressIfNecessary() As Boolean
    'implemented in ImgDwnldCache

    m_oFileAccess.WaitOne()
    Try
      Dim rs As RecordSet
      Dim sql As String
      Dim bIsCompress As Boolean
      Dim cnt As Integer

      If Not PrepareConnection() Then Return False
      If m_oDb.DatabaseType = ConnectionType.CT_ORACLE Then Return False
      sql = "select * from init where Par='IS_GarbageCount'"
      rs = m_oDb.GetRecordSet(sql)
      If Not rs.HasRows Then
        rs.AddNew()
        rs.ValStr("Par") = "IS_GarbageCount"
        rs.ValNum("valLng") = 0
        rs.Update()

        cnt = 0
        bIsCompress = True
      Else
        rs.ReadNext()
        cnt = rs.ValNum("valLng")
        If cnt >= CF_MAXGARBAGE Then
          bIsCompress = True
          rs.ValNum("valLng") = 0
          rs.Update()
        Else
          bIsCompress = False
        End If
      End If
      rs.Close()

      If bIsCompress Then
        forceCompress()
        If Me.m_IsCtFl Then
          MessageBox.MBox(Language.getTxt(2087), MessageBox.SipmboxStyle.vbInformation)
          Dim oDf As ImgDwnldAccessCache
          For Each oDf In m_Df.Values
            If oDf.df_CompressIfNecessary() Then bIsCompress = True
          Next
          MessageBox.MBox(Language.getTxt(2088), MessageBox.SipmboxStyle.vbInformation)
        End If
      End If
      Return bIsCompress
    Catch oEx As Exception
    Finally
      m_oFileAccess.ReleaseMutex()
    End Try
  End Function
  Private Function df_CompressIfNecessary() As Boolean
    m_oFileAccess.WaitOne()
    Try
      If Not PrepareConnection() Then Return False
      If m_oDb.DatabaseType = ConnectionType.CT_ORACLE Then Return False
      Dim rs As RecordSet
      Dim sql As String
      Dim bIsCompress As Boolean

      Dim cnt As Integer

      sql = "select * from init where Par='IS_GarbageCount'"
      rs = m_oDb.GetRecordSet(sql)
      If Not rs.HasRows Then
        rs.AddNew()
        rs.ValStr("Par") = "IS_GarbageCount"
        rs.ValNum("valLng") = 0
        rs.Update()

        cnt = 0
        bIsCompress = True
      Else
        rs.ReadNext()
        cnt = rs.ValNum("valLng")
        If cnt >= DF_MAXGARBAGE Then
          bIsCompress = True
          rs.ValNum("valLng") = 0
          rs.Update()
        Else
          bIsCompress = False
        End If
      End If
      rs.Close()

      If bIsCompress Then
        forceCompress()
      End If
      Return bIsCompress
    Catch oEx As Exception
      Static cnt As Integer
      Dim bIsOk As Boolean
      If cnt < 3 Then
        cnt += 1
        bIsOk = df_CompressIfNecessary()
        cnt -= 1
        df_CompressIfNecessary = bIsOk
        Exit Function
      End If
      df_CompressIfNecessary = False
    Finally
      m_oFileAccess.ReleaseMutex()
    End Try
  End Function
  ''' <summary>
  ''' A page counts as available only when its row has a non-null img. Errors report the page as not
  ''' available.
  ''' </summary>
  Private Function df_GetPageStatus(ByRef sisid As Integer, ByRef pgno As Integer) As Int32
    Dim iRet As Int32

    m_oFileAccess.WaitOne()
    Try
      If Not PrepareConnection(False) Then Return IsDefs.IStatusCode.PG_LOCALNA

      Dim rs As RecordSet
      Dim sel As String

      sel = "select sisid from img_5 where sisid=" & sisid & " and pgno=" & pgno & " and not img is null"
      rs = m_oDb.GetRecordSet(sel)

      'ImgDwnldAPI.GetStatus aggregiert die Liste der
      ' übermittelten Seiten zu PG_INITAVAIL und DOC_INITAVAIL
      If Not rs.HasRows Then
        iRet = IsDefs.IStatusCode.PG_LOCALNA
      Else
        iRet = IsDefs.IStatusCode.PG_AVAILABLE
      End If
      rs.Close()
      Return iRet

    Catch ex As Exception
      Return IsDefs.IStatusCode.PG_LOCALNA  ' CHANGE-20071127-LocalCache
    Finally
      m_oFileAccess.ReleaseMutex()
    End Try
  End Function
  Private Sub df_CheckPositions(ByRef bibs As Integer, ByRef dscs As Integer, ByRef clms As Integer, ByRef figs As Integer, ByRef reps As Integer)
    m_oFileAccess.WaitOne()
    Try
      If Not PrepareConnection(False) Then Exit Sub
      '

      Dim bibc As Integer
      Dim dscc As Integer
      Dim clmc As Integer
      Dim figc As Integer
      Dim repc As Integer

      Dim pgno As Integer

      If bibs < 1 Then bibc = bibs Else bibc = -2
      If dscs < 1 Then dscc = dscs Else dscc = -2
      If clms < 1 Then clmc = clms Else clmc = -2
      If figs < 1 Then figc = figs Else figc = -2
      If reps < 1 Then repc = reps Else repc = -2
      Dim sql As String = "select pgno from img_5 where pgno in (" & _
      bibs & "," & dscs & "," & clms & "," & figs & "," & reps & ")"
      Dim rs As RecordSet = m_oDb.GetRecordSet(sql)

      While rs.ReadNext()
        pgno = rs.ValNum("pgno")
        If pgno > 0 Then
          If pgno = bibs Then bibc = bibs
          If pgno = dscs Then dscc = dscs
          If pgno = clms Then clmc = clms
          If pgno = figs Then figc = figs
          If pgno = reps Then repc = reps
        End If
      End While
      rs.Close()

      bibs = bibc : dscs = dscc : clms = clmc : figs = figc : reps = repc

    Catch ex As Exception
      Static cnt As Int32
      '  vbStdError. i.e. file is bad
      If cnt < 3 Then
        cnt += 1
        df_CheckPositions(bibs, dscs, clms, figs, reps)
        cnt -= 1
      End If
    Finally
      m_oFileAccess.ReleaseMutex()
    End Try
  End Sub


  ''' <summary>
  ''' Section start pages come from HandleDoc. The page belongs to the section with the highest
  ''' start not after it: 1 bibs, 2 dscs, 3 clms, 4 figs, 5 rep, and 0 for none or an unknown
  ''' document. Starts below 1 are ignored. E.g. starts 1, 2, 8, 12 and 0 give 3 for pgno 9.
  ''' </summary>
  Public Overrides Function GetPageTyp(ByRef cc As String, ByRef docno As String, ByRef kd As String, ByRef pgno As Integer) As Integer
    Dim bibs As Integer
    Dim dscs As Integer
    Dim clms As Integer
    Dim figs As Integer
    Dim pag As Integer
    Dim rep As Integer

    m_oFileAccess.WaitOne()
    Try
      If Not PrepareConnection(False) Then Return 0

      ' pag is 0, so HandleDoc only reads.
      HandleDoc(cc, docno, kd, pag, bibs, dscs, clms, figs, rep)

      If pag < 1 Then
        Return 0
      End If

      Dim mxp As Integer = 0
      Dim crt As Integer = 0

      If pgno >= bibs And bibs > mxp Then mxp = bibs : crt = IsDefs.IImageTyp.PGT_BIB
      If pgno >= dscs And dscs > mxp Then mxp = dscs : crt = IsDefs.IImageTyp.PGT_DSC
      If pgno >= clms And clms > mxp Then mxp = clms : crt = IsDefs.IImageTyp.PGT_CLM
      If pgno >= figs And figs > mxp Then mxp = figs : crt = IsDefs.IImageTyp.PGT_FIG
      If pgno >= rep And rep > mxp Then mxp = rep : crt = IsDefs.IImageTyp.PGT_REP

      If mxp < 1 Then
        crt = 0
      End If

      Return crt

    Finally
      m_oFileAccess.ReleaseMutex()
    End Try

  End Function
  ''' <summary>
  ''' Three cases. No row with data given inserts the page. Data with non-negative rot and zoom
  ''' updates rot and zoom only. Anything else reads the stored image, rot and zoom into the ByRef
  ''' arguments. Returns whether data holds bytes afterwards.
  ''' </summary>
  Private Function df_HandlePage(ByRef sisid As Integer, ByRef pgno As Integer, ByRef data() As Byte, ByRef lRot As Integer, ByRef lZoom As Integer) As Boolean
    'called from HandlePage

    ' Handles door pushing for page data. SisId is handled
    ' by the "higher level" file
    '
    Static oLeadDllInstance As New sipLeadTools()
    Static bFlushed As Boolean
    Static crtCnt As Integer
    Dim tImg() As Byte = {}
    Dim oIf As New IsTools()

    m_oFileAccess.WaitOne()

    Try
      ' Every 50 inserted pages the connection is closed and reopened below. The counter is
      ' Static, so it is kept per instance.
      If crtCnt >= 50 Then
        Me.Close()
        crtCnt = 0
      End If


      If Not PrepareConnection(False) Then Return False

      ' Load record
      Dim rs As RecordSet
      Dim sql As String
      sql = "select sisid, pgno, img, rot, zoom, vsn from img_5 where sisid=" & _
        sisid & " and pgno=" & pgno
      rs = m_oDb.GetRecordSet(sql)

      If Not rs.HasRows And Not data Is Nothing Then
        ' Update
        rs.AddNew()
        rs.ValNum("sisid") = sisid
        rs.ValNum("pgno") = pgno
        rs.Value("img") = data
        rs.ValNum("rot") = lRot
        rs.ValNum("zoom") = lZoom
        ' vsn holds the insert time as an OLE Automation date number.
        rs.ValNum("vsn") = Now.ToOADate()
        rs.Update()
        crtCnt += 1
      ElseIf oIf.ContainsData(data) And lRot >= 0 And lZoom >= 0 Then
        rs.ValNum("rot") = lRot
        rs.ValNum("zoom") = lZoom
        rs.Update()
      Else
        rs.ReadNext()
        data = rs.Value("img")
        lRot = rs.ValNum("rot")
        lZoom = rs.ValNum("zoom")
      End If

      Try
        rs.Close()
      Catch comEx As System.Runtime.InteropServices.COMException
        Dim m As String = comEx.Message
        MessageBox.MBox(m, MessageBox.SipmboxStyle.vbOKOnly)
      End Try

      Return oIf.ContainsData(data)
    Catch ex As Exception
      Static cnt As Int32
      '  vbStdError. i.e. file is bad
      If cnt < 3 Then
        cnt += 1
        df_HandlePage = df_HandlePage(sisid, pgno, data, lRot, lZoom)
        cnt -= 1
        Exit Function
      Else
        df_HandlePage = False
      End If
    Finally
      m_oFileAccess.ReleaseMutex()
    End Try
  End Function


  'Kann gebraucht werden um die Größe eines Datenfiles zu bestimmen
  Private Sub RegainSize()
    'called from getSize. called from GetFreeDataFIle. called from ControlFile
    Dim myFile As New FileTools()
    ' Oracle reports size 0. Bytes become KB through / and are rounded when stored in the Long,
    ' e.g. 1,500 bytes gives 1. Zero and negative values are left as read.
    If IxsaLix.Data.Database.Connector.IsOraConnection(m_DbFile) Then
      m_CrtSize = 0
      Return
    End If
    m_CrtSize = myFile.GetFileSize(m_DbFile)
    If m_CrtSize > 0 Then
      m_CrtSize = m_CrtSize / 1024
    End If
  End Sub

  ''' <summary>
  ''' Oracle is always CO_YES. Otherwise the size is checked at most every 120 s, or when forced. At
  ''' or above m_MaxSize gives CO_FULL, with m_MaxSize 0 meaning no limit. A negative size gives
  ''' CO_BAD, anything else CO_YES.
  ''' </summary>
  Public Overrides Function CacheOkay(Optional ByVal bForce As Boolean = False) As eCacheOkay
    'called from MaintainCache.doMaintain.
    'defined in ImgDwnldCache
    'implemented in ImgDwnldDatafile
    Dim size As Integer
    ' A connect failure means CO_BAD. PrepareConnection sets m_oDb before calling back here, so
    ' this branch doesn't recur.
    If m_oDb Is Nothing Then
      If Not PrepareConnection() Then
        Return eCacheOkay.CO_BAD
      End If
    End If
    If m_oDb.DatabaseType = ConnectionType.CT_ORACLE Then
      m_dfStatus = eCacheOkay.CO_YES
      Return m_dfStatus
    End If
    If (Now() - m_lastDfChk).TotalSeconds > 120 Or bForce Then
      m_lastDfChk = Now()
      Try
        Me.m_oFileAccess.WaitOne()
        size = Me.getSize
      Finally
        Me.m_oFileAccess.ReleaseMutex()
      End Try

      If size >= m_MaxSize And m_MaxSize <> 0 Then
        m_dfStatus = eCacheOkay.CO_FULL
      ElseIf size < 0 Then
        m_dfStatus = eCacheOkay.CO_BAD
      Else
        m_dfStatus = eCacheOkay.CO_YES
      End If
    End If
    Return m_dfStatus
  End Function
End Class
End Namespace
