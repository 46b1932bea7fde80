Imports IxsaLix.Data
Imports IxsaLix.Tools
Imports IxsaLix.Types
Imports IxsaLix.Logging

''' <summary>
''' Base for request handlers: a subclass overrides Process or InitTables and reaches the database,
''' the user and the session key through the protected properties.
''' </summary>
Public Class ServerObject
    Private mDB As Database.Connector = Nothing
    ''' <summary>
    ''' -1 marks a session key that has not been made yet; see Sid.
    ''' </summary>
    Private mSId As Long = -1

    ''' <summary>
    ''' Set by SetSpecificDBPath; when False, OpenDatabase takes the connector from Glob.
    ''' </summary>
    Private mUseSpecificDBPath As Boolean = False
    Private mSpecificDBPath As String = ""
    ''' <summary>
    ''' Set by SetSpecificUserInfo; when False, User reads Glob.GetUserInfo on every access.
    ''' </summary>
    Private mUseSpecificUserInfo As Boolean = False
    Private mSpecificUserInfo As New User(-99, "")

    ''' <summary>
    ''' The base handler does nothing and reports 0.
    ''' </summary>
    Public Overridable Function Process(ByVal inXML As String, ByRef outStr As String) As Integer
        Return 0
    End Function

    Public Sub SetSpecificUserInfo(ByVal usr As User)
        mSpecificUserInfo = usr
        mUseSpecificUserInfo = True
    End Sub

    Public Sub SetSpecificDBPath(ByVal inPath As String)
        mSpecificDBPath = inPath
        mUseSpecificDBPath = True
    End Sub

    ''' <summary>
    ''' With a specific path, a new connector is made with UseOpenedConnections off; otherwise Glob
    ''' supplies one. A failed connect is only logged, not raised.
    ''' </summary>
    Public Overridable Sub OpenDatabase()
        If mUseSpecificDBPath Then
            mDB = New Database.Connector
            mDB.UseOpenedConnections = False
            Dim err As Exception = Nothing
            If Not mDB.Connect(mSpecificDBPath, err) Then
                Dim txt = "cannot connect to database: " & mSpecificDBPath
                If Not err Is Nothing Then txt &= Environment.NewLine & err.Message
                Glob.Log(txt)
            End If
        Else
            mDB = Glob.GetDatabaseObject()
        End If
        ' Attaches an in-memory database under the MemDb prefix, so names such as
        ' memdb.tmpnetcmt_42 refer to scratch tables kept apart from the main schema.
        mDB.AttachDb(mDB.DatabasePath, ":memory:", MemDb)
    End Sub

    Public Overridable Sub CloseDatabase()
        If Not mDB Is Nothing Then mDB.Close()
    End Sub

    Public Overridable Sub InitTables()
        'all child objects have to decide how to use this function
    End Sub


    '==================================================================================================================
    '==================================================================================================================
    'PROPERTIES

    Protected ReadOnly Property MemDb() As String
        Get
            ' Always "memdb.", trailing dot included, so callers put it directly in front of a
            ' table name.
            Return GetMemDb()
        End Get
    End Property

    Public Shared Function GetMemDb() As String
        Return "memdb."
    End Function

    Protected ReadOnly Property DB() As Database.Connector
        Get
            ' Opens lazily on first use; later reads return the same connector.
            If mDB Is Nothing Then OpenDatabase()
            Return mDB
        End Get
    End Property

    Protected ReadOnly Property User() As User
        Get
            ' An injected user takes precedence over the global user info.
            If mUseSpecificUserInfo Then Return mSpecificUserInfo
            Return Glob.GetUserInfo()
        End Get
    End Property

    Protected ReadOnly Property Sid() As Long
        Get
            ' Created once per object and made non-negative, so a key of -42 becomes 42 and names
            ' built from it hold no minus sign.
            If mSId = -1 Then
                mSId = UniqueKey.CreateKey()
                If mSId < 0 Then mSId = -mSId
            End If
            Return mSId
        End Get
    End Property

    '==================================================================================================================
    '==================================================================================================================

    Protected Function MemIdListToXml(ByVal memIds() As Long) As String
        ' Ids {5, 7} give two row elements, with mid 5 and mid 7, inside the search and memids
        ' wrappers; an empty array gives only the wrappers.
        Dim sb As New Text.StringBuilder
        sb.Append("<search sipversion='1'><memids tabversion = '1'>")
        For Each mId As Long In memIds
            sb.Append("<row><mid>" & mId.ToString & "</mid></row>")
        Next
        sb.Append("</memids></search>")
        Return sb.ToString()
    End Function

    Protected Function GetIdListFromDb(ByVal sql As String, ByVal fldName As String) As Long()
        Dim rs As Database.RecordSet = Glob.GetRecordSet(DB, sql)
        Dim ids As New List(Of Long)
        ' A failed query returns an empty array instead of raising an error.
        If rs.LastQuerySuccessful Then
            Do While rs.ReadNext
                ids.Add(rs.ValNum(fldName))
            Loop
            rs.Close()
        End If
        Return ids.ToArray()
    End Function

    ''' <summary>
    ''' Overload for callers that do not need the super-admin flag.
    ''' </summary>
    Protected Function GetTreeId(ByVal usrId As Long) As Long
        Dim isSuperAdm As Long = 0
        Return GetTreeId(usrId, isSuperAdm)
    End Function

    Protected Function GetTreeId(ByVal usrId As Long, ByRef isSuperAdm As Long) As Long
        Dim rs As Database.RecordSet = Glob.GetRecordSet(DB, "Select treeId, issuperAdmin from inUsrTree where usrId = " & usrId.ToString)
        ' Only the first matching row is read; with no row, 0 comes back and isSuperAdm keeps the
        ' value passed in.
        Dim treeId As Integer = 0
        If rs.LastQuerySuccessful Then
            If rs.ReadNext Then
                treeId = rs.ValNum("treeid")
                isSuperAdm = rs.ValNum("issuperAdmin")
            End If
            rs.Close()
        End If
        Return treeId
    End Function

    Protected Function DateToSql(ByVal d As DateTime) As String
        ' Oracle needs to_date with an explicit format; other databases get a quoted yyyy-MM-dd
        ' HH:mm:ss literal.
        If DB.DatabaseType = Database.SipConnection.ConnectionType.Oracle Then
            Return "to_date ('" & d.ToString("yyyyMMddHHmmss") & "', 'YYYYMMDDHH24MISS')"
        End If
        Return "'" & d.ToString("yyyy-MM-dd HH:mm:ss") & "'"
    End Function

    ''' <summary>
    ''' Copies every column name as a field, then each record as a row; DateTime columns go through
    ''' ValDate so they keep their type, and all others are copied as strings.
    ''' </summary>
    Protected Sub CreateXmlTable(ByRef rs As Database.RecordSet, ByRef x As XML.Manager, ByVal tabName As String)
        x.AddTable(tabName)
        For col = 0 To rs.Columns.Count - 1
            x.AddField(rs.Columns(col).ColumnName)
        Next
        While rs.ReadNext
            x.AddNew()
            For col = 0 To rs.Columns.Count - 1
                If rs.Columns(col).DataType Is GetType(DateTime) Then
                    x.ValDate(rs.Columns(col).ColumnName) = rs.ValDate(rs.Columns(col).ColumnName)
                Else
                    x.ValStr(rs.Columns(col).ColumnName) = rs.ValStr(rs.Columns(col).ColumnName)
                End If
            Next
        End While
    End Sub
End Class
