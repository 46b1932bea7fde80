Imports IxsaLix.Data
''' <summary>
''' class that acts as 
''' interface to the the option database
''' </summary>
''' <remarks></remarks>
Public Class OptionList
    Inherits Dictionary(Of String, OptionValue)

    ''' <summary>
    ''' Selects which table the list reads and writes and which database file the Database property
    ''' opens. A value with no branch in GetValueFromDB (Login, SQLite3) returns a default
    ''' OptionValue without reading a table.
    ''' </summary>
    Public Enum DatabaseType
        Options = 1
        Init = 2
        InavInit = 3
        Specific = 4
        Login = 5
        SQLite3 = 6
    End Enum

    ''' <summary>
    ''' Opened lazily by the Database property or explicitly by SetDatabase; once its state is
    ''' Closed it is dropped and reopened on next use.
    ''' </summary>
    Private meDB As Database.Connector = Nothing
    Private meType As DatabaseType = DatabaseType.Options

    Public Sub New(ByVal inType As DatabaseType)
        meType = inType
    End Sub
    ''' <summary>
    ''' - If option is not found in a local list then it is read from database
    ''' - If a new option is read from database then it is also added to a local list 
    ''' - Methods is thread safe
    ''' </summary>
    ''' <param name="optName"></param>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Default Public Overloads ReadOnly Property Item(ByVal optName As String) As OptionValue
        Get
            ' Keys are stored lower-cased, so lookups ignore case; a cached entry is returned
            ' without any database access.
            SyncLock GlobMain.IOLockObject
                If ContainsKey(optName.ToLower) Then
                    Return MyBase.Item(optName.ToLower)
                End If
            End SyncLock

            ' The database read runs outside the lock, so two threads missing the same key can
            ' both query; the re-check below keeps only the first result in the cache, while each
            ' caller still gets its own object. A name with no row is cached too, as a default
            ' OptionValue, so later reads skip the database until SetOption replaces it.
            Dim retValue As OptionValue = GetValueFromDB(optName)

            SyncLock GlobMain.IOLockObject
                Try
                    If Not ContainsKey(optName.ToLower) Then
                        Add(optName.ToLower, retValue)
                    End If
                Catch ex As Exception
                    IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
                End Try
            End SyncLock
            Return retValue
        End Get
    End Property

    ''' <summary>
    ''' Writes are delete-then-insert: the old row and the cached entry are removed first, then a
    ''' new row is inserted and inOpt itself, not a copy, is cached under its lower-cased name.
    ''' inOpt2 is only used for Login, as the password.
    ''' </summary>
    Public Sub SetOption(ByVal inOpt As OptionValue, Optional inOpt2 As OptionValue = Nothing)
        If meType = DatabaseType.Options Then
            Database.Execute(String.Format("delete from Options where lower(nme) = '{0}'", SqlStr(inOpt.Name.ToLower)))

            SyncLock GlobMain.IOLockObject
                If Me.ContainsKey(inOpt.Name.ToLower) Then
                    Me.Remove(inOpt.Name.ToLower)
                End If
            End SyncLock

            ' An empty Text value acts as a delete: the row is gone and, because of this early
            ' return, nothing is cached, so the next read queries the database again.
            If inOpt.Type = OptionType.Text And inOpt.ValText.Length = 0 Then Return

            Dim sqlCmd As String = ""
            Dim sqlVarNme As String = ""
            Dim sqlVarVal As String = ""
            ' Each type writes into its own column; e.g. a Bool option "AutoSave" set to True
            ' becomes insert into Options (nme, typ, valB) values('AutoSave',4,1).
            If inOpt.Type = OptionType.Number Then
                sqlVarNme = "valN"
                sqlVarVal = inOpt.ValNum.ToString
            ElseIf inOpt.Type = OptionType.Text Then
                sqlVarNme = "valT"
                sqlVarVal = "'" & SqlStr(inOpt.ValText) & "'"
            ElseIf inOpt.Type = OptionType.Memo Then
                sqlVarNme = "valM"
                sqlVarVal = "'" & SqlStr(inOpt.ValText) & "'"
            ElseIf inOpt.Type = OptionType.Bool Then
                sqlVarNme = "valB"
                sqlVarVal = CStr(IIf(inOpt.ValBool, "1", "0"))
            End If
            sqlCmd = "insert into Options (nme, typ, " & sqlVarNme & ") values('" & SqlStr(inOpt.Name) & "'," & _
                    Convert.ToInt32(inOpt.Type).ToString & "," & sqlVarVal & ")"

            Database.Execute(sqlCmd)

        ElseIf meType = DatabaseType.Init Then

            Database.Execute(String.Format("delete from Init where lower(Par) = '{0}'", SqlStr(inOpt.Name.ToLower)))

            SyncLock GlobMain.IOLockObject
                If Me.ContainsKey(inOpt.Name.ToLower) Then
                    Me.Remove(inOpt.Name.ToLower)
                End If
            End SyncLock
            ' Init stores every option as text in the Value column, whatever its Type.
            Database.Execute(String.Format("insert into Init (Par, [Value]) values('{0}', '{1}')", SqlStr(inOpt.Name), SqlStr(inOpt.ValText)))
        ElseIf meType = DatabaseType.InavInit Then
            Database.Execute(String.Format("delete from Init where lower(Par) = '{0}'", SqlStr(inOpt.Name.ToLower)))

            SyncLock GlobMain.IOLockObject
                If Me.ContainsKey(inOpt.Name.ToLower) Then
                    Me.Remove(inOpt.Name.ToLower)
                End If
            End SyncLock
            ' Only Text and Number are written here; an option of any other type is deleted from
            ' Init but still cached below.
            If inOpt.Type = OptionType.Text Then
                Database.Execute(String.Format("insert into Init (Par, valStr) values('{0}', '{1}')", SqlStr(inOpt.Name), SqlStr(inOpt.ValText)))
            ElseIf inOpt.Type = OptionType.Number Then
                Database.Execute(String.Format("insert into Init (Par, valLng) values('{0}', '{1}')", SqlStr(inOpt.Name), inOpt.ValNum))
            End If
        ElseIf meType = DatabaseType.Login Then
            ' The Login table is created on first write, so an options database without it still
            ' works.
            If Not Database.TableExists("Login") Then
                Database.Execute(String.Format("CREATE TABLE ""Login"" ([usrNme] TEXT(253) PRIMARY KEY, [pw] TEXT(253), [tme] TEXT(23))"))
            End If

            Database.Execute(String.Format("delete from Login where lower(usrNme) = '{0}'", SqlStr(inOpt.Name.ToLower)))
            SyncLock GlobMain.IOLockObject
                If Me.ContainsKey(inOpt.Name.ToLower) Then
                    Me.Remove(inOpt.Name.ToLower)
                End If
            End SyncLock

            If inOpt.Type = OptionType.Text And inOpt.ValText.Length = 0 Then Return
            ' Without a second option there is no password, so the call only deletes and caches
            ' nothing.
            If inOpt2 Is Nothing Then Return
            ' The stored user row is keyed by inOpt.ValText, not inOpt.Name; deleting it first
            ' keeps the primary key unique when the same user is saved again, and tme records the
            ' time that GetLoginUsrNmePwLst uses to pick the last user.
            Database.Execute(String.Format("delete from Login where (usrNme) = '" & SqlStr(inOpt.ValText) & "'"))
            Database.Execute(String.Format("insert into Login (usrNme,pw,tme) values('{0}','{1}','{2}')", SqlStr(inOpt.ValText), SqlStr(inOpt2.ValText), DateTime.Now.ToString))
        End If

        ' Reached by every type that did not return early, including Specific and SQLite3, which
        ' only update the cache.
        SyncLock GlobMain.IOLockObject
            If Not ContainsKey(inOpt.Name.ToLower) Then
                Add(inOpt.Name.ToLower, inOpt)
            End If
        End SyncLock
    End Sub

    ''' <summary>
    ''' Doubles single quotes so values can sit inside SQL string literals, e.g. it's becomes it''s;
    ''' Nothing is returned unchanged.
    ''' </summary>
    Private Shared Function SqlStr(ByVal inVal As String) As String
        If inVal Is Nothing Then Return inVal
        Return inVal.Replace("'", "''")
    End Function

    Private Function GetValueFromDB(ByVal optName As String) As OptionValue
        ' Starts as a default value under the requested name; if no row is found or the query
        ' fails, this default is returned as it is.
        Dim retOpt As New OptionValue(optName, Nothing)
        If meType = DatabaseType.Options Then
            Dim rs As Database.RecordSet = Database.GetRecordSet(String.Format("select typ, valN, valT, valM, valB from Options where lower(nme) = '{0}'", SqlStr(optName.ToLower)))

            If rs IsNot Nothing Then
                If rs.LastQuerySuccessful AndAlso rs.ReadNext Then
                    ' typ picks which value column holds the data; the other columns are ignored.
                    retOpt.Type = CType(rs.ValNum("typ"), OptionType)
                    If retOpt.Type = OptionType.Number Then
                        retOpt.ValNum = rs.ValNum("valN")
                    ElseIf retOpt.Type = OptionType.Text Then
                        retOpt.ValText = rs.ValStr("valT")
                    ElseIf retOpt.Type = OptionType.Memo Then
                        retOpt.ValText = rs.ValStr("valM")
                    ElseIf retOpt.Type = OptionType.Bool Then
                        retOpt.ValBool = rs.ValBool("valB")
                    End If
                End If
                rs.Close()
            End If
        ElseIf meType = DatabaseType.Init Then
            Dim rs As Database.RecordSet = Database.GetRecordSet(String.Format("select Value from Init where lower(Par) = '{0}'", SqlStr(optName.ToLower)))
            retOpt.Type = OptionType.Text
            If rs IsNot Nothing Then
                If rs.LastQuerySuccessful AndAlso rs.ReadNext Then
                    retOpt.ValText = rs.ValStr("Value")
                End If
                rs.Close()
            End If
        ElseIf meType = DatabaseType.InavInit Then
            Dim rs As Database.RecordSet = Database.GetRecordSet(String.Format("select valStr, valLng from Init where lower(Par) = '{0}'", SqlStr(optName.ToLower)))
            ' InavInit rows carry both a string and a number, so both are read, and Type is Text
            ' either way.
            retOpt.Type = OptionType.Text
            If rs IsNot Nothing Then
                If rs.LastQuerySuccessful AndAlso rs.ReadNext Then
                    retOpt.ValText = rs.ValStr("valStr")
                    retOpt.ValNum = CLng(rs.ValStr("valLng"))
                End If
                rs.Close()
            End If
        ElseIf meType = DatabaseType.Specific Then
            ' SpecificPaths is only read here; SetOption has no branch that writes it.
            Dim rs As Database.RecordSet = Database.GetRecordSet(String.Format("select pathVal from SpecificPaths where lower(pathName) = '{0}'", SqlStr(optName.ToLower)))
            retOpt.Type = OptionType.Text
            If rs IsNot Nothing Then
                If rs.LastQuerySuccessful AndAlso rs.ReadNext Then
                    retOpt.ValText = rs.ValStr("pathVal")
                End If
                rs.Close()
            End If
        End If
        Return retOpt
    End Function

    ''' <summary>
    ''' Returns a table mapping user name to stored password and sets lastUsr to the user whose tme
    ''' is latest; lastUsr is left unchanged when there are no rows.
    ''' </summary>
    Public Function GetLoginUsrNmePwLst(ByRef lastUsr As String) As Hashtable
        Dim rs As Database.RecordSet = Database.GetRecordSet(String.Format("select * from Login"))
        Dim retHt As New Hashtable()
        ' Nothing for a DateTime is DateTime.MinValue, so the first row always sets tme and
        ' lastUsr; later rows replace them only with a later time.
        Dim tme As DateTime = Nothing
        Try
            If rs IsNot Nothing AndAlso rs.LastQuerySuccessful Then
                While rs.ReadNext
                    retHt.Add(rs.ValStr("usrNme"), rs.ValStr("pw"))
                    If tme = Nothing Or tme < Convert.ToDateTime(rs.ValStr("tme")) Then
                        tme = Convert.ToDateTime(rs.ValStr("tme"))
                        lastUsr = rs.ValStr("usrNme")
                    End If
                End While
            End If
            rs.Close()
        Catch ex As Exception
            IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
            If rs IsNot Nothing Then rs.Close()
            Return Nothing
        End Try
        Return retHt
    End Function

    ''' <summary>
    ''' Replaces the current connection with one to an explicit file and password; later calls use
    ''' it until its state becomes Closed, after which the Database property reopens the default
    ''' path for meType. On failure it throws rather than returning False.
    ''' </summary>
    Public Function SetDatabase(ByVal dbPath As String, ByVal dbPw As String) As Boolean
        CloseDatabase()
        meDB = New Database.Connector
        Dim dbError As Exception = Nothing
        If Not meDB.Connect(dbPath, dbPw, False, dbError) Then
            If dbError Is Nothing Then
                Throw New Exception("Could not connect to database")
            Else
                Throw dbError
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Options and Login share the options database, and InavInit and Specific share the last-used
    ''' database; a type with no branch leaves conOK False and throws.
    ''' </summary>
    Private ReadOnly Property Database() As Database.Connector
        Get
            If meDB IsNot Nothing Then
                If meDB.ConnectionState = ConnectionState.Closed Then
                    meDB = Nothing
                End If
            End If

            Dim conOK As Boolean = False

            If meDB Is Nothing Then
                Dim inavOpt As ExtendedInterface = ExtendedInterface.Default
                Dim connectError As Exception = Nothing
                meDB = New Database.Connector
                If meType = DatabaseType.Options Then
                    conOK = meDB.Connect(inavOpt.OptionsDbPath, connectError)
                ElseIf meType = DatabaseType.Init Then
                    conOK = meDB.Connect(inavOpt.InitDbPath, connectError)
                ElseIf meType = DatabaseType.InavInit Then
                    conOK = meDB.Connect(inavOpt.LastInavDbPath, connectError)
                ElseIf meType = DatabaseType.Specific Then
                    conOK = meDB.Connect(inavOpt.LastInavDbPath, connectError)
                ElseIf meType = DatabaseType.Login Then
                    conOK = meDB.Connect(inavOpt.OptionsDbPath, connectError)
                End If

                If Not conOK Then
                    If connectError Is Nothing Then
                        Throw New Exception("Could not connect to database")
                    Else
                        Throw connectError
                    End If
                End If
            End If

            Return meDB
        End Get
    End Property

    ''' <summary>
    ''' The reference is kept; the Database property checks its state before reuse.
    ''' </summary>
    Private Sub CloseDatabase()
        If meDB Is Nothing Then Return
        meDB.Close()
    End Sub
End Class

Public Enum OptionType
    Number = 1
    Text = 2
    Memo = 3
    Bool = 4
End Enum

''' <summary>
''' Holds one option; which value field is meaningful depends on Type, and the others keep their
''' defaults.
''' </summary>
Public Class OptionValue
    Public Name As String = ""
    Public Type As OptionType = OptionType.Number
    Public ValNum As Long = 0
    Public ValText As String = ""
    Public ValBool As Boolean = False

    Public Sub New()

    End Sub

    Public Sub New(ByVal inName As String, ByVal inType As OptionType)
        Type = inType
        Name = inName
    End Sub

    ''' <summary>
    ''' Convert.ToInt32 throws OverflowException when ValNum is outside the Integer range.
    ''' </summary>
    Public Property ValInt() As Integer
        Get
            Return Convert.ToInt32(ValNum)
        End Get
        Set(ByVal value As Integer)
            ValNum = Convert.ToInt64(value)
        End Set
    End Property
End Class
