Imports IxsaLix.Data.Database
Imports IxsaLix.Data.XML
Imports IxsaLix.Diagnostics

''' <summary>
''' Worker of Itf: sends the XMLRequest requests to the user server's InAdditionalField (process
''' 134, InAddFldNew) and reads the answers; writes the update data (SetSvrDataForUpdate) to the device's database.
''' Answers carry the tables of the user server's additional fields: fieldlist (id, name),
''' fieldvalues (id, docid, value, lmoduserid, lmodusername, lmodtime), info (actdate), and
''' urllist, grouplist for the URL and permission requests.
''' </summary>
Public Class AdditionalFields

    Private meSvrData As String = ""

#Region "Server"

    ''' <summary>
    ''' Passes the request to the user server's InAddFldNew process; the server fills outXml and
    ''' outRetId, and a negative outRetId counts as failure and gives a message with that number.
    ''' </summary>
    Private Function SendRequest(ByVal inXml As String, ByRef outXml As String, ByRef outRetId As Long, ByRef retMsg As String) As Boolean
        Try
            SipServerComm.SimpleInterface.ExecuteProcess(SipServerComm.ServerObject.Type.InAddFldNew, inXml, outXml, outRetId)
            If outRetId < 0 Then
                retMsg = "Server error " & outRetId.ToString
                Return False
            End If
            Return True
        Catch ex As Exception
            ' Exceptions are reported and then turned into a False result with the exception's
            ' text in retMsg, so callers never see the exception itself.
            ErrorReporting.ReportError(ex)
            retMsg = ex.Message
            Return False
        End Try
    End Function

    Private Function SendRequest(ByVal inXml As String, ByRef retMsg As String) As Boolean
        ' For requests where only success matters: the answer body and the returned id are thrown
        ' away.
        Return SendRequest(inXml, "", 0, retMsg)
    End Function

    Private Function GetResponse(ByVal inXml As String) As Manager
        Dim outXml As String = ""
        ' The send result and message are ignored here, so callers check Manager.IsValid before
        ' reading any table.
        SendRequest(inXml, outXml, 0, "")
        Return New Manager(outXml)
    End Function

    ''' <summary>
    ''' Adds (isUpdate False) or modifies a URL; returns the id the server answers.
    ''' </summary>
    Public Function AddUrl(ByVal usrId As Long, ByVal famId As Long, ByVal memId As Long, ByVal urlId As Long, _
                           ByVal strLink As String, ByVal strText As String, ByVal isUpdate As Boolean, ByRef retMsg As String) As Long
        Dim retId As Long = 0
        ' The answer body is discarded and only the id returned by the server is used; a failed
        ' send gives 0, and the message is in retMsg.
        If Not SendRequest(XMLRequest.AddUrl(usrId, famId, memId, urlId, strLink, strText, isUpdate), "", retId, retMsg) Then Return 0
        Return retId
    End Function

    Public Function RemoveUrl(ByVal usrId As Long, ByVal urlId As Long, ByRef retMsg As String) As Boolean
        Return SendRequest(XMLRequest.RemoveUrl(urlId, usrId), retMsg)
    End Function

    ''' <summary>
    ''' Rows of (urlId, link, text).
    ''' </summary>
    Public Function GetUrlList(ByVal usrId As Long, ByVal famId As Long, ByVal memId As Long, ByRef listCount As Long) As String(,)
        Dim urls As List(Of UrlObject) = ReadUrls(GetResponse(XMLRequest.GetUrlList(usrId, famId, memId, New Date(1600, 1, 1))))
        ' The array always has at least one row, so an empty answer gives a 1 x 3 array of
        ' Nothing; listCount (0 in that case) is the real row count. With three URLs the upper
        ' bound is 2.
        Dim lst(Math.Max(urls.Count - 1, 0), 2) As String
        For i As Integer = 0 To urls.Count - 1
            lst(i, 0) = urls(i).urlId.ToString
            lst(i, 1) = urls(i).Link
            lst(i, 2) = urls(i).Text
        Next
        listCount = urls.Count
        Return lst
    End Function

    ''' <summary>
    ''' Rows of (field id, field name).
    ''' </summary>
    Public Function GetList(ByVal usrId As Long, ByRef listCount As Long) As String(,)
        Dim x As Manager = GetResponse(XMLRequest.GetFieldNameList(usrId))
        Dim flds As New List(Of String())
        ' An invalid answer or one without the fieldlist table gives an empty list rather than an
        ' error.
        If x.IsValid AndAlso x.SetTable("fieldlist") Then
            Do Until x.EOF
                flds.Add(New String() {x.ValNum("id").ToString, x.ValStr("name")})
                x.MoveNext()
            Loop
        End If
        ' Same sizing as GetUrlList: at least one row, and listCount holds the true number of
        ' fields.
        Dim lst(Math.Max(flds.Count - 1, 0), 1) As String
        For i As Integer = 0 To flds.Count - 1
            lst(i, 0) = flds(i)(0)
            lst(i, 1) = flds(i)(1)
        Next
        listCount = flds.Count
        Return lst
    End Function

    Public Function AddField(ByVal usrId As Long, ByVal fieldName As String, ByRef retMsg As String) As Long
        Dim retId As Long = 0
        ' As in AddUrl, the new field's id comes from outRetId, and 0 means failure.
        If Not SendRequest(XMLRequest.AddField(fieldName, usrId), "", retId, retMsg) Then Return 0
        Return retId
    End Function

    Public Function RemoveField(ByVal usrId As Long, ByVal fieldId As Long, ByRef retMsg As String) As Boolean
        Return SendRequest(XMLRequest.RemoveField(fieldId, usrId), retMsg)
    End Function

    Public Function RenameField(ByVal usrId As Long, ByVal fieldId As Long, ByVal fieldName As String, ByRef retMsg As String) As Boolean
        Return SendRequest(XMLRequest.RenameField(usrId, fieldId, fieldName), retMsg)
    End Function

    Public Function SetFieldValue(ByVal usrId As Long, ByVal fieldId As Long, ByVal docId As Long, ByVal fieldVal As String, ByRef retMsg As String) As Boolean
        Return SendRequest(XMLRequest.SetField(usrId, fieldId, docId, fieldVal), retMsg)
    End Function

    ''' <summary>
    ''' The user's groups (GroupType) keyed by id; groupIsSet tells whether one is selected.
    ''' </summary>
    Public Function GetGroupPms(ByVal usrId As Long, ByVal fieldId As Long, ByRef groupIsSet As Boolean) As Hashtable
        Dim x As Manager = GetResponse(XMLRequest.GetGroupPms(fieldId, usrId))
        Dim hs As New Hashtable
        groupIsSet = False
        ' groupIsSet stays False when the answer is invalid or has no grouplist table.
        If x.IsValid AndAlso x.SetTable("grouplist") Then
            Do Until x.EOF
                Dim g As New GroupType
                g.Id = x.ValNum("id")
                g.Name = x.ValStr("name")
                g.IsSelected = x.ValBool("selected")
                ' Becomes True as soon as any row is marked selected.
                If g.IsSelected Then groupIsSet = True
                hs(g.Id) = g
                x.MoveNext()
            Loop
        End If
        Return hs
    End Function

    Public Function SetGroupPms(ByVal usrId As Long, ByVal fieldId As Long, ByVal grpId As Long, ByRef retMsg As String) As Boolean
        Return SendRequest(XMLRequest.SetGroupPms(usrId, fieldId, grpId), retMsg)
    End Function

    ''' <summary>
    ''' The value history of a field (or of all, fldId 0) for a document (or all, docId 0): the
    ''' FieldObjects keyed by field id.
    ''' </summary>
    Public Function GetHistoryList(ByVal usrId As Long, ByVal fldId As Long, ByVal docId As Long) As Hashtable
        Dim x As Manager = GetResponse(XMLRequest.GetHistory(usrId, fldId, docId))
        Dim hs As New Hashtable
        ' An invalid answer gives an empty table rather than Nothing.
        If Not x.IsValid Then Return hs
        ' Field names are read first; fieldvalues may still add fields this table does not name,
        ' and those keep an empty name.
        If x.SetTable("fieldlist") Then
            Do Until x.EOF
                GetField(hs, x.ValNum("id")).name = x.ValStr("name")
                x.MoveNext()
            Loop
        End If
        If x.SetTable("fieldvalues") Then
            Do Until x.EOF
                Dim fld As FieldObject = GetField(hs, x.ValNum("id"))
                Dim dId As Long = x.ValNum("docid")
                ' Each document is created once per field; later rows for the same docid add
                ' values to it.
                If Not fld.Documents.ContainsKey(dId) Then
                    Dim d As New DocObject
                    d.docId = dId
                    fld.Documents.Add(dId, d)
                End If
                Dim v As New ValueObject
                v.Value = x.ValStr("value")
                v.LastModUserName = x.ValStr("lmodusername")
                v.LastModTime = x.ValDate("lmodtime")
                ' Values are keyed by modification time, so two rows with the same lmodtime for
                ' one document leave only the later row.
                fld.Item(dId).Values(v.LastModTime) = v
                x.MoveNext()
            Loop
        End If
        Return hs
    End Function

    Private Function GetField(ByVal hs As Hashtable, ByVal id As Long) As FieldObject
        ' Creates the entry on first use, so fieldlist and fieldvalues rows for one id share one
        ' FieldObject. The key is a Long because id is declared Long here.
        If Not hs.ContainsKey(id) Then
            Dim f As New FieldObject
            f.id = id
            hs.Add(id, f)
        End If
        Return hs(id)
    End Function

    Private Function ReadUrls(ByVal x As Manager) As List(Of UrlObject)
        Dim urls As New List(Of UrlObject)
        ' Shared by GetUrlList and UpdateUrlData; an invalid answer or a missing urllist table
        ' gives an empty list.
        If x.IsValid AndAlso x.SetTable("urllist") Then
            Do Until x.EOF
                Dim u As New UrlObject
                u.urlId = x.ValNum("urlid")
                u.famId = x.ValNum("famid")
                u.memId = x.ValNum("memid")
                u.Link = x.ValStr("link")
                u.Text = x.ValStr("text")
                urls.Add(u)
                x.MoveNext()
            Loop
        End If
        Return urls
    End Function

#End Region

#Region "Device database"

    ''' <summary>
    ''' Keeps the server's answer to the update request (116) for UpdateFieldData and UpdateUrlData.
    ''' </summary>
    Public Sub SetSvrDataForUpdate(ByVal inXml As String)
        ' Must be called before UpdateFieldData or UpdateUrlData, which parse only this stored
        ' text; each call replaces the previous data.
        meSvrData = inXml
    End Sub

    Public Function GetLastDownloadDate(ByVal cn As Connector, ByVal isUrl As Boolean) As Date
        Dim ret As New Date(1899, 1, 1)
        ' Tables are created first so the query also works on a new database.
        CreateTables(cn)
        Dim cmd As Common.DbCommand = GetCommand(cn, "select DwnldDate from InAddFldDwnld where IsUrl = @p0", If(isUrl, 1, 0))
        Dim val As Object = cmd.ExecuteScalar
        ' With no row, or a null in it, the fixed default above is returned.
        If val IsNot Nothing AndAlso Not IsDBNull(val) Then ret = CDate(val)
        Return ret
    End Function

    Public Sub SetLastDownloadDate(ByVal cn As Connector, ByVal dwnldDate As Date, ByVal isUrl As Boolean)
        CreateTables(cn)
        ' Deleting before inserting keeps at most one row for each IsUrl value (1 for URLs, 0 for
        ' fields).
        GetCommand(cn, "delete from InAddFldDwnld where IsUrl = @p0", If(isUrl, 1, 0)).ExecuteNonQuery()
        GetCommand(cn, "insert into InAddFldDwnld (IsUrl, DwnldDate) values (@p0, @p1)", If(isUrl, 1, 0), dwnldDate).ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Writes the fields and values of the update data (only those of docLst, if given) and
    ''' keeps the server's time as the last download date.
    ''' </summary>
    Public Sub UpdateFieldData(ByVal usrId As Long, ByVal inDbPath As String, ByVal docLst() As Long)
        Dim x As New Manager(meSvrData)
        Dim cn As New Connector
        ' Invalid update data or a failed connect returns without touching the database.
        If Not x.IsValid OrElse Not cn.Connect(inDbPath) Then Exit Sub
        Try
            CreateTables(cn)
            If x.SetTable("fieldlist") Then
                ' The field names are replaced as a whole, and only when the answer has a
                ' fieldlist table.
                GetCommand(cn, "delete from InDocField").ExecuteNonQuery()
                Do Until x.EOF
                    GetCommand(cn, "insert into InDocField (FldId, Name) values (@p0, @p1)", x.ValNum("id"), x.ValStr("name")).ExecuteNonQuery()
                    x.MoveNext()
                Loop
            End If
            If x.SetTable("fieldvalues") Then
                Do Until x.EOF
                    Dim docId As Long = x.ValNum("docid")
                    ' A docLst of Nothing takes every document; otherwise a row is written only if
                    ' its docid is in the array. With docLst {5, 7}, a row for document 9 is
                    ' skipped.
                    If docLst Is Nothing OrElse Array.IndexOf(docLst, docId) >= 0 Then
                        ' Deleting the (FldId, DocId) pair first keeps one row per pair; if the
                        ' answer has several rows for a pair, the last one read stays.
                        GetCommand(cn, "delete from InDocFieldData where FldId = @p0 and DocId = @p1", x.ValNum("id"), docId).ExecuteNonQuery()
                        GetCommand(cn, "insert into InDocFieldData (FldId, DocId, Val, LModTime, LModUser) values (@p0, @p1, @p2, @p3, @p4)", _
                                   x.ValNum("id"), docId, x.ValStr("value"), x.ValDate("lmodtime"), x.ValNum("lmoduserid")).ExecuteNonQuery()
                    End If
                    x.MoveNext()
                Loop
            End If
            ' The server's actdate from the first info row becomes the fields' download date
            ' (IsUrl 0). Without an info row, the previous date is kept.
            If x.SetTable("info") AndAlso Not x.EOF Then SetLastDownloadDate(cn, x.ValDate("actdate"), False)
        Finally
            ' The connection is closed even when a command throws; the exception still goes to the
            ' caller.
            cn.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the URLs of the family/member with those of the update data.
    ''' </summary>
    Public Sub UpdateUrlData(ByVal usrId As Long, ByVal inDbPath As String, ByVal famId As Long, ByVal memId As Long)
        Dim cn As New Connector
        If Not cn.Connect(inDbPath) Then Exit Sub
        Try
            CreateTables(cn)
            ' Only this family/member's URLs are deleted, while the rows inserted below carry the
            ' famId and memId given in the answer.
            GetCommand(cn, "delete from InUrl where FamId = @p0 and MemId = @p1", famId, memId).ExecuteNonQuery()
            For Each u As UrlObject In ReadUrls(New Manager(meSvrData))
                GetCommand(cn, "insert into InUrl (UrlId, FamId, MemId, Link, Text) values (@p0, @p1, @p2, @p3, @p4)", _
                           u.urlId, u.famId, u.memId, u.Link, u.Text).ExecuteNonQuery()
            Next
            ' Unlike the field data, the URL download date is the local clock's time, not a server
            ' time.
            SetLastDownloadDate(cn, Now, True)
        Finally
            cn.Close()
        End Try
    End Sub

    Private Sub CreateTables(ByVal cn As Connector)
        ' IF NOT EXISTS makes repeated calls harmless; each public database method calls this
        ' first.
        cn.Execute("CREATE TABLE IF NOT EXISTS InDocField (FldId NUMBER, Name TEXT)")
        cn.Execute("CREATE TABLE IF NOT EXISTS InDocFieldData (FldId NUMBER, DocId NUMBER, Val TEXT, LModTime DATE, LModUser NUMBER)")
        cn.Execute("CREATE TABLE IF NOT EXISTS InUrl (UrlId NUMBER, FamId NUMBER, MemId NUMBER, Link TEXT, Text TEXT)")
        cn.Execute("CREATE TABLE IF NOT EXISTS InAddFldDwnld (IsUrl NUMBER, DwnldDate DATE)")
    End Sub

    ''' <summary>
    ''' Command with the values as parameters @p0, @p1, ...
    ''' </summary>
    Private Function GetCommand(ByVal cn As Connector, ByVal sql As String, ByVal ParamArray values() As Object) As Common.DbCommand
        Dim cmd As Common.DbCommand = cn.Connection.GetSqlCommand(sql)
        For i As Integer = 0 To values.Length - 1
            Dim p As Common.DbParameter = cmd.CreateParameter
            ' Names follow the order of the values, so @p0 is the first value; the SQL must use
            ' exactly these placeholders.
            p.ParameterName = "@p" & i.ToString
            p.Value = values(i)
            cmd.Parameters.Add(p)
        Next
        Return cmd
    End Function

#End Region

End Class
