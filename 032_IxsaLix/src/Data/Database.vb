Imports System.Runtime.InteropServices
Imports System.Data.SQLite
Imports System.IO
Imports System.Data.OleDb
Imports System.Data.Common
Imports System.Threading
Imports System.Windows.Forms

Imports IxsaLix.Diagnostics


Namespace Data

    ''' <summary>
    ''' Container for the data-access types. A Connector opens a SipConnection, either its own or
    ''' one shared through the Glob.DbConnections registry, and runs SQL on it. RecordSet holds
    ''' query results in memory and writes them back through a data adapter. PrimaryKeyCollection
    ''' filters duplicates during bulk inserts, and XMLToDatabase loads an XML document into tables
    ''' inside one transaction.
    ''' </summary>
    <ComVisible(False)> Public Class Database

        ''' <summary>
        ''' Each call gives a separate Connector; sharing of the underlying connection only happens
        ''' later, when Connect finds the same path already registered.
        ''' </summary>
        Function GetNewConnection() As Connector
            Return New Connector
        End Function

        ''' <summary>
        ''' Registry entry pairing a SipConnection with the path string it was registered under.
        ''' GetByPath compares this string, not the path the SipConnection stores itself.
        ''' </summary>
        Public Class ConnectionListType
            Public Path As String = ""
            Public Connection As SipConnection = Nothing

            Public Sub New(ByVal inConnection As SipConnection, ByVal inPath As String)
                Connection = inConnection
                Path = inPath
            End Sub
        End Class

        ''' <summary>
        ''' Keyed by a Connector's unique key. Several keys can point at the same SipConnection when
        ''' connectors opened the same path, which is how Connector.Close decides whether the
        ''' connection is still in use by someone else.
        ''' </summary>
        <ComVisible(False)> Public Class ConnectionList
            Inherits Dictionary(Of Integer, ConnectionListType)

            ''' <summary>
            ''' True exactly when GetByPath finds an entry, so it follows the same trimmed,
            ''' case-insensitive matching.
            ''' </summary>
            Public Function ContainsPath(ByVal inPath As String) As Boolean
                If Me.GetByPath(inPath) Is Nothing Then
                    Return False
                Else
                    Return True
                End If
            End Function

            ''' <summary>
            ''' Linear scan over all entries comparing trimmed, lower-cased paths, so " C:\Data\A.DB
            ''' " matches "c:\data\a.db". The first match in dictionary enumeration order wins;
            ''' Nothing means no connector has the path registered.
            ''' </summary>
            Public Function GetByPath(ByVal inPath As String) As ConnectionListType
                For Each CnnListType As ConnectionListType In Me.Values
                    If CnnListType.Path.Trim.ToLower.Equals(inPath.Trim.ToLower) Then Return CnnListType
                Next
                Return Nothing
            End Function
        End Class

        ''' <summary>
        ''' Connection handle used by the rest of the code. It holds one SipConnection, an optional
        ''' current transaction, and a flag choosing between a private connection and one shared
        ''' with other connectors through Glob.DbConnections.
        ''' </summary>
        Public Class Connector
            ''' <summary>
            ''' Key under which this connector registers in Glob.DbConnections; it is chosen in the
            ''' constructor and never changes.
            ''' </summary>
            Private meUniqueKey As Integer = 0
            Private meConnection As SipConnection = Nothing
            ''' <summary>
            ''' Set by BeginTransaction and attached to every command and recordset created
            ''' afterwards until Commit or Rollback clears it.
            ''' </summary>
            Private meTransaction As DbTransaction
            Private meUseOpenedConnections As Boolean = True

            ''' <summary>
            ''' Starts from Glob.UniqKey.GetNew and steps upward past keys already in
            ''' Glob.DbConnections. Registration happens only in Connect, so the key is free at
            ''' construction time but not reserved.
            ''' </summary>
            Sub New()
                meUniqueKey = Glob.UniqKey.GetNew
                Do While Glob.DbConnections.ContainsKey(meUniqueKey)
                    meUniqueKey += 1
                Loop
            End Sub

            ReadOnly Property Connection() As SipConnection
                Get
                    Return meConnection
                End Get
            End Property

            ''' <summary>
            ''' Opens with an empty password and not read-only.
            ''' </summary>
            Function Connect(ByVal inDatabasePath As String) As Boolean
                Return Connect(inDatabasePath, False)
            End Function

            Function Connect(ByVal inDatabasePath As String, ByVal bReadOnly As Boolean) As Boolean
                Return Connect(inDatabasePath, "", bReadOnly, Nothing)
            End Function

            ''' <summary>
            ''' Same as above but passes the failure exception back to the caller.
            ''' </summary>
            Function Connect(ByVal inDatabasePath As String, ByRef outEx As Exception) As Boolean
                Return Connect(inDatabasePath, "", False, outEx)
            End Function

            Function CreateDb(ByVal inDatabasePath As String) As Boolean
                Return CreateDb(inDatabasePath, "")
            End Function

            ''' <summary>
            ''' Creates a new SQLite file and keeps the resulting connection as this connector's
            ''' own; it is not entered in Glob.DbConnections.
            ''' </summary>
            Function CreateDb(ByVal inDatabasePath As String, ByVal pw As String) As Boolean
                meConnection = New SipConnection
                Return meConnection.CreateDb(inDatabasePath, pw)
            End Function

            ''' <summary>
            ''' Returns True when a connection for the path is available afterwards. With sharing
            ''' on, an already registered path is reused as is, so password and read-only arguments
            ''' are ignored in that case and no Open happens. Otherwise a new SipConnection is
            ''' opened and, only on success, registered under this connector's key. With sharing off
            ''' the connection stays private and unregistered. Exceptions are reported, placed in
            ''' outEx and turn into False; an Open failure leaves outEx as Open set it.
            ''' </summary>
            Function Connect(ByVal inDatabasePath As String, ByVal inPw As String, ByVal bReadOnly As Boolean, ByRef outEx As Exception) As Boolean
                Dim bSuccess As Boolean = False
                ' Trimmed so the path registered here matches GetByPath's trimmed comparison.
                inDatabasePath = inDatabasePath.Trim
                Try
                    ' A transaction belongs to the old connection, so it is rolled back before the
                    ' connection is swapped or closed.
                    RollbackTransaction()
                    If UseOpenedConnections Then
                        If Glob.DbConnections.ContainsPath(inDatabasePath) Then
                            Dim sharedCnn As SipConnection = Glob.DbConnections.GetByPath(inDatabasePath).Connection
                            ' Skipped when the shared connection is already ours, because Close
                            ' would drop our registration and might close the very connection we
                            ' are about to reuse.
                            If Not sharedCnn Is meConnection Then Close()
                            meConnection = sharedCnn
                            ' Dictionary.Add throws on an existing key, so any earlier entry for
                            ' this connector is removed first.
                            If Glob.DbConnections.ContainsKey(meUniqueKey) Then Glob.DbConnections.Remove(meUniqueKey)
                            Glob.DbConnections.Add(meUniqueKey, New ConnectionListType(meConnection, inDatabasePath))
                            Return True
                        End If
                        Close()
                        meConnection = New SipConnection
                        bSuccess = meConnection.Open(inDatabasePath, inPw, bReadOnly, outEx)
                        ' On failure nothing is registered and the connector keeps the unopened
                        ' SipConnection; the method returns False.
                        If Not bSuccess Then Exit Try
                        If Glob.DbConnections.ContainsKey(meUniqueKey) Then Glob.DbConnections.Remove(meUniqueKey)
                        Glob.DbConnections.Add(meUniqueKey, New ConnectionListType(meConnection, inDatabasePath))
                    Else
                        Close()
                        meConnection = New SipConnection
                        bSuccess = meConnection.Open(inDatabasePath, inPw, bReadOnly, outEx)
                    End If
                Catch ex As Exception
                    ErrorReporting.ReportError(ex)
                    outEx = ex
                    Return False
                End Try
                Return bSuccess
            End Function

            ReadOnly Property DatabasePassword() As String
                Get
                    Return meConnection.DatabasePassword
                End Get
            End Property

            ''' <summary>
            ''' Changes the password of the open connection; SipConnection.SetPassword only succeeds
            ''' for SQLite connections.
            ''' </summary>
            Function SetPassword(ByVal pw As String) As Boolean
                Return meConnection.SetPassword(pw)
            End Function

            ''' <summary>
            ''' Works on a database that need not be open here, using the old password to get in.
            ''' </summary>
            Shared Function SetPassword(ByVal inDatabasePath As String, ByVal oldPw As String, ByVal newPw As String) As Boolean

                Return SipConnection.SetPassword(inDatabasePath, oldPw, newPw)
            End Function

            ''' <summary>
            ''' Attaches a second SQLite file under a name on the base database's connection. It
            ''' reconnects first when there is no connection, it is not open, or it points at a
            ''' different path (compared trimmed and case-insensitive). Because Connect may hand
            ''' back a shared connection, the attachment then applies to every connector using that
            ''' connection. Any exception is reported and gives False.
            ''' </summary>
            Function AttachDb(ByVal baseDbPath As String, ByVal attachDbPath As String, ByVal attachDbName As String) As Boolean
                Try
                    Dim bReconnect As Boolean = False
                    If meConnection Is Nothing Then
                        bReconnect = True
                    Else
                        If meConnection.State <> ConnectionState.Open Then bReconnect = True
                        If meConnection.DatabasePath.ToLower.Trim <> baseDbPath.ToLower.Trim Then bReconnect = True
                    End If
                    If bReconnect Then
                        If Connect(baseDbPath) Then
                            ' A trailing dot is dropped from the alias, so "arch." attaches as
                            ' "arch".
                            If attachDbName.Substring(attachDbName.Length - 1, 1) = "." Then attachDbName = attachDbName.Substring(0, attachDbName.Length - 1)
                            Return meConnection.AttachDb(attachDbPath, attachDbName)
                        Else
                            Return False
                        End If
                    Else
                        If attachDbName.Substring(attachDbName.Length - 1, 1) = "." Then attachDbName = attachDbName.Substring(0, attachDbName.Length - 1)
                        Return meConnection.AttachDb(attachDbPath, attachDbName)
                    End If

                Catch ex As Exception
                    ErrorReporting.ReportError(ex)
                    Return False
                End Try
            End Function

            ''' <summary>
            ''' Read by both Connect and Close. Close follows the value current at the time of the
            ''' call, so changing it between Connect and Close makes Close take the other branch
            ''' from the one Connect used.
            ''' </summary>
            Property UseOpenedConnections() As Boolean
                Get
                    Return meUseOpenedConnections
                End Get
                Set(ByVal value As Boolean)
                    meUseOpenedConnections = value
                End Set
            End Property

            ''' <summary>
            ''' Reads through meConnection, so it throws when no connection has been created yet.
            ''' </summary>
            ReadOnly Property DatabaseType() As SipConnection.ConnectionType
                Get
                    Return meConnection.DatabaseType
                End Get
            End Property

            ''' <summary>
            ''' Empty string when no connection exists, unlike DatabaseType which needs one.
            ''' </summary>
            ReadOnly Property DatabasePath() As String
                Get
                    If meConnection Is Nothing Then Return ""
                    Return meConnection.DatabasePath
                End Get
            End Property

            ''' <summary>
            ''' Does nothing without a connection. After this call Execute, GetRecordSet and
            ''' XMLToDatabase run inside the new transaction.
            ''' </summary>
            Sub BeginTransaction()
                If Not meConnection Is Nothing Then
                    meTransaction = meConnection.BeginTransaction
                End If
            End Sub

            ''' <summary>
            ''' The reference is cleared even when there was nothing to commit, so later commands
            ''' run outside any transaction.
            ''' </summary>
            Sub CommitTransaction()
                If Not meTransaction Is Nothing Then meTransaction.Commit()
                meTransaction = Nothing
            End Sub

            ''' <summary>
            ''' Also called by Connect before switching connections; clears the reference the same
            ''' way as CommitTransaction.
            ''' </summary>
            Sub RollbackTransaction()
                If Not meTransaction Is Nothing Then meTransaction.Rollback()
                meTransaction = Nothing
            End Sub

            ''' <summary>
            ''' Closed when no SipConnection exists, so callers can test it before the first
            ''' Connect.
            ''' </summary>
            ReadOnly Property ConnectionState() As ConnectionState
                Get
                    If Not meConnection Is Nothing Then
                        Return meConnection.State
                    Else
                        Return ConnectionState.Closed
                    End If
                End Get
            End Property

            ''' <summary>
            ''' Commits, then closes and reconnects to the same path. With sharing on and other
            ''' connectors still registered on that path, Close leaves the connection open and
            ''' Connect simply reuses it, so a real reopen only happens when this connector was the
            ''' last user.
            ''' </summary>
            Sub Update()
                If ConnectionState() = ConnectionState.Open Then
                    Dim dbnme As String = meConnection.DatabasePath
                    CommitTransaction()
                    Close()
                    Connect(dbnme)
                End If
            End Sub

            ''' <summary>
            ''' The recordset is filled immediately on the current connection and inside the current
            ''' transaction; failure shows as LastQuerySuccessful False with the exception in
            ''' outException.
            ''' </summary>
            Function GetRecordSet(ByVal inSqlQuery As String, ByRef outException As Exception) As RecordSet
                Dim rs As New RecordSet
                rs.Init(meConnection, inSqlQuery, meTransaction, outException)
                Return rs
            End Function

            ''' <summary>
            ''' Same as above, but the failure exception is not passed back; callers must check
            ''' LastQuerySuccessful.
            ''' </summary>
            Function GetRecordSet(ByVal inSqlQuery As String) As RecordSet
                Return New RecordSet(meConnection, inSqlQuery, meTransaction)
            End Function

            ''' <summary>
            ''' Expects a query whose columns come in pairs and copies each odd column into the even
            ''' column before it for the first updCnt pairs. With updCnt 2 and "select a, newA, b,
            ''' newB ...", c runs 1 and 3, so column 0 gets column 1 and column 2 gets column 3.
            ''' Changes are written back through the recordset's adapter; any exception gives False.
            ''' </summary>
            Function SqlUpdate(ByVal inSQL As String, ByVal updCnt As Integer) As Boolean
                Try
                    Dim Rs As RecordSet = GetRecordSet(inSQL, New Exception)
                    If Not Rs.LastQuerySuccessful Then Return False
                    Do While Rs.ReadNext
                        Dim c As Integer
                        For c = 1 To updCnt * 2 Step 2
                            Rs(c - 1) = Rs(c)
                        Next
                    Loop
                    Rs.Update()
                    Rs.Close()
                    Return True
                Catch ex As Exception
                    ErrorReporting.ReportError(ex)
                    Return False
                End Try
            End Function

            ''' <summary>
            ''' Hands the whole XML import to XMLToDatabase, which manages its own transaction on
            ''' this connector.
            ''' </summary>
            Function WriteXmlToDb(ByVal xml As String, ByRef outEx As Exception) As Boolean
                Dim dbw As New XMLToDatabase
                Return dbw.Start(Me, xml, outEx)
            End Function

            ''' <summary>
            ''' The table name is concatenated into the SQL. Execute reports a failing "drop table"
            ''' as success, so dropping a missing table returns True.
            ''' </summary>
            Function DropTable(ByVal inTab As String) As Boolean
                Return Execute("drop table " & inTab)
            End Function

            Function Execute(ByVal inSQL As String) As Boolean
                Return Execute(inSQL, 0)
            End Function

            Function Execute(ByVal inSQL As String, ByRef outAffected As Integer) As Boolean
                Return Execute(inSQL, outAffected, Nothing)
            End Function

            ''' <summary>
            ''' Normalises whitespace, rewrites provider-specific syntax, then runs the statement
            ''' without a result set inside the current transaction. outAffected receives the row
            ''' count from ExecuteNonQuery. On failure the error is reported, outAffected becomes 0,
            ''' outException gets the exception and the result is False, except for "drop table"
            ''' statements.
            ''' </summary>
            Function Execute(ByVal inSQL As String, ByRef outAffected As Integer, ByRef outException As Exception) As Boolean

                Dim bRetVal As Boolean = False

                ' ClearTrash runs first so the keyword searches in ParseSelectAsCommand see single
                ' spaces and no line breaks.
                inSQL = ClearTrash(inSQL)
                inSQL = ParseSelectAsCommand(inSQL)

                Try
                    Dim dbc As DbCommand = meConnection.GetSqlCommand(inSQL)
                    ' Binds the command to the open transaction, if any; without it the command
                    ' would run outside the transaction on the same connection.
                    SetTransaction(dbc)
                    outAffected = dbc.ExecuteNonQuery
                    bRetVal = True
                Catch ex As Exception
                    ErrorReporting.ReportError(ex)
                    ' The length check keeps Substring(0, 10) in range. A failing statement
                    ' starting with "drop table" in any casing returns True and leaves outAffected
                    ' and outException untouched.
                    If inSQL.Length > 10 Then
                        If inSQL.Substring(0, 10).ToLower = "drop table" Then Return True
                    End If
                    bRetVal = False
                    outAffected = 0
                    outException = ex
                End Try
                Return bRetVal
            End Function

            Shared Function IsOraConnection(ByVal dbPath As String) As Boolean
                Return SipConnection.IsOraConnection(dbPath)
            End Function

            ''' <summary>
            ''' Rewrites SQL for the target provider. For SQLite, now() becomes date('now'), which
            ''' gives the current date as text without a time part. For Access, "create table X as
            ''' select ... from ..." becomes "select ... into X from ...". Every other database
            ''' type, and any Access statement not matching that pattern, passes through unchanged;
            ''' any parsing error returns the input as given.
            ''' </summary>
            Private Function ParseSelectAsCommand(ByVal sqlCmd As String) As String
                If DatabaseType = SipConnection.ConnectionType.sqLite Then
                    If sqlCmd.Contains("now()") Then sqlCmd = sqlCmd.Replace("now()", "date('now')")
                    If sqlCmd.Contains("now ()") Then sqlCmd = sqlCmd.Replace("now ()", "date('now')")
                    Return sqlCmd
                End If

                ' Only Access needs the SELECT ... INTO rewrite; the remaining types return here.
                If Not DatabaseType = SipConnection.ConnectionType.access Then Return sqlCmd
                Try
                    'jetzt mach ich aus der SQL-Anweisung ein SELECT...INTO
                    Dim actSql As String = sqlCmd
                    'Abfrage-Anfang: Enthält der String das Schlüsselwort "as"?
                    If InStr(1, LCase(actSql), "create table ") > 0 And InStr(1, LCase(actSql), " as ") > 0 Then

                        'Entferne jeweils einen Zeilenumbruch, da sonst der SQL-Server den Befehl nicht anerkennen will
                        actSql = Replace(actSql, vbCrLf, " ")
                        ' These replacements only matter when called with raw text; Execute has
                        ' already turned every line break into a space.
                        actSql = Replace(actSql, vbLf & vbCr, " ")
                        actSql = Replace(actSql, vbCrLf, " ")
                        actSql = Replace(actSql, vbLf, " ")
                        actSql = Replace(actSql, vbCr, " ")


                        'hinter der Schlüsselwort "as" geht die eigentliche Abfrage los
                        Dim AbfragenTeil As String = Mid(actSql, InStr(1, LCase(actSql), " as ") + 4)

                        'davor: Ergebnisname, also der Name unter dem die Ergebnisse in der MDB gespeichert werdenIn -> Ergebnisname
                        Dim posCrTabStart As Integer = actSql.ToLower.IndexOf("create table ") + "create table ".Length

                        'Ende des Ergebnissnamens finden
                        Dim posSpaceEnd As Long = actSql.ToLower.IndexOf(" ", posCrTabStart)

                        'So, jetzt brauche ich nur noch den zwischen posCrTabStart und posSpaceEnd befindlichen TExt zu ermitteln  um als Ergebnisnamen TblName = Muster verwenden 
                        Dim ergTbl As String = sqlCmd.Substring(posCrTabStart, posSpaceEnd - posCrTabStart)

                        'jetzt lösen wir uns von dem ganzen Schlüsselwörter und basteln uns endlich unseren neuen SELECT...INTO-String
                        Dim tblName = AbfragenTeil.Substring(AbfragenTeil.ToLower.IndexOf(" from "))
                        ' Example: "create table t2 as select a, b from t1 where a>1" gives ergTbl
                        ' "t2", tblName " from t1 where a>1", and the select part "select a, b" in
                        ' lower case. The result is "select a, b into t2  from t1 where a>1".
                        ' ergTbl is cut from sqlCmd using positions found in actSql, which only
                        ' line up because no line break was replaced and the lengths stayed equal.
                        AbfragenTeil = AbfragenTeil.ToLower.Substring(0, AbfragenTeil.ToLower.IndexOf(" from "))
                        actSql = AbfragenTeil & " into " & ergTbl & " " & tblName

                        Return actSql
                    Else
                        'Hier nur für anderen Code
                        Return actSql
                    End If
                Catch ex As Exception
                    ErrorReporting.ReportError(ex)
                    Return sqlCmd
                End Try

            End Function

            ''' <summary>
            ''' Turns tabs, LF and CR into spaces and then collapses runs of spaces by replacing
            ''' runs of 5, 4, 3 and 2 in that order. Seven spaces become three after the first pass
            ''' and one after the third. Quoted literals inside the SQL are changed the same way.
            ''' </summary>
            Private Function ClearTrash(ByVal inSQL As String) As String
                inSQL = inSQL.Replace(vbTab, " ")
                inSQL = inSQL.Replace(vbLf, " ")
                inSQL = inSQL.Replace(vbCr, " ")
                inSQL = inSQL.Replace(StrDup(5, " "), " ")
                inSQL = inSQL.Replace(StrDup(4, " "), " ")
                inSQL = inSQL.Replace(StrDup(3, " "), " ")
                inSQL = inSQL.Replace(StrDup(2, " "), " ")
                inSQL = inSQL.Replace(StrDup(1, " "), " ")
                Return inSQL
            End Function

            ''' <summary>
            ''' Index metadata for one table as a read-only RecordSet; the table name goes into the
            ''' fifth restriction slot of the provider's Indexes collection. The recordset has no
            ''' adapter, so Update on it never reaches the database.
            ''' </summary>
            Function GetTableIndexRecordset(ByVal inTabName As String) As RecordSet

                Dim restrict As String() = New String() {Nothing, Nothing, Nothing, Nothing, inTabName}
                Dim dt As DataTable = Nothing
                Dim RS As New RecordSet
                dt = meConnection.GetSchema(New SipMetaDataCollectionNames(meConnection).Indexes, restrict)
                RS.Init(dt)
                Return RS
            End Function

            ''' <summary>
            ''' Exports the whole table through ExportSQLToExcel.
            ''' </summary>
            Sub ExportTabToExcel(ByVal tabName As String)
                ExportSQLToExcel(tabName, "select * from " & tabName)
            End Sub

            ''' <summary>
            ''' Despite the name, writes a semicolon-separated CSV file chosen in a save dialog. The
            ''' dialog starts in the database's folder when it exists, otherwise on the desktop, and
            ''' proposes "&lt;dbname&gt;_&lt;tabName&gt;.csv". Every value is quoted with inner
            ''' quotes doubled, so He said "hi" becomes "He said ""hi""". No header row is written
            ''' and nothing happens if the dialog is cancelled. A failed query shows its message in
            ''' a message box.
            ''' </summary>
            Sub ExportSQLToExcel(ByVal tabName As String, ByVal sqlCmd As String)
                Dim desktopPath As String = My.Computer.FileSystem.SpecialDirectories.Desktop
                Dim fi As New FileInfo(meConnection.DatabasePath)
                Try
                    If Directory.Exists(fi.DirectoryName) Then desktopPath = fi.DirectoryName
                Catch ex As Exception
                    ErrorReporting.ReportError(ex)
                    desktopPath = My.Computer.FileSystem.SpecialDirectories.Desktop
                End Try

                Dim rs As RecordSet = Nothing
                Dim sb As New Text.StringBuilder
                Dim sf As New SaveFileDialog
                sf.InitialDirectory = desktopPath

                Try
                    ' Replace removes every occurrence of the extension text from the name; if
                    ' that fails, the full file name including extension is used.
                    sf.FileName = fi.Name.Replace(fi.Extension, "") & "_" & tabName & ".csv"
                Catch ex As Exception
                    ErrorReporting.ReportError(ex)
                    sf.FileName = fi.Name & "_" & tabName & ".csv"
                End Try

                sf.Filter = "Comma-Separated-Values (*.csv)|*.csv"
                sf.DefaultExt = ".csv"
                If sf.ShowDialog = DialogResult.OK Then

                    Dim ex As Exception = Nothing
                    rs = Me.GetRecordSet(sqlCmd, ex)
                    If rs.LastQuerySuccessful Then

                        Do While rs.ReadNext

                            Dim newRow As String = ""
                            For Each col As DataColumn In rs.Columns
                                newRow &= """" & rs.ValStr(col.ColumnName).Replace("""", """""") & """" & ";"
                            Next
                            ' Only the trailing separator is trimmed, because every field ends
                            ' with a quote character.
                            sb.Append(newRow.Trim(";"c) & Environment.NewLine)
                        Loop

                        File.WriteAllText(sf.FileName, sb.ToString, System.Text.Encoding.UTF8)
                        rs.Close()

                    Else
                        If Not ex Is Nothing Then MsgBox(ex.Message)
                    End If

                End If
            End Sub

            ''' <summary>
            ''' Column metadata for one table, with the table name in the third restriction slot;
            ''' TableHasColumn reads the COLUMN_NAME field of these rows.
            ''' </summary>
            Function GetTableColumnsRecordset(ByVal inTabName As String) As RecordSet

                Dim restrict As String() = New String() {Nothing, Nothing, inTabName}
                Dim dt As DataTable = Nothing
                Dim RS As New RecordSet
                dt = meConnection.GetSchema(New SipMetaDataCollectionNames(meConnection).Columns, restrict)
                RS.Init(dt)
                Return RS
            End Function

            ''' <summary>
            ''' Lists TABLE_NAME from the provider's "Tables" schema collection; an error yields an
            ''' empty array rather than Nothing.
            ''' </summary>
            Function GetTableList() As String()

                Dim dt As DataTable = Nothing
                Dim retLst As New Generic.List(Of String)

                Try
                    dt = meConnection.GetSchema("Tables")
                    For Each r As DataRow In dt.Rows
                        retLst.Add(r("TABLE_NAME").ToString)
                    Next
                    Return retLst.ToArray


                Catch ex As Exception
                    ErrorReporting.ReportError(ex)
                    Return New String() {}
                End Try
            End Function

            ''' <summary>
            ''' Trimmed, case-insensitive match against the column metadata; any error, including an
            ''' unknown table, gives False.
            ''' </summary>
            Function TableHasColumn(ByVal sTabName As String, ByVal sColName As String) As Boolean
                Dim bRetVal As Boolean = False

                Try
                    Dim RS As RecordSet = Me.GetTableColumnsRecordset(sTabName)

                    If RS.LastQuerySuccessful Then

                        Do While RS.ReadNext
                            If RS.ValStr("COLUMN_NAME").Trim.ToLower.Equals(sColName.Trim.ToLower) Then
                                bRetVal = True
                                Exit Do
                            End If
                        Loop

                        RS.Close()
                    End If

                Catch ex As Exception
                    ErrorReporting.ReportError(ex)
                    bRetVal = False
                End Try

                Return bRetVal
            End Function

            ''' <summary>
            ''' Restricts the "Tables" collection by name in the third of four slots; any returned
            ''' row counts as existing, and any error counts as missing.
            ''' </summary>
            Function TableExists(ByVal sTabName As String) As Boolean
                Dim dbt As DataTable = Nothing
                Dim lRest(3) As String

                Try
                    lRest(2) = sTabName

                    dbt = meConnection.GetSchema("Tables", lRest)

                    If dbt.Rows.Count = 0 Then
                        Return False
                    End If

                    Return True

                Catch ex As Exception
                    ErrorReporting.ReportError(ex)
                    Return False
                End Try
            End Function

            ''' <summary>
            ''' Declared As Object so the same helper can set Transaction on a command of either
            ''' provider through late binding.
            ''' </summary>
            Private Sub SetTransaction(ByRef inDBObj As Object)
                If Not meTransaction Is Nothing Then inDBObj.Transaction = meTransaction
            End Sub

            ''' <summary>
            ''' With sharing on, removes this connector's registration and closes the SipConnection
            ''' only when no other registration has the connection's path; otherwise meConnection
            ''' keeps pointing at the still-open shared connection. A connector that never
            ''' registered leaves everything as it is. With sharing off the connection is closed and
            ''' dropped directly. Errors are reported, not thrown.
            ''' </summary>
            Sub Close()
                Try
                    If Not meConnection Is Nothing Then
                        If Me.UseOpenedConnections Then
                            If Glob.DbConnections.ContainsKey(meUniqueKey) Then
                                Glob.DbConnections.Remove(meUniqueKey)
                                If Not Glob.DbConnections.ContainsPath(meConnection.DatabasePath) Then
                                    If meConnection.State <> ConnectionState.Closed Then meConnection.Close()
                                    meConnection = Nothing
                                End If
                            End If
                        Else
                            If meConnection.State <> ConnectionState.Closed Then meConnection.Close()
                            meConnection = Nothing
                        End If
                    End If
                Catch ex As Exception
                    ErrorReporting.ReportError(ex)
                End Try
            End Sub

            Function GetFreeId(ByVal tabName As String, ByVal fldName As String) As Long
                Return GetFreeId(tabName, fldName, New Long() {})
            End Function

            ''' <summary>
            ''' Reads the field sorted ascending and returns the first gap value not listed in
            ''' excludeIds, else the highest value plus 1, or 1 for an empty result. With ids 1, 2,
            ''' 5 the result is 3. If 3 is excluded, the scan continues past 5 without testing 4 and
            ''' returns 6. A failed query leaves an empty table and therefore also returns 1.
            ''' </summary>
            Function GetFreeId(ByVal tabName As String, ByVal fldName As String, ByVal excludeIds() As Long) As Long
                Dim retId As Long = 0
                Dim actTestId As Long = 0
                Dim lastTestId As Long = 0


                Dim dbRs As RecordSet = GetRecordSet("Select " & fldName & " from " & tabName & " order by " & fldName)

                If dbRs Is Nothing Then
                    retId = -1
                Else

                    If dbRs.HasRows Then
                        Do While dbRs.ReadNext
                            actTestId = dbRs.ValNum(fldName)
                            ' lastTestId starts at 0, so a table whose lowest id is 3 returns 1 as
                            ' the first free id.
                            If actTestId > (lastTestId + 1) And Not IdInArr(lastTestId + 1, excludeIds) Then
                                retId = lastTestId + 1
                                Exit Do
                            End If
                            lastTestId = actTestId
                        Loop
                        If retId = 0 Then retId = lastTestId + 1
                    Else
                        retId = 1
                    End If
                End If
                Return retId
            End Function

            ''' <summary>
            ''' Linear search; an empty array never contains the id.
            ''' </summary>
            Private Function IdInArr(ByVal id As Long, ByVal arr() As Long) As Boolean
                Dim retVal As Boolean = False
                For Each a As Long In arr
                    If a = id Then
                        retVal = True
                        Exit For
                    End If
                Next
                Return retVal

            End Function

        End Class

        ''' <summary>
        ''' In-memory result of one query with a row cursor. Rows come from a data adapter into a
        ''' DataTable, and a command builder supplies the write-back commands. New rows wait in
        ''' meNewRows until Update adds them to the table and pushes all table changes to the
        ''' database. A key index supports duplicate-free bulk inserts through ArrayInsert.
        ''' </summary>
        Public Class RecordSet

            ''' <summary>
            ''' Set by every Init path; GetRecordSet callers check it instead of catching
            ''' exceptions.
            ''' </summary>
            Public LastQuerySuccessful As Boolean = False
            Private meConnection As SipConnection
            Private meAdapter As DbDataAdapter
            Private meCommandBuilder As DbCommandBuilder
            Private meTransaction As DbTransaction = Nothing
            Private meDataTable As DataTable
            Private meDataRow As DataRow
            ''' <summary>
            ''' -1 means positioned before the first row; ReadNext moves to 0.
            ''' </summary>
            Private meRowIndex As Integer
            Private meSqlQuery As String
            ''' <summary>
            ''' Rows created by AddNew that are not in meDataTable yet; Update, Close and
            ''' CancelUpdate are the only places that empty it apart from re-initialisation.
            ''' </summary>
            Private meNewRows As New Generic.List(Of DataRow)
            ''' <summary>
            ''' Key tuples of rows already present or already inserted, used by ArrayInsert to skip
            ''' duplicates; rebuilt by InitValueList and emptied at the end of ArrayInsert and on
            ''' Close.
            ''' </summary>
            Private mePrimaryKeys As New PrimaryKeyCollection
            ''' <summary>
            ''' Per-instance mutex held by GetKeyColList while it reads the index schema.
            ''' </summary>
            Private mePrimKeyMutex As New Mutex

            Sub New()
            End Sub

            Sub New(ByVal inConnection As SipConnection, ByVal inSqlQuery As String, ByVal inTransaction As DbTransaction)
                Init(inConnection, inSqlQuery, inTransaction)
            End Sub

            Sub New(ByVal inConnection As SipConnection, ByVal inSqlQuery As String)
                Init(inConnection, inSqlQuery, Nothing)
            End Sub

            Function Init(ByVal inConnection As SipConnection, ByVal inSqlQuery As String, ByVal inTransaction As DbTransaction) As Boolean
                Return Init(inConnection, inSqlQuery, inTransaction, Nothing)
            End Function

            ''' <summary>
            ''' A bare table name is expanded to a select by GetValidSQL before the query runs.
            ''' </summary>
            Function Init(ByVal inConnection As SipConnection, ByVal inSqlQuery As String, ByVal inTransaction As DbTransaction, ByRef outException As Exception) As Boolean
                meConnection = inConnection
                meTransaction = inTransaction
                meSqlQuery = GetValidSQL(inSqlQuery)
                Return SetDataTable(outException)
            End Function

            ''' <summary>
            ''' Wraps an already loaded table, typically schema metadata, with no adapter, so Update
            ''' only moves buffered rows into this table. It always reports success.
            ''' </summary>
            Function Init(ByVal inDataTable As DataTable) As Boolean
                Try
                    LastQuerySuccessful = True
                    meDataTable = inDataTable
                    meRowIndex = -1
                    meNewRows.Clear()
                    Return True
                Catch ex As Exception
                    Return False
                End Try
            End Function

            ''' <summary>
            ''' Creates a fresh DataTable, an adapter for the query and a command builder so the
            ''' adapter can write changes back, then fills the table. On failure the new, empty
            ''' table stays in place, so Columns and HasRows still work and report nothing.
            ''' </summary>
            Private Function SetDataTable(ByRef outEx As Exception) As Boolean
                Try
                    meDataTable = New DataTable
                    meAdapter = meConnection.GetDataAdapter(meSqlQuery)
                    meCommandBuilder = meConnection.GetCommandBuilder(meAdapter)
                    SetTransaction()
                    meAdapter.Fill(meDataTable)
                    LastQuerySuccessful = True
                    meRowIndex = -1
                    meNewRows.Clear()
                    Return True
                Catch ex As Exception
                    outEx = ex
                    LastQuerySuccessful = False
                    meRowIndex = -1
                    If Not meNewRows Is Nothing Then meNewRows.Clear()
                    Return False
                End Try
            End Function

            ''' <summary>
            ''' Each adapter command that exists at this point is bound to the transaction so reads
            ''' and writes run inside it.
            ''' </summary>
            Private Sub SetTransaction()
                If Not meTransaction Is Nothing Then
                    If Not meAdapter.InsertCommand Is Nothing Then meAdapter.InsertCommand.Transaction = meTransaction
                    If Not meAdapter.SelectCommand Is Nothing Then meAdapter.SelectCommand.Transaction = meTransaction
                    If Not meAdapter.UpdateCommand Is Nothing Then meAdapter.UpdateCommand.Transaction = meTransaction
                    If Not meAdapter.DeleteCommand Is Nothing Then meAdapter.DeleteCommand.Transaction = meTransaction
                End If
            End Sub

            ''' <summary>
            ''' Rows from NewRow are detached until Rows.Add; once added they are marked as inserted
            ''' and the adapter writes them on the next Update.
            ''' </summary>
            Private Sub AddDataRowToTable()
                If Not meNewRows Is Nothing Then
                    If Not meDataTable Is Nothing Then
                        For Each row As DataRow In meNewRows
                            meDataTable.Rows.Add(row)
                        Next
                    End If
                    meNewRows.Clear()
                End If
            End Sub

            ''' <summary>
            ''' Numeric columns (Integer, Long, Short, Single, Double) start at 0 and Boolean
            ''' columns at False. Every other type, Decimal and String included, gets the column's
            ''' DefaultValue. The row becomes the current row, so Value setters write into it, but
            ''' it only joins the table on Update or Close.
            ''' </summary>
            Sub AddNew()
                Dim row As DataRow = meDataTable.NewRow
                For Each column As DataColumn In meDataTable.Columns
                    If column.DataType Is GetType(Integer) Or column.DataType Is GetType(Double) _
                    Or column.DataType Is GetType(Long) Or column.DataType Is GetType(Short) Or column.DataType Is GetType(Single) Then
                        row(column.ColumnName) = 0
                    ElseIf column.DataType Is GetType(Boolean) Then
                        row(column.ColumnName) = False
                    Else
                        row(column.ColumnName) = column.DefaultValue
                    End If
                Next

                meDataRow = row

                meNewRows.Add(row)

            End Sub

            ''' <summary>
            ''' With uncritical True, a failing Update does not propagate; instead the recordset is
            ''' reloaded with the same query and transaction, which discards the unsaved in-memory
            ''' changes.
            ''' </summary>
            Sub Update(ByVal uncritical As Boolean)
                If uncritical Then
                    Try
                        Update()
                    Catch ex As Exception
                        Init(meConnection, meSqlQuery, meTransaction)
                    End Try
                Else
                    Update()
                End If
            End Sub

            Sub ArrayInsert(ByVal val() As Long, ByVal fieldName As String, ByVal distinct As Boolean)
                ArrayInsert(val, fieldName, distinct, 1000)
            End Sub

            ''' <summary>
            ''' Adds one row per value with only fieldName set and flushes every iStep new rows
            ''' (1000 by default). With distinct, values repeated within this call are skipped, so
            ''' {5, 5, 7} adds two rows; values already in the table are not checked.
            ''' </summary>
            Sub ArrayInsert(ByVal val() As Long, ByVal fieldName As String, ByVal distinct As Boolean, ByVal iStep As Integer)
                Dim distList As New Generic.List(Of Long)
                Dim actUpdCnt As Integer = 0
                For Each dat As Long In val
                    If distinct Then
                        If Not distList.Contains(dat) Then
                            AddNew()
                            Me.ValNum(fieldName) = dat
                            distList.Add(dat)
                            actUpdCnt += 1
                        End If
                    Else
                        AddNew()
                        Me.ValNum(fieldName) = dat
                        actUpdCnt += 1
                    End If

                    If actUpdCnt = iStep Then
                        actUpdCnt = 0
                        Update()
                    End If
                Next
                If actUpdCnt > 0 Then Update()
            End Sub

            Sub ArrayInsert(ByVal inTabName As String, ByRef inRowValList() As RSValueList)
                ArrayInsert(inTabName, inRowValList, 2500)
            End Sub

            ''' <summary>
            ''' Bulk-inserts rows given as column/value lists and skips rows whose primary-key tuple
            ''' already exists in the table or earlier in the same batch. Key columns come from
            ''' GetKeyColList except for SQLite, where the list stays empty and no duplicate check
            ''' is made. The recordset must be open on inTabName, because the key columns are looked
            ''' up in its columns. Rows are flushed every iStep additions (2500 by default) and
            ''' errors from Update are rethrown.
            ''' </summary>
            Sub ArrayInsert(ByVal inTabName As String, ByRef inRowValList() As RSValueList, ByVal iStep As Integer)
                Dim row() As Object = {}
                Dim actUpdCnt As Integer = 0
                Dim canAdd As Boolean = True
                Dim hash As Boolean = False
                Dim PrimKeyAddValList As New Dictionary(Of String, Integer)
                Dim PrimKeysIndexed As Boolean = False
                Dim radNo As Long = 0
                Dim PrimColNmes As Generic.List(Of String)

                If meConnection.DatabaseType = SipConnection.ConnectionType.sqLite Then
                    PrimColNmes = New Generic.List(Of String)

                Else
                    radNo = 1
                    PrimColNmes = GetKeyColList(inTabName)
                End If

                radNo = 2
                ' Loads the existing key tuples into mePrimaryKeys, in the same column order as
                ' PrimColNmes.
                Me.InitValueList(inTabName)

                If PrimColNmes.Count > 0 Then
                    hash = True
                Else
                    hash = False
                End If

                For Each nextRow As RSValueList In inRowValList

                    radNo = 3
                    canAdd = True

                    row = {}

                    If hash Then
                        ' The position map from incoming column name to key position is built
                        ' once, from the first row's column names, and reused for all rows. Later
                        ' rows therefore need the same key column names as the first row.
                        If Not PrimKeysIndexed Then
                            For i As Integer = 0 To PrimColNmes.Count - 1
                                For Each nextRowVal As RSKeyValue In nextRow.Values
                                    If PrimColNmes(i).Trim.ToLower.Equals(nextRowVal.Key.Trim.ToLower) Then
                                        PrimKeyAddValList.Add(nextRowVal.Key, i)
                                    End If
                                Next
                            Next
                            PrimKeysIndexed = True
                        End If
                        ' The tuple is ordered like the key column list, matching the order
                        ' InitValueList used, so lookups compare values column by column.
                        ReDim row(PrimKeyAddValList.Count - 1)
                        For Each nextRowVal As RSKeyValue In nextRow.Values
                            If PrimKeyAddValList.ContainsKey(nextRowVal.Key) Then
                                row(PrimKeyAddValList(nextRowVal.Key)) = nextRowVal.Value
                            End If
                        Next
                    End If

                    If canAdd Then

                        Try
                            ' AddNewKeyValRow also records the tuple, so a second row with the
                            ' same key later in the batch is skipped too. An exception while
                            ' adding is swallowed and that row is not counted.
                            If Not hash Or Not mePrimaryKeys.ContainsKeys(row) Then
                                AddNewKeyValRow(nextRow, row)
                                actUpdCnt += 1
                            End If
                        Catch ex As Exception
                            'wahrscheinlich ist die Zeile bereits enthalten
                        End Try

                        If actUpdCnt = iStep Then
                            Try
                                Update()
                            Catch ex As Exception
                                Throw
                            End Try
                            actUpdCnt = 0
                        End If

                    End If

                Next


                Try
                    If actUpdCnt > 0 Then Update()
                Catch ex As Exception
                    Throw
                End Try

                ' The key index is only valid for this bulk insert and is emptied afterwards.
                mePrimaryKeys.Clear()


            End Sub

            ''' <summary>
            ''' Records the key tuple before the values are written, so a row that fails part way
            ''' still counts as present. A failing assignment is reported and the remaining values
            ''' of that row are skipped, but the row stays buffered.
            ''' </summary>
            Private Sub AddNewKeyValRow(ByVal keyValLst As RSValueList, ByVal primKeys() As Object)
                AddNew()
                mePrimaryKeys.Add(primKeys)
                Try
                    For Each nextVal As RSKeyValue In keyValLst.Values
                        Me.Value(nextVal.Key) = nextVal.Value
                    Next
                    Exit Sub
                Catch ex As Exception
                    ErrorReporting.ReportError(ex)
                End Try
            End Sub

            ''' <summary>
            ''' Runs "select &lt;key columns&gt; from &lt;table&gt;" on the same connection and
            ''' transaction and stores each row's key tuple, with DBNull turned into Nothing. When
            ''' the table has no key columns the index is left as it was. Errors are reported, not
            ''' thrown, so a failure part way leaves the index partly filled.
            ''' </summary>
            Sub InitValueList(ByVal inTabName As String)
                Try
                    Dim colList As DataColumnCollection = meDataTable.Columns
                    Dim keyList As Generic.List(Of String) = GetKeyColList(inTabName)
                    Dim RS As New RecordSet
                    Dim dbVal As Object = Nothing
                    Dim primKeys As String = ""
                    Dim sqlCmd As String = ""
                    If keyList.Count > 0 Then
                        For Each dat As String In keyList
                            primKeys &= dat & ","
                        Next
                        primKeys = primKeys.Trim.Trim(","c)

                        sqlCmd = "select " & primKeys & " from " & inTabName
                        RS.Init(meConnection, sqlCmd, meTransaction)
                        mePrimaryKeys.Clear()
                        Dim i As Integer
                        Do While RS.ReadNext
                            Dim dbKeyValues As New Generic.List(Of Object)
                            For i = 0 To keyList.Count - 1
                                dbVal = RS(keyList(i))
                                If dbVal Is DBNull.Value Then dbVal = Nothing
                                dbKeyValues.Add(dbVal)
                            Next
                            Me.mePrimaryKeys.Add(dbKeyValues.ToArray)
                        Loop
                        RS.Close()
                    End If
                Catch ex As Exception
                    ErrorReporting.ReportError(ex)
                End Try
            End Sub

            ''' <summary>
            ''' First moves buffered new rows into the table, then lets the adapter insert, update
            ''' or delete according to each row's state. Without an adapter, as for schema
            ''' recordsets, only the first step happens.
            ''' </summary>
            Sub Update()
                Me.AddDataRowToTable()
                If Not meAdapter Is Nothing Then meAdapter.Update(meDataTable)
            End Sub

            ''' <summary>
            ''' Drops only rows not yet added to the table; values already assigned to existing rows
            ''' stay changed and are written by the next Update.
            ''' </summary>
            Sub CancelUpdate()
                meNewRows.Clear()
            End Sub

            ''' <summary>
            ''' Trimmed, case-insensitive check on the current row's columns; with no current row
            ''' the exception path returns False.
            ''' </summary>
            Private Function ActRowHasField(ByVal fieldName As String) As Boolean
                Try
                    Dim RetVal As Boolean = False
                    For Each c As DataColumn In meDataRow.Table.Columns
                        If c.ColumnName.Trim.ToLower.Equals(fieldName.Trim.ToLower) Then
                            RetVal = True
                            Exit For
                        End If
                    Next
                    Return RetVal
                Catch ex As Exception
                    Return False
                End Try

            End Function

            ''' <summary>
            ''' Reading right after opening automatically moves to the first row, because with no
            ''' row and index -1 it calls ReadNext. Unknown fields, an empty result or a cursor past
            ''' the end give Nothing rather than an error. The setter has no guard: with no current
            ''' row, or an unknown column, the assignment throws.
            ''' </summary>
            Default Property Value(ByVal fieldName As String) As Object
                Get
                    Try
                        Dim ok As Boolean = False
                        If meDataRow Is Nothing And meRowIndex = -1 Then
                            ok = Me.ReadNext
                        Else
                            ok = True
                        End If
                        If ok Then
                            If Me.ActRowHasField(fieldName) Then
                                Return meDataRow(fieldName)
                            Else
                                Return Nothing
                            End If
                        Else
                            Return Nothing
                        End If
                    Catch ex As Exception
                        Return Nothing
                    End Try
                End Get
                Set(ByVal Value As Object)
                    meDataRow(fieldName) = Value
                End Set
            End Property

            ''' <summary>
            ''' Unlike the name-based property, this one never moves the cursor; it returns Nothing
            ''' when there is no current row or the index is not below the column count.
            ''' </summary>
            Default Property Value(ByVal fieldNo As Integer) As Object
                Get
                    Try
                        If meDataRow Is Nothing Then Return Nothing
                        If fieldNo < Columns.Count Then
                            Return meDataRow(fieldNo)
                        Else
                            Return Nothing
                        End If
                    Catch ex As Exception
                        Return Nothing
                    End Try
                End Get
                Set(ByVal Value As Object)
                    meDataRow(fieldNo) = Value
                End Set
            End Property

            ''' <summary>
            ''' Nothing and DBNull both read as the empty string, so an empty text value and a
            ''' missing value look the same to callers.
            ''' </summary>
            Property ValStr(ByVal fieldName As String) As String
                Get
                    Try
                        Dim dbVal As Object = Value(fieldName)
                        If dbVal Is Nothing Or dbVal Is DBNull.Value Then Return ""
                        Return dbVal.ToString
                    Catch ex As Exception
                        Return ""
                    End Try
                End Get
                Set(ByVal inVal As String)
                    Me.Value(fieldName) = inVal
                End Set
            End Property

            ''' <summary>
            ''' Nothing, DBNull and anything Convert.ToInt64 cannot handle read as 0. Fractional
            ''' values are rounded to even, so 2.5 gives 2 and 3.5 gives 4.
            ''' </summary>
            Property ValNum(ByVal fieldName As String) As Long
                Get
                    Try
                        Dim dbVal As Object = Value(fieldName)
                        If dbVal Is Nothing Or dbVal Is DBNull.Value Then Return 0
                        Return Convert.ToInt64(dbVal)
                    Catch ex As Exception
                        Return 0
                    End Try
                End Get
                Set(ByVal inVal As Long)
                    Me.Value(fieldName) = inVal
                End Set
            End Property

            ''' <summary>
            ''' Missing or unconvertible values return the fixed fallback date in the code instead
            ''' of throwing.
            ''' </summary>
            Property ValDate(ByVal fieldName As String) As Date
                Get
                    Try
                        Dim dbVal As Object = Value(fieldName)
                        If dbVal Is Nothing Or dbVal Is DBNull.Value Then Return #1/1/1899#
                        Return CDate(dbVal)
                    Catch ex As Exception
                        Return #1/1/1899#
                    End Try
                End Get
                Set(ByVal inVal As Date)
                    Me.Value(fieldName) = inVal
                End Set
            End Property

            ''' <summary>
            ''' Uses a late-bound comparison with 0: a database True or any non-zero number gives
            ''' True. Text that cannot be compared with a number ends in the catch and gives False.
            ''' </summary>
            Property ValBool(ByVal fieldName As String) As Boolean
                Get
                    Try
                        Dim dbVal As Object = Value(fieldName)
                        If dbVal Is Nothing Or dbVal Is DBNull.Value Then Return False
                        If dbVal = 0 Then Return False
                        Return True
                    Catch ex As Exception
                        Return False
                    End Try
                End Get
                Set(ByVal inVal As Boolean)
                    Me.Value(fieldName) = inVal
                End Set
            End Property

            ''' <summary>
            ''' Counts rows in the table only, so rows buffered by AddNew are not included; it
            ''' throws after Close, which sets the table to Nothing.
            ''' </summary>
            ReadOnly Property HasRows() As Boolean
                Get
                    Dim hr As Boolean = False
                    If Me.meDataTable.Rows.Count > 0 Then hr = True
                    Return hr
                End Get
            End Property

            ''' <summary>
            ''' With an empty table the current row becomes Nothing.
            ''' </summary>
            Sub MoveFirst()
                meRowIndex = 0
                Me.SetDataRow()
            End Sub

            ''' <summary>
            ''' An index at or past the end clears the current row and returns False; the Long
            ''' argument must fit in an Integer.
            ''' </summary>
            Function MoveTo(ByVal rowIdx As Long) As Boolean
                meRowIndex = CInt(rowIdx)
                Return Me.SetDataRow
            End Function

            ''' <summary>
            ''' Returns the lower-cased primary-key column names of the table from the index schema,
            ''' each listed once, with Integer and Long columns first and all others after. Each key
            ''' column must be among this recordset's columns, because its data type is read from
            ''' them. A table keyed on a text column Name and a Long column Id yields ["id",
            ''' "name"]. The mutex is released on both the normal and the error path, and errors are
            ''' rethrown.
            ''' </summary>
            Private Function GetKeyColList(ByVal inTabName As String) As Generic.List(Of String)
                LockPrimKeys()

                Dim retVal As New Generic.List(Of String)
                Dim tbl As DataTable = Nothing
                Dim radNo As Long = 0
                Dim restrict As String() = New String() {Nothing, Nothing, Nothing, Nothing, inTabName}

                Try

                    radNo = 1
                    tbl = meConnection.GetSchema(New SipMetaDataCollectionNames(meConnection).Indexes, restrict)
                    radNo = 5
                    For Each row As DataRow In tbl.Rows
                        radNo = 6
                        If row("PRIMARY_KEY").ToString.ToLower.Trim.Equals("true") Then
                            Dim cnm As String = row("COLUMN_NAME").ToString.ToLower.Trim
                            radNo = 7
                            If cnm.Length > 0 AndAlso (Me.Columns.Item(cnm).DataType Is GetType(Integer) Or Me.Columns.Item(cnm).DataType Is GetType(Long)) Then
                                If Not retVal.Contains(cnm) Then retVal.Add(cnm)
                            End If
                        End If
                    Next

                    radNo = 8
                    For Each row As DataRow In tbl.Rows
                        radNo = 9
                        If row("PRIMARY_KEY").ToString.ToLower.Trim.Equals("true") Then
                            Dim cnm As String = row("COLUMN_NAME").ToString.ToLower.Trim
                            radNo = 10
                            If cnm.Length > 0 AndAlso Not (Me.Columns.Item(cnm).DataType Is GetType(Integer) Or Me.Columns.Item(cnm).DataType Is GetType(Long)) Then
                                If Not retVal.Contains(cnm) Then retVal.Add(cnm)
                            End If
                        End If
                    Next

                    radNo = 11

                Catch ex As Exception
                    Dim errMsg As String = ""
                    errMsg = "Error." & Environment.NewLine & "GetKeyColList, Error-ID: " & radNo.ToString & Environment.NewLine & ex.Message & Environment.NewLine
                    errMsg &= "ConnectionString:" & meConnection.DatabasePath & Environment.NewLine
                    errMsg &= "TabName:" & inTabName & Environment.NewLine
                    ReleasePrimKeys()
                    Throw ex
                End Try

                ReleasePrimKeys()

                Return retVal
            End Function

            ''' <summary>
            ''' A failing wait is only reported, so the caller goes on without the lock.
            ''' </summary>
            Private Sub LockPrimKeys()
                Try
                    mePrimKeyMutex.WaitOne()
                Catch ex As Exception
                    ErrorReporting.ReportError(ex)
                End Try

            End Sub

            ''' <summary>
            ''' ReleaseMutex throws when the calling thread does not own the mutex; that case is
            ''' reported here instead of raised.
            ''' </summary>
            Private Sub ReleasePrimKeys()
                Try
                    mePrimKeyMutex.ReleaseMutex()
                Catch ex As Exception
                    ErrorReporting.ReportError(ex)
                End Try
            End Sub

            ''' <summary>
            ''' Copies every field of this recordset's current row by name into the target's current
            ''' row, then saves the target. The target must already have a current row, for example
            ''' after AddNew.
            ''' </summary>
            Sub CopyToRecord(ByRef tarRs As RecordSet)

                For Each col As DataColumn In meDataTable.Columns
                    tarRs(col.ColumnName) = Me(col.ColumnName)
                Next
                tarRs.Update()
            End Sub

            ''' <summary>
            ''' Rewinds, reads every row into value lists and hands them to the target's
            ''' ArrayInsert, so rows whose key already exists in the target table are skipped. The
            ''' target should be open on inTabName. Afterwards this recordset's cursor stands past
            ''' the end.
            ''' </summary>
            Sub CopyToRecordSet(ByVal inTabName As String, ByRef tarRs As RecordSet)

                Dim colList As DataColumnCollection = meDataTable.Columns
                Dim lVals As New Generic.List(Of RSValueList)

                Try
                    Me.Reset()

                    Do While Me.ReadNext
                        Dim nVals As New RSValueList
                        For Each col As DataColumn In colList
                            nVals.Add(col.ColumnName, New RSKeyValue(col.ColumnName, Me(col.ColumnName)))
                        Next
                        lVals.Add(nVals)
                    Loop

                    'jetzt kann ich in die Zieldatenbank schreiben
                    If lVals.Count > 0 Then
                        tarRs.ArrayInsert(inTabName, lVals.ToArray)
                    End If

                Catch ex As Exception
                    ErrorReporting.ReportError(ex)
                End Try

            End Sub

            ''' <summary>
            ''' Setting it does not change the current row; it only shifts where the next ReadNext
            ''' lands, which is one after the new value.
            ''' </summary>
            Property ActRowIndex() As Integer
                Get
                    Return meRowIndex
                End Get
                Set(ByVal Value As Integer)
                    meRowIndex = Value
                End Set
            End Property

            ReadOnly Property ActRow() As DataRow
                Get
                    Return meDataRow
                End Get
            End Property

            ReadOnly Property Rows() As DataRowCollection
                Get
                    Return meDataTable.Rows
                End Get
            End Property

            ReadOnly Property Columns() As DataColumnCollection
                Get
                    Return meDataTable.Columns
                End Get
            End Property

            ''' <summary>
            ''' Only the index is reset, not the current row. Since Value(String) auto-advances only
            ''' when both are unset, reads after Reset still return the previous row until ReadNext
            ''' is called.
            ''' </summary>
            Sub Reset()
                meRowIndex = -1
            End Sub

            ''' <summary>
            ''' Advances first, so the usual loop is Do While rs.ReadNext, starting from the initial
            ''' index -1.
            ''' </summary>
            Function ReadNext() As Boolean
                meRowIndex += 1
                Return SetDataRow()
            End Function

            ''' <summary>
            ''' Buffered rows are written before closing, so Close also saves pending AddNew rows.
            ''' Afterwards the table is Nothing and Rows, Columns and HasRows throw.
            ''' </summary>
            Sub Close()
                If meNewRows.Count > 0 Then Update()
                If Not meNewRows Is Nothing Then meNewRows.Clear()
                If Not mePrimaryKeys Is Nothing Then mePrimaryKeys.Clear()
                If Not meDataTable Is Nothing Then meDataTable.Clear()
                meDataRow = Nothing
                meDataTable = Nothing
            End Sub

            ''' <summary>
            ''' Any index below the row count is used directly; reaching the end clears the current
            ''' row.
            ''' </summary>
            Private Function SetDataRow() As Boolean
                If meRowIndex < meDataTable.Rows.Count Then
                    meDataRow = meDataTable.Rows(meRowIndex)
                    Return True
                Else
                    meDataRow = Nothing
                    Return False
                End If
            End Function

            ''' <summary>
            ''' Text with no space after trimming is taken as a table name, so "orders" becomes
            ''' "Select * from orders".
            ''' </summary>
            Private Function GetValidSQL(ByVal inSQL As String) As String
                If inSQL.Trim.IndexOf(" ") < 0 Then
                    inSQL = "Select * from " & inSQL
                End If
                Return inSQL
            End Function

        End Class

        ''' <summary>
        ''' Column name mapped to its name/value pair; ArrayInsert and AddNewKeyValRow use the
        ''' pair's Key and Value, not the dictionary key.
        ''' </summary>
        <ComVisible(False)> Public Class RSValueList
            Inherits Dictionary(Of String, RSKeyValue)
        End Class

        Public Class RSKeyValue
            Public Key As String = ""
            Public Value As Object = Nothing

            Sub New(ByVal inKey As String, ByVal inVal As Object)
                Key = inKey
                Value = inVal
            End Sub
        End Class

        ''' <summary>
        ''' Nested index of primary-key tuples, one level per key column. Each level stores its
        ''' values either as Int64 or as trimmed, lower-cased strings, decided by the first value
        ''' added there. Adding (1, "A") and (1, "b") gives a numeric root holding 1, whose
        ''' sub-level holds "a" and "b". ContainsKeys({1, " a "}) is then True.
        ''' </summary>
        Public Class PrimaryKeyCollection

            Private meLongKeyList As New Dictionary(Of Long, PrimaryKeyCollection)
            Private meOtherKeyList As New Dictionary(Of String, PrimaryKeyCollection)
            ''' <summary>
            ''' -1 while unset, 1 for numeric keys, 2 for text keys; Clear leaves it unchanged, so a
            ''' level keeps its type after being emptied.
            ''' </summary>
            Private meKeyType As Integer = -1

            ''' <summary>
            ''' An empty tuple is ignored.
            ''' </summary>
            Sub Add(ByRef inVal() As Object)
                If inVal.Length > 0 Then
                    SetCollectionType(inVal(0))
                    AddValues(inVal)
                End If
            End Sub

            Sub Clear()
                meLongKeyList.Clear()
                meOtherKeyList.Clear()
            End Sub


            ''' <summary>
            ''' Walks one level per element and is True only when every element is found along the
            ''' path. A shorter tuple that is a prefix of a stored one also counts, and an empty
            ''' array gives True.
            ''' </summary>
            Function ContainsKeys(ByVal inVal() As Object) As Boolean
                Dim actLst As PrimaryKeyCollection = Me
                Dim retVal As Boolean = True

                For i As Integer = 0 To inVal.Length - 1

                    If actLst.ContainsKey(inVal(i)) Then
                        actLst = actLst.GetSubList(inVal(i))
                    Else
                        retVal = False
                        Exit For
                    End If
                Next
                Return retVal
            End Function

            ''' <summary>
            ''' On a level that has never received a value the type is unset, the text branch is
            ''' used and the empty text dictionary answers False. On a numeric level a value that
            ''' cannot be converted to Int64 throws.
            ''' </summary>
            Function ContainsKey(ByVal inVal As Object) As Boolean
                If meKeyType = 1 Then
                    Return meLongKeyList.ContainsKey(Convert.ToInt64(inVal))
                Else
                    Return meOtherKeyList.ContainsKey(inVal.ToString.ToLower.Trim)
                End If
            End Function

            Function GetSubList(ByVal inVal As Object) As PrimaryKeyCollection
                If meKeyType = 1 Then
                    Return meLongKeyList.Item(Convert.ToInt64(inVal))
                Else
                    Return meOtherKeyList.Item(inVal.ToString.ToLower.Trim)
                End If
            End Function

            ''' <summary>
            ''' Stores the first element at this level, creating its sub-level if needed, then
            ''' recurses with the remaining elements.
            ''' </summary>
            Private Sub AddValues(ByRef inVal() As Object)
                Dim subItem As PrimaryKeyCollection = Nothing
                If Me.ContainsKey(inVal(0)) Then
                    subItem = Me.GetSubList(inVal(0))
                Else
                    subItem = New PrimaryKeyCollection
                    If meKeyType = 1 Then
                        meLongKeyList.Add(Convert.ToInt64(inVal(0)), subItem)
                    Else
                        meOtherKeyList.Add(inVal(0).ToString.ToLower.Trim, subItem)
                    End If
                End If
                If inVal.Length > 1 Then
                    Dim actKeyList() As Object = {}
                    Array.Resize(actKeyList, inVal.Length - 1)
                    For i As Integer = 1 To inVal.Length - 1
                        actKeyList(i - 1) = inVal(i)
                    Next
                    subItem.Add(actKeyList)
                End If
            End Sub

            ''' <summary>
            ''' The type is fixed by IsNumeric on the first value only, so "007" makes a numeric
            ''' level and then matches the value 7.
            ''' </summary>
            Private Sub SetCollectionType(ByVal inVal As Object)
                If meKeyType = -1 Then
                    If IsNumeric(inVal) Then
                        meKeyType = 1
                    Else
                        meKeyType = 2
                    End If
                End If
            End Sub
        End Class

        ''' <summary>
        ''' Wraps one DbConnection and picks the provider from the path. An existing file or
        ''' ":memory:" opens as SQLite when IsSQlLite says so, as Excel by .xls/.xlsx extension, and
        ''' as Access otherwise. Strings of the form user/password@target open Oracle when the
        ''' target has no dot and SQL Server when it does. Factory methods produce matching SQLite
        ''' or OleDb commands, adapters and builders.
        ''' </summary>
        Public Class SipConnection
            Private meConnection As DbConnection = Nothing
            Private meDatabaseType As ConnectionType = ConnectionType.notSet
            Private meDatabasePath As String = ""
            Private meDatabasePassword As String = ""
            ''' <summary>
            ''' Aliases attached through AttachDb; Close detaches all of them before closing.
            ''' </summary>
            Private attachDbLst As New Generic.Dictionary(Of String, String)

            ''' <summary>
            ''' The last two members are aliases with the same values as oracle and access, so
            ''' comparisons treat them as equal.
            ''' </summary>
            Enum ConnectionType
                notSet = 0
                oracle = 1
                access = 2
                excel = 3
                sqlServer = 4
                mySql = 5
                sqLite = 6
                ' Other parts' names for these types.
                CT_ORACLE = oracle
                MsAccess2007 = access
            End Enum

            Sub New()
            End Sub

            ''' <summary>
            ''' Failures here are not raised; callers see them only through State.
            ''' </summary>
            Sub New(ByVal inDatabasePath As String)
                Open(inDatabasePath, "", False, Nothing)
            End Sub

            ReadOnly Property DatabasePassword() As String
                Get
                    Return meDatabasePassword
                End Get
            End Property

            ''' <summary>
            ''' Builds the connection string through a throwaway instance because
            ''' GetSQLiteConnection is an instance method, opens with the old password and sets the
            ''' new one. Any failure is reported and gives False.
            ''' </summary>
            Shared Function SetPassword(ByVal inDatabasePath As String, ByVal oldPw As String, ByVal newPw As String) As Boolean
                Try
                    Dim sipCnn As New SipConnection
                    Using cnn As New SQLiteConnection(sipCnn.GetSQLiteConnection(inDatabasePath, oldPw, False))
                        cnn.Open()
                        cnn.ChangePassword(newPw)
                        cnn.Close()
                    End Using
                    Return True
                Catch ex As Exception
                    ErrorReporting.ReportError(ex)
                    Return False
                End Try
            End Function

            ''' <summary>
            ''' The cast fails for OleDb connections, which ends in False; the stored password
            ''' changes only after ChangePassword succeeds.
            ''' </summary>
            Function SetPassword(ByVal pw As String) As Boolean
                Try
                    CType(meConnection, SQLiteConnection).ChangePassword(pw)
                    meDatabasePassword = pw
                    Return True
                Catch ex As Exception
                    ErrorReporting.ReportError(ex)
                    Return False
                End Try
            End Function

            ''' <summary>
            ''' Creates the file, opens it without a password and then applies pw. The path is
            ''' stored only when every step succeeded; any failure is reported and gives False.
            ''' </summary>
            Function CreateDb(ByVal inDatabasePath As String, ByVal pw As String) As Boolean
                Try
                    SQLiteConnection.CreateFile(inDatabasePath)
                    meConnection = New SQLiteConnection(Me.GetSQLiteConnection(inDatabasePath, "", False))
                    meDatabaseType = ConnectionType.sqLite
                    meConnection.Open()
                    Me.SetPassword(pw)
                    meDatabasePath = inDatabasePath
                    Return True
                Catch ex As Exception
                    ErrorReporting.ReportError(ex)
                    Return False
                End Try

            End Function

            ''' <summary>
            ''' File checks come before the user/password@target tests, so an existing file never
            ''' gets treated as an Oracle or SQL Server string. A path that is neither an existing
            ''' file nor such a string returns False with a FileNotFoundException in outex, without
            ''' reporting. Path and password are stored only after the connection has opened.
            ''' </summary>
            Function Open(ByVal inDatabasePath As String, ByVal inPw As String, ByVal bReadOnly As Boolean, ByRef outex As Exception) As Boolean
                Try
                    Dim sqlCnn As SQLiteConnection
                    If File.Exists(inDatabasePath) Or inDatabasePath.Trim.ToLower.Equals(":memory:") Then
                        If Me.IsSQlLite(inDatabasePath) Then
                            If inDatabasePath.Length > 2 Then
                                Dim addSQLLiteExtPrefix = False
                                ' A path starting with two backslashes gets two more in front, so
                                ' "\\srv\share\a.db" becomes "\\\\srv\share\a.db"; a path that
                                ' already starts with four is left alone.
                                If inDatabasePath.Length > 4 AndAlso inDatabasePath.ToLower.Trim.StartsWith("\\\\") Then
                                    addSQLLiteExtPrefix = True
                                End If
                                'wenn der string eines unc-string ist, dann auch prüfen ob der prefix schon drin ist.
                                If Not addSQLLiteExtPrefix Then
                                    'unc-strings müssen aussehen wie "\\\\server\\pfad". Bei nur zwei Backslashemn
                                    'will Sqllite trotztem immer einen drei Backslashes im Namen haben, deshalb muss ich
                                    'da eine nachtürlich schlechte SonderRoutine einbauen
                                    If inDatabasePath.Substring(0, 2) = "\\" Then inDatabasePath = "\\" & inDatabasePath
                                End If

                            End If
                            meConnection = New SQLiteConnection(Me.GetSQLiteConnection(inDatabasePath, inPw, bReadOnly))
                            meDatabaseType = ConnectionType.sqLite
                        ElseIf Right(inDatabasePath.Trim, 4).ToLower.Equals(".xls") Then
                            meConnection = New OleDbConnection(Me.GetExcelConnectionString(inDatabasePath, False))
                            meDatabaseType = ConnectionType.excel
                        ElseIf Right(inDatabasePath.Trim, 5).ToLower.Equals(".xlsx") Then
                            meConnection = New OleDbConnection(Me.GetExcelConnectionString(inDatabasePath, True))
                            meDatabaseType = ConnectionType.excel
                        Else
                            meConnection = New OleDbConnection(Me.GetAccessConnectionString(inDatabasePath, inPw))
                            meDatabaseType = ConnectionType.access
                        End If
                    ElseIf IsOraConnection(inDatabasePath) Then
                        meConnection = New OleDbConnection(Me.GetOraConnectionString(inDatabasePath))
                        meDatabaseType = ConnectionType.oracle
                    ElseIf IsSqlServerConnection(inDatabasePath) Then
                        meConnection = New OleDbConnection(Me.GetSqlServerConnectionString(inDatabasePath))
                        meDatabaseType = ConnectionType.sqlServer
                    Else
                        outex = New FileNotFoundException("File not found: " & inDatabasePath)
                        Return False
                    End If
                    sqlCnn = New SQLiteConnection
                    meConnection.Open()
                    meDatabasePath = inDatabasePath
                    meDatabasePassword = inPw
                    Return True

                Catch ex As Exception
                    ErrorReporting.ReportError(ex)
                    outex = ex
                    Return False
                End Try
            End Function

            ''' <summary>
            ''' The aliases are first copied into an array because DetachDb removes entries from
            ''' attachDbLst, which would break a loop over its Values.
            ''' </summary>
            Sub Close()
                Dim lDbs(attachDbLst.Count - 1) As String
                Dim adb As String

                Dim c As Integer = 0
                For Each adb In attachDbLst.Values
                    lDbs(c) = adb
                    c += 1
                Next
                For c = 0 To lDbs.Length - 1
                    Me.DetachDb(lDbs(c))

                Next

                meConnection.Close()
            End Sub

            ''' <summary>
            ''' The file path is passed as a parameter while the alias is concatenated into the SQL.
            ''' An existing attachment under the same alias is detached first, so attaching again
            ''' replaces it. Only SQLite is supported, and the alias is recorded only after the
            ''' statement succeeded.
            ''' </summary>
            Function AttachDb(ByVal attachDbPath As String, ByVal attachNme As String) As Boolean
                Dim sql As String = "ATTACH DATABASE @attachPath as " & attachNme
                If Me.DatabaseType <> ConnectionType.sqLite Then Return False

                Try
                    Me.DetachDb(attachNme)
                    Dim dbc As DbCommand = Me.GetSqlCommand(sql)
                    Dim pathPar As DbParameter = dbc.CreateParameter
                    pathPar.ParameterName = "@attachPath"
                    pathPar.Value = attachDbPath
                    dbc.Parameters.Add(pathPar)
                    dbc.ExecuteNonQuery()
                    attachDbLst.Add(attachNme, attachNme)
                    Return True
                Catch ex As Exception
                    ErrorReporting.ReportError(ex)
                    Return False
                End Try
            End Function

            ''' <summary>
            ''' An alias not attached through AttachDb counts as success without running SQL; the
            ''' alias is removed from the list only after DETACH succeeds.
            ''' </summary>
            Function DetachDb(ByVal attachNme As String) As Boolean
                If Not attachDbLst.ContainsKey(attachNme) Then Return True
                Dim sql As String = "DETACH DATABASE '" & attachNme & "'"
                If Me.DatabaseType <> ConnectionType.sqLite Then Return False
                Try
                    Dim dbc As DbCommand = Me.GetSqlCommand(sql)
                    dbc.ExecuteNonQuery()
                    attachDbLst.Remove(attachNme)
                    Return True
                Catch ex As Exception
                    ErrorReporting.ReportError(ex)
                    Return False
                End Try

            End Function


            Function BeginTransaction() As DbTransaction
                Return meConnection.BeginTransaction
            End Function

            ReadOnly Property DBConnection() As DbConnection
                Get
                    Return meConnection
                End Get
            End Property

            ReadOnly Property DatabasePath() As String
                Get
                    Return meDatabasePath
                End Get
            End Property

            ReadOnly Property DatabaseType() As ConnectionType
                Get
                    Return meDatabaseType
                End Get
            End Property

            ReadOnly Property State() As ConnectionState
                Get
                    If meConnection Is Nothing Then Return ConnectionState.Closed
                    Return meConnection.State
                End Get
            End Property

            ''' <summary>
            ''' The meaning of each position in restrictionValues depends on the provider behind
            ''' meConnection.
            ''' </summary>
            Function GetSchema(ByVal collectionName As String, ByVal restrictionValues() As String) As DataTable
                Return meConnection.GetSchema(collectionName, restrictionValues)
            End Function

            Function GetSchema(ByVal collectionName As String) As DataTable
                Return meConnection.GetSchema(collectionName)
            End Function

            ''' <summary>
            ''' Every non-SQLite type was opened through OleDb in Open, so the cast matches the
            ''' connection created there; the same split holds for the adapter and the command
            ''' builder below.
            ''' </summary>
            Function GetSqlCommand(ByVal inSql As String) As DbCommand
                If Me.DatabaseType = ConnectionType.sqLite Then
                    Return New SQLiteCommand(inSql, CType(meConnection, SQLiteConnection))
                Else
                    Return New OleDbCommand(inSql, CType(meConnection, OleDbConnection))
                End If
            End Function

            Function GetDataAdapter(ByVal inSql As String) As DbDataAdapter
                If Me.DatabaseType = ConnectionType.sqLite Then
                    Return New SQLiteDataAdapter(inSql, CType(meConnection, SQLiteConnection))
                Else
                    Return New OleDbDataAdapter(inSql, CType(meConnection, OleDbConnection))
                End If
            End Function

            Function GetCommandBuilder(ByVal inAdapter As DbDataAdapter) As DbCommandBuilder
                If Me.DatabaseType = ConnectionType.sqLite Then
                    Return New SQLiteCommandBuilder(CType(inAdapter, SQLiteDataAdapter))
                Else
                    Return New OleDbCommandBuilder(CType(inAdapter, OleDbDataAdapter))
                End If
            End Function

            Private Function GetSqlServerConnectionString(ByVal inCnnStr As String) As String
                Dim oraPw As String = ""
                Dim oraUsr As String = ""
                Dim oraDb As String = ""
                Dim oraDbServer As String = ""
                Dim oraDbInst = ""

                GetOraPar(inCnnStr, oraUsr, oraPw, oraDb)

                If oraDb.Contains(".") Then
                    Dim bPos As Integer
                    Dim ePos As Integer
                    bPos = oraDb.IndexOf(".")
                    ePos = oraDb.IndexOf(".", bPos + 1)
                    If bPos > -1 Then
                        oraDbServer = oraDb.Substring(0, bPos).Trim("."c)
                    End If
                    If ePos > -1 Then
                        oraDbInst = oraDb.Substring(bPos, ePos - bPos).Trim("."c)
                        oraDb = oraDb.Substring(ePos).Trim("."c)
                    End If
                End If


                Return "Provider=SQLOLEDB;OLEDB.NET=True;Data Source=" & oraDbServer & "\" & oraDbInst _
                    & ";Initial Catalog=" & oraDb _
                    & ";User ID=" & oraUsr _
                    & ";Password=" & oraPw
            End Function

            ''' <summary>
            ''' The whole part after "@" becomes the OLE DB Data Source.
            ''' </summary>
            Private Function GetOraConnectionString(ByVal inCnnStr As String) As String

                Dim oraPw As String = ""
                Dim oraUsr As String = ""
                Dim oraDb As String = ""

                GetOraPar(inCnnStr, oraUsr, oraPw, oraDb)

                Return "Provider=OraOLEDB.ORACLE;OLEDB.NET=True;Password=" & oraPw _
                    & ";User ID=" & oraUsr _
                    & ";Data Source=" & oraDb
            End Function

            ''' <summary>
            ''' .xlsx uses the ACE 12.0 driver with Excel 12.0 properties; .xls uses Jet 4.0 with
            ''' Excel 5.0 properties.
            ''' </summary>
            Private Function GetExcelConnectionString(ByVal inCnnStr As String, ByVal isXLSX As Boolean) As String
                If isXLSX Then
                    Return "Provider=Microsoft.ACE.OLEDB.12.0;Persist Security Info=False;Data Source=" & inCnnStr & ";Extended Properties=Excel 12.0"
                Else
                    Return "Provider=Microsoft.Jet.OLEDB.4.0;Persist Security Info=False;Data Source=" & inCnnStr & ";Extended Properties=Excel 5.0"
                End If
            End Function

            ''' <summary>
            ''' A blank password is replaced by GetDatabasePassword before building the Jet string.
            ''' </summary>
            Private Function GetAccessConnectionString(ByVal inCnnStr As String, ByVal inPw As String) As String
                If inPw.Trim.Length = 0 Then inPw = Me.GetDatabasePassword
                Return "Provider=Microsoft.Jet.OLEDB.4.0;Persist Security Info=False;Data Source=" & inCnnStr & _
                    ";Jet OLEDB:Database Password=" & inPw & ";"
            End Function

            ''' <summary>
            ''' Builds a System.Data.SQLite connection string; the password part is added only when
            ''' inPw is not empty. For "c:\a.db" read-only without password the result is "Data
            ''' Source=c:\a.db;UseUTF16Encoding=False; Read Only=True;".
            ''' </summary>
            Function GetSQLiteConnection(ByVal inCnnStr As String, ByVal inPw As String, ByVal bReadOnly As Boolean) As String
                Dim us16 As String = "UseUTF16Encoding=False;"
                Dim connstr As String = String.Format("Data Source={0};" & us16, inCnnStr)
                If bReadOnly Then
                    connstr &= " Read Only=True;"
                End If
                If inPw.Length > 0 Then
                    connstr &= "Password=" & inPw & ";"
                End If

                Return connstr

            End Function

            ''' <summary>
            ''' Splits "user/password@target" at the first "/" and the first "@", which must come in
            ''' that order; "usr/pw@db1" gives usr, pw and db1. On failure all three outputs are
            ''' empty and the result is False.
            ''' </summary>
            Shared Function GetOraPar(ByVal oraStr As String, ByRef oraUsr As String, ByRef oraPw As String, ByRef oraDb As String) As Boolean
                Dim bSuccess As Boolean = False
                Dim p1 As Integer = oraStr.IndexOf("/")
                Dim p2 As Integer = oraStr.IndexOf("@")
                oraUsr = ""
                oraPw = ""
                oraDb = ""
                If p1 < 0 Or p2 < 0 Or p1 > p2 Then
                    bSuccess = False
                Else
                    oraUsr = oraStr.Substring(0, p1)
                    oraPw = oraStr.Substring(p1 + 1, p2 - p1 - 1)
                    oraDb = oraStr.Substring(p2 + 1)
                    bSuccess = True
                End If
                Return bSuccess
            End Function

            ''' <summary>
            ''' User and password results are discarded; the string counts as SQL Server when it
            ''' parses and the target contains a dot. The Boolean comes back boxed as Object, and
            ''' Open uses it directly as a condition.
            ''' </summary>
            Shared Function IsSqlServerConnection(ByVal str As String) As Object
                Dim oraDb As String = ""
                If GetOraPar(str, "", "", oraDb) Then
                    Return oraDb.Contains(".")
                Else
                    Return False
                End If
            End Function

            ''' <summary>
            ''' The counterpart of IsSqlServerConnection: it parses and the target has no dot, so a
            ''' string is never both.
            ''' </summary>
            Shared Function IsOraConnection(ByVal oraStr As String) As Boolean
                Dim oraDb As String = ""
                Return GetOraPar(oraStr, "", "", oraDb) AndAlso Not oraDb.Contains(".")
            End Function

            Private Function GetDatabasePassword() As String
                Return "YOUR_DATABASE_PASSWORD"
            End Function

            ''' <summary>
            ''' A ".db" extension alone is enough. Otherwise the first six bytes are read as
            ''' characters and compared case-insensitively with "sqlite", and files of five bytes or
            ''' less give False. ":memory:" counts as SQLite, and any error gives False.
            ''' </summary>
            Shared Function IsSQlLite(ByVal dbPath As String) As Boolean
                Dim retVal As Boolean = False
                Try

                    If File.Exists(dbPath) Then
                        Dim fi As New FileInfo(dbPath)
                        If fi.Extension.ToLower.Equals(".db") Then
                            Return True
                        End If
                        Dim fs As New FileStream(dbPath, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                        Dim actStr As String = ""
                        Dim arr(5) As Byte
                        If fs.Length > 5 Then
                            fs.Read(arr, 0, 6)
                            For i As Integer = 0 To arr.Length - 1
                                actStr &= Convert.ToChar(arr(i))
                            Next
                            If actStr.Trim.ToLower.Equals("sqlite") Then retVal = True
                        End If
                        fs.Close()
                    ElseIf dbPath.Trim.ToLower.Equals(":memory:") Then
                        Return True
                    End If
                    Return retVal
                Catch ex As Exception
                    ErrorReporting.ReportError(ex)
                    Return False
                End Try
            End Function

        End Class

        ''' <summary>
        ''' Supplies the provider-specific metadata collection names, so the schema queries in
        ''' Connector and RecordSet work for SQLite and OleDb alike.
        ''' </summary>
        Public Class SipMetaDataCollectionNames
            Private meConnection As SipConnection = Nothing

            Sub New(ByVal inConnection As SipConnection)
                meConnection = inConnection
            End Sub

            ReadOnly Property Indexes() As String
                Get
                    If meConnection.DatabaseType = SipConnection.ConnectionType.sqLite Then
                        Return System.Data.SQLite.SQLiteMetaDataCollectionNames.Indexes
                    Else
                        Return OleDbMetaDataCollectionNames.Indexes
                    End If
                End Get
            End Property

            ReadOnly Property Columns() As String
                Get
                    If meConnection.DatabaseType = SipConnection.ConnectionType.sqLite Then
                        Return System.Data.SQLite.SQLiteMetaDataCollectionNames.Columns
                    Else
                        Return OleDbMetaDataCollectionNames.Columns
                    End If
                End Get
            End Property

        End Class

        ''' <summary>
        ''' Imports an XML document into existing tables through a Connector.
        ''' </summary>
        Public Class XMLToDatabase

            ''' <summary>
            ''' The whole import runs in one transaction on db: it is committed on success and
            ''' rolled back on invalid XML or any exception. The transaction starts before the
            ''' validity check, which is why the rollback also covers the invalid case.
            ''' </summary>
            Function Start(ByRef db As Connector, ByVal xml As String, ByRef outEx As Exception) As Boolean
                Dim bRetVal As Boolean = False
                Try
                    Dim sx As New XML.Manager(xml)
                    db.BeginTransaction()

                    If sx.IsValid Then

                        WriteToDb(db, sx)
                        bRetVal = True
                    Else
                        outEx = New Exception(sx.LastMessage)
                        bRetVal = False
                    End If
                Catch ex As Exception
                    ErrorReporting.ReportError(ex)
                    outEx = ex
                    bRetVal = False
                End Try
                If bRetVal Then db.CommitTransaction() Else db.RollbackTransaction()
                Return bRetVal
            End Function

            ''' <summary>
            ''' Each child of the root names a table. Only tables that XML.Manager accepts through
            ''' SetTable and that can be queried are written; the others are skipped without error.
            ''' The recordset is created after BeginTransaction and so runs inside the import
            ''' transaction.
            ''' </summary>
            Private Sub WriteToDb(ByRef db As Connector, ByRef x As XML.Manager)
                Dim actRec As RecordSet
                For Each actNode As System.Xml.XmlNode In x.RootNode.ChildNodes
                    If x.SetTable(actNode.Name) Then
                        actRec = db.GetRecordSet("select * from " & actNode.Name)
                        If actRec.LastQuerySuccessful Then
                            'hier faengt der Spass an
                            WriteTabToDb(actRec, x)
                        End If
                    End If
                Next
            End Sub

            ''' <summary>
            ''' Adds one row per XML record and sets each field through FormatValue, returning the
            ''' number of rows added. The flush check comes before adding, so after 1000 rows they
            ''' are saved just before the 1001st is added. Remaining rows are saved at the end, and
            ''' the recordset is closed.
            ''' </summary>
            Private Function WriteTabToDb(ByRef rs As RecordSet, ByRef x As XML.Manager) As Long

                Dim actRecCnt As Long = 0
                Dim updCnt As Long = 0
                Dim clList As DataColumnCollection = rs.Columns

                While Not x.EOF

                    If updCnt = 1000 Then

                        rs.Update()
                        updCnt = 0

                    End If

                    updCnt += 1
                    actRecCnt += 1
                    rs.AddNew()

                    For Each atNode As System.Xml.XmlNode In x.ActRow.ChildNodes
                        Dim fmtVal As Object = DBNull.Value
                        Dim succ As Boolean = False
                        fmtVal = FormatValue(atNode.Name, x, clList, succ)
                        ' When FormatValue reports no success, the field keeps the default AddNew
                        ' gave it.
                        If succ Then rs(atNode.Name) = fmtVal
                    Next
                    x.MoveNext()
                End While

                If updCnt > 0 Then

                    rs.Update()

                End If

                rs.Close()

                Return actRecCnt
            End Function

            ''' <summary>
            ''' String columns take the XML text, but empty text reports no success, so the column
            ''' keeps its default. Date columns go through ValDate and every other column type
            ''' through ValNum. Names without a matching column report no success. An exception
            ''' returns DBNull with success still True, so the caller writes DBNull into that field.
            ''' </summary>
            Private Function FormatValue(ByVal atNme As String, ByRef x As XML.Manager, ByVal colList As DataColumnCollection, ByRef success As Boolean) As Object
                Dim retVal As Object = Nothing
                Try
                    success = True
                    If colList.Contains(atNme) Then

                        If colList.Item(atNme).DataType Is GetType(String) Then
                            retVal = x.ValStr(atNme)
                            If retVal.Length = 0 Then
                                success = False
                                retVal = ""
                            End If
                        ElseIf colList.Item(atNme).DataType Is GetType(Date) Or colList.Item(atNme).DataType Is GetType(DateTime) Then
                            retVal = x.ValDate(atNme)
                        Else
                            retVal = x.ValNum(atNme)
                        End If
                    Else
                        success = False
                        retVal = x.ValStr(atNme)
                    End If
                    Return retVal
                Catch ex As Exception
                    ErrorReporting.ReportError(ex)
                    Return DBNull.Value
                End Try

            End Function


        End Class
    End Class

End Namespace
