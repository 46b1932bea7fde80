' Wraps ADO connections to an Access or Excel file through Jet, or to Oracle through OraOLEDB, and
' runs queries, commands and transactions on them. Connect picks the provider from the form of the
' path and records dbPath and isReadOnly. The private cn property hands out one connection per
' managed thread, or one shared connection, and opens new ones on demand against the recorded
' path. Before SQL is sent, ExtractStrings masks quoted literals as #n# tokens, ParseSql or
' ParseSelectAsCommand rewrite the statement, and InsertStrings puts the literals back.
' Transactions share one flag for the whole instance, and the close routines commit pending work
' through the thread-local forced connection before closing.
Option Explicit On

Imports ADODB
Imports DataBase.Common
Imports Microsoft.VisualBasic
Imports System.Runtime.InteropServices
Imports System.Threading
Imports System.Windows.Forms

Namespace Common
<ComVisible(False)> Public Class DbConnect

  ''' <summary>
  ''' Connections keyed by getThreadId; cn reads and inserts entries while holding SyncLock on this
  ''' dictionary.
  ''' </summary>
  Private m_oThrdDb As New Dictionary(Of Integer, ADODB.Connection)
  Private m_oForceCn As Connection
  ''' <summary>
  ''' Read first by cn; set only while CloseThis or CloseCn commit and close one specific
  ''' connection, then reset to Nothing.
  ''' </summary>
  Private m_oForceTl As New ThreadLocal(Of Connection)
  ''' <summary>
  ''' True means every thread shares the connection stored under key 0.
  ''' </summary>
  Private m_bSingleCn As Boolean = False

  Public actDbType As DbType
  ''' <summary>
  ''' Last path opened successfully; cn uses it to open connections for new threads, and Connect
  ''' compares against it.
  ''' </summary>
  Public dbPath As String = ""
  Public isReadOnly As Boolean = False

  Private dbPw As String
  Private fetchComplete As Boolean
  ''' <summary>
  ''' One flag for the whole instance, not one per connection; CommitTrans and RollbackTrans do
  ''' nothing while it is False.
  ''' </summary>
  Private transActive As Boolean
  Private lngMgr As Object = Nothing

  Public Sub New(inLanguageManager As Object)
    Init(inLanguageManager)
  End Sub
  Public Sub New()
    Init(Nothing)
  End Sub
  Public Sub Init(inLanguageManager As Object)
    dbPw = GetDbPw()
    ' Only the text "true", in any case, enables per-thread connections; a missing or different
    ' value keeps one shared connection.
    If INavOptions.GetOptValStr("ConnectionPerThread", "").ToLower = "true" Then
      m_bSingleCn = False
    Else
      m_bSingleCn = True
    End If
    lngMgr = inLanguageManager
  End Sub

  ''' <summary>
  ''' Returns an empty string when no language manager was given; otherwise the late-bound getTxt
  ''' call supplies the text.
  ''' </summary>
  Private Function GetText(inId As String) As String
    Dim objOut As String = ""
    If Not lngMgr Is Nothing Then
      objOut = lngMgr.getTxt(inId)
    End If
    Return objOut
  End Function

  ''' <summary>
  ''' Checks the thread's forced connection first, then the dictionary entry for getThreadId, and
  ''' finally creates a new Connection under that key.
  ''' </summary>
  Private ReadOnly Property cn() As Connection
    Get

      Dim x As Connection = Nothing

      ' CloseThis and CloseCn set this thread's forced connection so that CommitTrans acts on the
      ' connection being closed.
      If Not m_oForceTl.Value Is Nothing Then
        Return m_oForceTl.Value
      End If


      SyncLock m_oThrdDb
      m_oThrdDb.TryGetValue(getThreadId, x)

      If x Is Nothing Then
        x = New Connection
        m_oThrdDb(getThreadId) = x
        ' Connect re-enters cn on the same thread, which SyncLock allows. The new entry is already
        ' stored, so Connect opens x itself with messages suppressed. With an empty dbPath the
        ' connection stays closed.
        If dbPath.Length > 0 Then
          Connect(dbPath, isReadOnly, True)
        End If
      End If
      End SyncLock

      Return x

    End Get
  End Property


  Private Function getThreadId() As Integer
    ' Example: with m_bSingleCn True, threads 5 and 9 both get key 0 and so one connection;
    ' otherwise they get keys 5 and 9.
    If m_bSingleCn Then
      Return 0
    Else
      Return Thread.CurrentThread.ManagedThreadId
    End If
  End Function

  Private Sub CloseThis()
    On Error Resume Next
    ' CommitTrans reads cn, so forcing cn to this connection makes the commit happen on exactly
    ' the connection being closed.
    m_oForceTl.Value = cn
    If cn.State <> 0 Then
      CommitTrans()
      cn.Close()
    End If
    m_oForceTl.Value = Nothing
  End Sub

  Public Sub CloseCn()

    On Error Resume Next
    Dim dbEntry As Connection
    ' Each open connection gets any pending transaction committed and is then closed; entries stay
    ' in the dictionary as closed objects.
    For Each dbEntry In m_oThrdDb.Values
      m_oForceTl.Value = dbEntry
      If dbEntry.State <> 0 Then
        CommitTrans()
        dbEntry.Close()
      End If
      m_oForceTl.Value = Nothing
    Next

  End Sub

  Public Function Connect(ByVal iDbPath As String, Optional bReadOnly As Boolean = False, Optional noMsg As Boolean = False) As Boolean
    Dim dbMsg As String = ""
    Dim conStr As String
    Dim usrPw As String = ""
    Dim serverName As String = ""
    Dim usrName As String = ""

    ' A blank path returns False without touching the current connections.
    If String.IsNullOrEmpty(iDbPath.Trim) Then Return False

    Try
      ' Any path with a "/" followed later by an "@" is taken as Oracle credentials.
      If GetOraDbInfo(iDbPath, usrName, usrPw, serverName) Then
        ' GetOraDbInfo fills usrPw with the part between / and @ and serverName with the part
        ' after @.
        conStr = "Provider=OraOLEDB.ORACLE;Password=" & usrPw & ";User ID=" & usrName & ";Data Source=" & serverName
        actDbType = DbType.oracle
      ElseIf LCase(Right(iDbPath, 4)).Equals(".xls") Then
        ' Paths ending in .xls, in any case, open through Jet as a workbook; all other paths open
        ' as an Access database with the GetDbPw password.
        conStr = "Provider=Microsoft.Jet.OLEDB.4.0;" & _
                 "Persist Security Info=False;Data Source=" & iDbPath & _
                 ";Jet OLEDB:Database Password=" & dbPw & _
                 ";Extended Properties=Excel 5.0;"
        actDbType = DbType.excel
      Else
        conStr = "Provider=Microsoft.Jet.OLEDB.4.0;Persist Security Info=False;Data Source=" & iDbPath & ";Jet OLEDB:Database Password=" & dbPw & ";"
        actDbType = DbType.access
      End If


      ' When the path or the mode changes, every connection is closed and other threads' entries
      ' are dropped, so their next cn access opens the new database. The caller's Connection
      ' object is kept for the Open below.
      If (dbPath <> iDbPath) Or (isReadOnly <> bReadOnly) Then
        SyncLock m_oThrdDb
          CloseCn()
          Dim ownCn As Connection = Nothing
          m_oThrdDb.TryGetValue(getThreadId, ownCn)
          m_oThrdDb.Clear()
          If Not ownCn Is Nothing Then m_oThrdDb(getThreadId) = ownCn
        End SyncLock
      Else
        ' For the same database and mode, only this thread's connection is committed and closed
        ' before it is reopened.
        CloseThis()
      End If

      cn.Open(conStr)
      If actDbType = DbType.access Then
        ' Set only for Access connections, to ask Jet for synchronous commits; Excel and Oracle
        ' keep the provider defaults.
        cn.Properties.Item("Jet OLEDB:Transaction Commit Mode").Value = 1
        cn.Properties.Item("Jet OLEDB:User Commit Sync").Value = True
        cn.Properties.Item("Jet OLEDB:Implicit Commit Sync").Value = True
      End If
      ' These fields change only after a successful Open, so a failed Connect leaves the previous
      ' values in place.
      dbPath = iDbPath
      isReadOnly = bReadOnly
      Connect = True

    Catch ex As Exception

      If Not noMsg Then
        Dim s As String = Err.Description
        ' The database password is masked before the text is shown; with noMsg set, a failure only
        ' returns False.
        s = Replace(s, dbPw, "*")
        MsgBox("Connect Failed; " & vbNewLine & "Database: " & iDbPath & vbNewLine & "Errormessage: " & vbNewLine & s)
      End If
      Return False
    End Try

  End Function

  Enum DbType As Integer
    access = 1
    oracle = 2
    excel = 3
  End Enum


  ''' <summary>
  ''' Returns Nothing for a write request on a read-only connection or on any error, and errNo then
  ''' carries the error number.
  ''' </summary>
  Public Function GetRs(ByVal sqlcmd As String, _
                        Optional ByVal asWrite As Boolean = False, _
                        Optional ByVal cacheSize As Integer = 0, _
                        Optional ByVal asyncExec As Boolean = False, _
                        Optional ByRef errNo As Integer = 0, _
                        Optional ByVal hideError As Boolean = False, _
                        Optional isBatch As Boolean = False) As SipRecordset

    ' A Static local, kept per instance across calls, that limits the reconnect retries in the
    ' Catch block.
    Static restoreCounter As Long = 0


    If asWrite And isReadOnly Then Return Nothing

    Dim rs = New Recordset
    Dim s As String
    Dim execMode As Integer

    errNo = 0
    Try

      If actDbType = DbType.oracle Then sqlcmd = ParseSql(sqlcmd)
      ' A command with no space is treated as a table name; for example, "Orders" becomes "Select
      ' * from Orders".
      If (InStr(sqlcmd, " ") <= 0) Then
        sqlcmd = "Select * from " & sqlcmd
      End If

      rs.CursorLocation = CursorLocationEnum.adUseClient
      If cacheSize <> 0 Then rs.CacheSize = cacheSize

      If asyncExec Then
        'Im synchronen Teil die ersten Daten holen
        rs.MaxRecords = 1000
        fetchComplete = False
        'Async Mode
        execMode = &H10 Or &H20
      Else
        execMode = 0
      End If

      If asWrite Then
        ' Batch-optimistic locking holds changes until a batch update; plain optimistic locking
        ' writes row by row.
        If isBatch Then
          rs.Open(sqlcmd, cn, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockBatchOptimistic, execMode)
        Else
          rs.Open(sqlcmd, cn, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockOptimistic, execMode)
        End If
      Else
        rs.Open(sqlcmd, cn, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockReadOnly, execMode)
      End If

      'While Asyncronous fetching is active, wait
      If asyncExec Then
        ' Polls every 500 ms until the recordset is neither executing nor fetching, with no
        ' timeout.
        While Not fetchComplete
          Thread.Sleep(500)
          fetchComplete = (rs.State And (ObjectStateEnum.adStateExecuting Or ObjectStateEnum.adStateFetching)) = 0
        End While
      End If

      Return New SipRecordset(rs)

    Catch ex As Exception

      ' On this error number the Jet caches are refreshed and the call is repeated. Retries are
      ' allowed while restoreCounter is at most 4, so there are at most five nested retries before
      ' errNo reports the failure.
      If Err.Number = -2147467259 Then
        Thread.Sleep(40)
        UpdateCn()
        If restoreCounter <= 4 Then
          restoreCounter = restoreCounter + 1
          Dim rsb As SipRecordset = GetRs(sqlcmd, asWrite, cacheSize, asyncExec, errNo, hideError, isBatch)
          restoreCounter = restoreCounter - 1
          Return rsb
        End If
      End If

      s = Err.Description
      errNo = Err.Number
      Return Nothing

    End Try
  End Function

  ''' <summary>
  ''' Returns ADO's count of affected records, or -1 on any exception; non-Oracle SQL goes through
  ''' ParseSelectAsCommand unless bNoParse is set.
  ''' </summary>
  Public Function Execute(ByVal sqlcmd As String, Optional uncriticalExec As Boolean = False, Optional bNoParse As Boolean = False) As Integer
    Dim recEff As Integer
    Try

      If Not bNoParse Then
        If actDbType = DbType.oracle Then
          sqlcmd = ParseSql(sqlcmd)
        Else
          sqlcmd = ParseSelectAsCommand(sqlcmd)
        End If
      End If

      cn.Execute(sqlcmd, recEff)
      Return recEff
    Catch ex As System.Exception

      Return -1

    End Try
  End Function

  ''' <summary>
  ''' Retries every 200 ms until success or until the total wait passes mSec. With mSec 0 the limit
  ''' is 10000, so the 51st failure ends the loop (51 × 200 = 10200). Non-Oracle SQL is sent
  ''' unchanged.
  ''' </summary>
  Public Function ExecuteDelay(sqlCmd As String, Optional mSec As Long = 0, Optional ByRef recEffected As Long = 0, Optional noMsg As Boolean = False, Optional ByRef outErrorMessage As String = "") As Boolean
    Dim retryCount As Long
    If mSec = 0 Then
      mSec = 10000
    End If
    Dim retVal As Boolean = True
    If actDbType = DbType.oracle Then sqlCmd = ParseSql(sqlCmd)

    On Error Resume Next
    While retVal
      ' Clearing the error before each try lets the check below see only this attempt under On
      ' Error Resume Next.
      Err.Number = 0
      cn.Execute(sqlCmd, recEffected)
      If Err.Number = 0 Then
        ExecuteDelay = True
        Exit Function
      Else
        retVal = True
        retryCount += 200
        If retryCount > mSec Then
          ExecuteDelay = False
          outErrorMessage = Err.Description
          If Not noMsg Then
            MsgBox(GetText(374) & vbNewLine & Err.Description, MsgBoxStyle.Information)
          End If
          Exit Function
        End If
      End If
      Threading.Thread.Sleep(200)
    End While
    If Not noMsg Then
      MsgBox(GetText(374) & vbNewLine & Err.Description, MsgBoxStyle.Information)
    End If
    outErrorMessage = Err.Description
  End Function

  Public Function BeginTrans() As Boolean
    Try
      cn.BeginTrans()
      transActive = True
      Return True
    Catch ex As System.Exception
      MsgBox("dbConnect:BeginTrans Error: " & Err.Description)
      Return False
    End Try
  End Function

  Public Function CommitTrans() As Boolean
    ' Returns False without calling the provider unless BeginTrans set the flag.
    If Not transActive Then Return False
    Try
      cn.CommitTrans()
      transActive = False
      Return True
    Catch ex As System.Exception
      MsgBox("dbConnect:CommitTrans Error: " & Err.Description)
      Return False
    End Try
  End Function

  Public Function RollbackTrans() As Boolean
    If Not transActive Then Return False
    Try
      cn.RollbackTrans()
      transActive = False
      Return True
    Catch ex As System.Exception
      MsgBox("dbConnect:Rollback Error: " & Err.Description)
      Return False
    End Try
  End Function

  ''' <summary>
  ''' Converts Access-style SQL to Oracle syntax; the literals are masked first, so lowercasing and
  ''' keyword swaps leave quoted text as it is.
  ''' </summary>
  Private Function ParseSql(ByVal sqlcmd As String) As String

    Dim xPrefix As String
    Dim xString As String
    Dim i As Integer
    Dim sStrings As String()

    sStrings = Nothing
    ' Double quotes become single quotes so that ExtractStrings masks both kinds of literal.
    sqlcmd = Replace(sqlcmd, Chr(34), "'")
    ExtractStrings(sqlcmd, sqlcmd, sStrings)
    sqlcmd = sqlcmd.ToLower
    ' Padding lets the space-delimited patterns below match; for example, "format(x" becomes "
    ' format ( x" and then " to_char ( x". A keyword at the very start or end is not matched.
    sqlcmd = sqlcmd.Replace("(", " ( ")
    sqlcmd = sqlcmd.Replace(")", " ) ")
    sqlcmd = sqlcmd.Replace(",", " , ")

    sqlcmd = Replace(sqlcmd, " format ", " to_char ")
    sqlcmd = Replace(sqlcmd, "[", "")
    sqlcmd = Replace(sqlcmd, "]", "")
    sqlcmd = Replace(sqlcmd, " now ", " sysdate ")
    sqlcmd = Replace(sqlcmd, "hhnss", "HH24MISS")

    sqlcmd = Replace(sqlcmd, " long ", " number ")
    sqlcmd = sqlcmd.Replace(" char ", " varchar2 ")
    sqlcmd = Replace(sqlcmd, " len ", " length ")

    ' 1. Analyse SQL
    ' a. Prefix/String
    ' b. "as "-Fix
    '(i) Prefix

    If InStr(1, sqlcmd, "create") <> 0 Then
      ' For statements that contain "create", the prefix runs through the first " as" and is kept.
      ' For example, "create table t as select a as b from c" keeps "create table t as", and the
      ' rest becomes " select a b from c".
      i = InStr(1, sqlcmd, " as ", CompareMethod.Text) + 2
    Else
      i = 1
    End If

    xPrefix = Mid(sqlcmd, 1, i)
    xString = Mid(sqlcmd, i + 1)

    ' (ii) fix prefix (from .. as)
    xString = Replace(xString, " as ", " ")

    sqlcmd = xPrefix & xString

    ' Literals come back only after every rewrite, so they keep their original case.
    InsertStrings(sqlcmd, sStrings, sqlcmd)

    Return sqlcmd

  End Function

  ''' <summary>
  ''' Skipped for Oracle. For Jet, all connections are closed, the file is compacted, and the same
  ''' path and mode are reopened, with a message if reopening fails.
  ''' </summary>
  Public Sub Compress()

    If isOra() Then Exit Sub

    CloseCn()
    CompressDb(dbPath, GetDbPw)
    Connect(dbPath, isReadOnly)

  End Sub


  ''' <summary>
  ''' Returns True only when the compacted copy replaces the original; each early exit returns
  ''' False, and all of them show a message except the empty-path exit.
  ''' </summary>
  Protected Function CompressDb(ByRef dbPath As String, Optional ByRef pw As String = "") As Boolean
    Dim pFilNam As String = ""
    Dim pPath As String = ""
    Dim tmpFil1 As String
    Dim tmpFil2 As String
    Dim tmpPw As String = ""
    Dim dbEngine As Object
    Dim fil As New FileTools

    If Len(pw) > 0 Then
      tmpPw = pw
    End If

    'DB-File ist nicht definiert
    If (Len(dbPath) = 0) Then
      Exit Function
    End If

    fil.SplitFilePath(dbPath, pFilNam, pPath)

    ' Drops the last five characters of the name SplitFilePath returns; for example, "stock.accdb"
    ' gives "stock#1.tmp" and "stock#2.tmp".
    tmpFil1 = pPath & Left(pFilNam, Len(pFilNam) - 5) & "#1.tmp"
    tmpFil2 = pPath & Left(pFilNam, Len(pFilNam) - 5) & "#2.tmp"

    ' Temp files left from an earlier run must be deletable, otherwise compaction stops before the
    ' database is touched.
    If Not fil.KillFile(tmpFil1) Then
      MessageBox.Show(GetText(2089), "", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
      Exit Function
    End If

    If Not fil.KillFile(tmpFil2) Then
      MessageBox.Show(GetText(2089), "", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
      Exit Function
    End If

    'Compacten
    On Error Resume Next
    Err.Clear()
    dbEngine = CreateObject("DAO.DBEngine.36")
    ' Compacts into tmpFil1 and leaves the original untouched on failure; error 3356 gets its own
    ' message text.
    dbEngine.CompactDatabase(dbPath, tmpFil1, , , ";pwd=" & tmpPw)

    If Err.Number > 0 Then
      If Err.Number = 3356 Then
        MessageBox.Show(GetText(2090), "", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
        Exit Function
      Else
        MessageBox.Show(GetText(2091) & Err.Description, "", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
        Exit Function
      End If
    End If

    'Original umbenennen
    Err.Clear()
    ' The original moves to tmpFil2, the compacted copy takes its name, and then tmpFil2 is
    ' deleted. If the second rename fails, the original is renamed back.
    Rename(dbPath, tmpFil2)
    If Err.Number > 0 Then
      Kill(tmpFil1)
      MessageBox.Show(GetText(2092) & Err.Description, "", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
      Exit Function
    End If

    Rename(tmpFil1, dbPath)
    If Err.Number > 0 Then
      MessageBox.Show(GetText(2092) & Err.Description, "", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
      Rename(tmpFil2, dbPath)
      Exit Function
    End If

    fil.KillFile(tmpFil2)

    Return True

  End Function

  ''' <summary>
  ''' Turns "create table X as select … from …" into Jet's "select … into X from …". Other
  ''' statements come back lowercased outside their literals, and any exception returns the input
  ''' unchanged.
  ''' </summary>
  Private Function ParseSelectAsCommand(ByVal sqlcmd As String) As String

    Dim fromp As Integer
    Dim tabNme As String
    Dim intoPart As String
    Dim fromPart As String

    Dim selectp As Integer
    Dim sStrings As String()

    Dim fnl As String

    Try

      sStrings = Nothing
      fnl = sqlcmd


      'String-Literale extrahieren
      ExtractStrings(fnl, fnl, sStrings)

      fnl = fnl.ToLower

      If InStr(1, fnl, "create table ") > 0 And InStr(1, fnl, " as ") > 0 Then
        fnl = Replace(fnl, Chr(13) & Chr(10), " ")
        fnl = Replace(fnl, Chr(10) & Chr(13), " ")
        fnl = Replace(fnl, Chr(13) & Chr(10), " ")
        fnl = Replace(fnl, Chr(10), " ")
        fnl = Replace(fnl, Chr(13), " ")

        ' Example: "create table t2 as select a from t1" gives fromPart "select a ", tabNme "t2"
        ' and intoPart " from t1", so the result is "select a  into t2  from t1".
        fromPart = Mid(fnl, InStr(1, fnl, " as ") + 4)
        selectp = InStr(1, fnl, "create table ") + 13
        fromp = InStr(selectp, fnl, " ")
        ' The table name is cut from the original sqlcmd, keeping its case, at positions measured
        ' in fnl.
        tabNme = Mid(sqlcmd, selectp, fromp - selectp)

        intoPart = Mid(fromPart, InStr(1, fromPart, " from "))
        fromPart = Mid(fromPart, 1, InStr(1, fromPart, " from "))
        fnl = fromPart & " into " & tabNme & " " & intoPart
      End If

      InsertStrings(fnl, sStrings, fnl)

      Return fnl

    Catch ex As Exception
      Return sqlcmd
    End Try

  End Function

  ''' <summary>
  ''' Replaces each quoted literal, quotes included, with #0#, #1#, … in order and returns how many
  ''' there are. For example, "x = 'a' and y = 'b'" becomes "x = #0# and y = #1#" with sStrings
  ''' {"'a'", "'b'"}.
  ''' </summary>
  Private Function ExtractStrings(ByVal sSql As String, ByRef sNewSql As String, ByRef sStrings() As String) As Integer
    Dim iPosFrom As Integer = 0, iPosTo As Integer = 0, iCounter As Integer = 0
    Dim log As New iNavTools

    iPosFrom = sSql.IndexOf("'", iPosFrom) + 1
    While iPosFrom > 1
      iCounter += 1
      iPosFrom = sSql.IndexOf("'", iPosFrom) + 1
    End While
    ' iPosTo is still 0 here, so every odd quote count throws and the caller's error handling
    ' takes over.
    If (iCounter Mod 2) <> 0 Then
      If Not iPosTo > 0 Then
        log.LogStack("Invalid sql string, string literal not closed")
        Throw New InvalidOperationException("Invalid sql string, string literal not closed")
      End If
    End If

    iCounter = CInt(iCounter / 2)
    sNewSql = sSql
    If iCounter > 0 Then
      ReDim sStrings(iCounter - 1)
      iCounter = 0
      While sNewSql.Contains("'")
        iPosFrom = sNewSql.IndexOf("'")
        iPosTo = sNewSql.IndexOf("'", iPosFrom + 1)
        Dim stri As String = sNewSql.Substring(iPosFrom, iPosTo - iPosFrom + 1)
        sNewSql = sNewSql.Remove(iPosFrom, iPosTo - iPosFrom + 1)
        sNewSql = sNewSql.Insert(iPosFrom, "#" + iCounter.ToString() + "#")
        sStrings(iCounter) = stri
        iCounter += 1
      End While
    Else
      sStrings = Nothing
    End If
    Return iCounter
  End Function

  ''' <summary>
  ''' Replaces each #n# with literal n and returns sStrings.Length, or 0 when sStrings is Nothing.
  ''' </summary>
  Private Function InsertStrings(ByVal sSql As String, ByVal sStrings() As String, ByRef sNewSql As String) As Integer
    sNewSql = sSql
    Dim iCounter As Integer
    If Not sStrings Is Nothing Then
      For iCounter = 0 To sStrings.Length - 1
        sNewSql = sNewSql.Replace("#" + iCounter.ToString() + "#", sStrings(iCounter))
      Next
    End If
    Return iCounter
  End Function

  ''' <summary>
  ''' Needs no connection. An "@" before the "/" gives Mid a negative length, which throws, so the
  ''' function returns False.
  ''' </summary>
  Public Shared Function GetOraDbInfo(ByVal sConnStr As String, ByRef usr As String, ByRef pw As String, ByRef dbNme As String) As Boolean
    Try
      Dim pwDelim As Integer
      Dim srvDelim As Integer
      'Connection-String aufsplitten: usr/pw@dbName
      pwDelim = InStr(sConnStr, "/")
      srvDelim = InStr(sConnStr, "@")
      If pwDelim = 0 Or srvDelim = 0 Then Return False
      usr = Mid(sConnStr, 1, pwDelim - 1)
      pw = Mid(sConnStr, pwDelim + 1, srvDelim - pwDelim - 1)
      dbNme = Mid(sConnStr, srvDelim + 1)
      Return True
    Catch ex As System.Exception
      Return False
    End Try
  End Function

  ''' <summary>
  ''' Selects a column that does not exist: an existing table fails on the column instead. Only the
  ''' provider's missing-table error returns False; success or any other COM error returns True.
  ''' </summary>
  Public Function tableExists(ByVal sTabName As String) As Boolean
    Dim recEff As Integer
    Dim s As String = "select DOESNOTEXIST " & _
                "from " & sTabName

    Try
      If actDbType = DbType.oracle Then
        s = ParseSql(s)
      Else
        s = ParseSelectAsCommand(s)
      End If
      cn.Execute(s, recEff)
      Return True
    Catch e As COMException
      If actDbType = DbType.oracle Then
        If (e.Message.Contains("ORA-00942")) Then
          Return False
        Else
          Return True
        End If
      Else
        If (e.ErrorCode = -2147217865) Then
          Return False
        Else
          Return True
        End If
      End If
    End Try

  End Function

  ''' <summary>
  ''' Decides from the form of dbPath alone, not from actDbType.
  ''' </summary>
  Public Function isOra() As Boolean
    Return isOra(dbPath)
  End Function

  Public Shared Function isOra(path As String) As Boolean
    Dim usr As String = ""
    Dim pw As String = ""
    Dim dbNme As String = ""

    If GetOraDbInfo(path, usr, pw, dbNme) Then
      Return True
    End If

    Return False
  End Function

  ''' <summary>
  ''' Returns a fixed string that Connect uses as the Jet database password and Compress uses as the
  ''' compaction password.
  ''' </summary>
  Public Function GetDbPw() As String
    Dim dbPw As String = ""
    Dim c As String

    c = "DB_PASSWORD_PLACEHOLDER" : dbPw &= c

    Return dbPw
  End Function

  ''' <summary>
  ''' Refreshes each stored connection's Jet read cache through JRO so that writes from other
  ''' connections become visible; failures are ignored. GetRs calls it before retrying.
  ''' </summary>
  Public Sub UpdateCn()

    Try
      Dim jet As Object = CreateObject("JRO.JetEngine")
      For Each x As ADODB.Connection In m_oThrdDb.Values
        jet.RefreshCache(x)
      Next
    Catch ex As System.Exception
    End Try

  End Sub


End Class
End Namespace
