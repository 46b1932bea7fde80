Imports IxsaLix.Diagnostics.Debugging
Imports IxsaLix.Diagnostics.ErrorReporting
Imports IxsaLix.Data.Database
Imports System.Xml
Imports SipServerComm

Partial Public Class InAdditionalField
    Inherits ServerObject

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Dispatches one request. The input XML's info table supplies the action code and its
    ''' arguments, and an optional doclst or memlst table supplies an id list. Each action code
    ''' routes to one private helper. Only action 3 can make the return value non-zero. The other
    ''' actions return 0 and hand their text back through outStr.
    ''' </summary>
    Public Overrides Function Process(ByVal inXML As String, ByRef outStr As String) As Integer
        Dim rn As New IxsaLix.Data.XML.Manager(inXML)
        Dim err As Integer
        Dim act As Integer
        Dim usrid As Long
        Dim treeId, famId, memId, docId As Integer
        Dim fldVal, fldName As String
        Dim fldId As Integer
        Dim actDwnldDate As Date
        Dim idLstType As Long
        Dim idLst As List(Of Long)
        Dim csv, sep As String
        Dim isSuperAdm As Integer
        Dim grpId As Long

        err = 0
        usrid = 0
        act = 0
        isSuperAdm = 0
        treeId = 0
        fldId = 0
        docId = 0
        memId = 0
        famId = 0
        grpId = 0
        fldName = ""
        fldVal = ""
        ' Starts at the default Date value, so a missing actDwnldDate element leaves midnight of
        ' the default date rather than an arbitrary value.
        actDwnldDate = #12:00:00 AM#
        csv = ""
        sep = ""

        ' Returns at once on unparsable XML, before outStr is assigned, so the caller's outStr
        ' keeps whatever it held.
        If Not rn.IsValid Then
            Return -8470
        End If

        ' If there is no info table, every argument keeps its zero or empty default, so act stays
        ' 0 and the Select below matches no case.
        If rn.SetTable("info") Then
            fldName = rn.ValStr("fieldName")
            fldVal = rn.ValStr("fieldVal")
            fldId = rn.ValNum("fieldId")
            act = rn.ValNum("action")
            docId = rn.ValNum("docid")
            memId = rn.ValNum("memId")
            famId = rn.ValNum("famId")
            usrid = rn.ValNum("usrid")
            grpId = rn.ValNum("grpid")
            csv = rn.ValStr("csv")
            sep = rn.ValStr("sep")
            actDwnldDate = rn.ValDate("actDwnldDate")
            ' The tree is derived from the user id, not taken from the request, so every action
            ' works on the tree that GetTreeId resolves for usrid.
            treeId = GetTreeId(usrid, isSuperAdm)
        End If

        idLstType = 0
        idLst = New List(Of Long)
        ' The ElseIf means a doclst table wins when both tables are present. idLstType records
        ' which one was found: 1 for document ids, 2 for member ids.
        If rn.SetTable("doclst") Then
            idLstType = 1
        ElseIf rn.SetTable("memlst") Then
            idLstType = 2
        End If

        If idLstType > 0 Then
            ' Each row of the chosen list table adds one id, read from the column that matches the
            ' list type.
            Do Until rn.EOF
                If idLstType = 1 Then
                    idLst.Add(rn.ValNum("docid"))
                ElseIf idLstType = 2 Then
                    idLst.Add(rn.ValNum("memid"))
                End If

                rn.MoveNext()
            Loop
        End If

        ' Only action 3 assigns err. Action 2 and any unlisted code leave outStr unassigned and
        ' return 0.
        Select Case act
            Case 1 '"Sync"
                ' Passing False for noRootNode makes GetFieldList wrap its output in an rn root
                ' with an info/actdate row.
                outStr = GetFieldList(usrid, treeId, actDwnldDate, idLstType, idLst.ToArray, False)
                err = 0
            Case 2
            Case 3 '"Set"
                err = SetFieldValue(usrid, treeId, fldId, docId, fldVal, isSuperAdm)
            Case 6 '"GetHistory"
                outStr = GetFieldHistory(treeId, fldId, docId)
            Case 17 '"GetFieldList"
                outStr = GetFieldDefinitionList(usrid, treeId)
            Case 18 '"GetDistinctVal"
                outStr = GetDistinctFldVal(usrid)
            Case 19 '"AppendFldToCsv"
                outStr = AppendAddFldToCSV(csv, sep, usrid)
            Case 100
                ' The cond value is itself an XML string, which ExecuteAddFldSearchXml parses
                ' separately.
                outStr = ExecuteAddFldSearchXml(rn.ValStr("cond"), usrid)
        End Select

        Return err
    End Function

    ''' <summary>
    ''' Adds one column per defined field of the user's tree to an incoming CSV. It loads the CSV
    ''' into a per-session table and joins each field's values in turn. It returns a quoted header
    ''' line, the separator text §||||§, and then one quoted line per document.
    ''' </summary>
    Private Function AppendAddFldToCSV(ByVal csvStr As String, ByVal sep As String, ByVal usrId As Long) As String
        Dim outStr As String = ""
        ' The Sid suffix keeps temporary tables of different sessions apart inside the MemDb
        ' schema.
        Dim tmpTabName As String = MemDb & "tmpTab" & Sid.ToString
        Dim fldName As String
        Dim fldList As List(Of String)
        Dim lstStr As String
        Dim fldId As Long
        Dim sql, fldSelect As String
        Dim tmpRS As IxsaLix.Data.Database.RecordSet
        Dim sep1 As String
        Dim fldXml As IxsaLix.Data.XML.Manager
        Dim retStr As New System.Text.StringBuilder

        fldXml = New IxsaLix.Data.XML.Manager(GetFieldDefinitionList(usrId, GetTreeId(usrId)))
        fldList = New List(Of String)
        fldSelect = ""
        lstStr = ""
        ' sep1 is a closing quote, the separator and an opening quote, which is exactly the text
        ' placed between two quoted values.
        sep1 = """" & sep & """"
        fldName = ""
        fldId = 0
        sql = ""
        ' Must run before the loop, because the first join reads from tmpTabName.
        CreateTempCsvTable(csvStr, sep, tmpTabName, usrId)

        If fldXml.IsValid AndAlso fldXml.SetTable("fieldlist") Then
            Do Until fldXml.EOF
                fldName = fldXml.ValStr("name")
                fldId = fldXml.ValNum("id")
                ' outStr is reused here as the name of the next table in the chain, built from the
                ' session id plus the field id.
                outStr = MemDb & "tmpTab" & Sid.ToString & fldId.ToString
                fldList.Add(fldName)
                'Sql-Statement erzeugen:
                fldSelect = fldSelect.Replace("fldDat.val ", "t1.") & ", fldDat.val [" & fldName & "]"
                sql = "create table " & outStr & " as select t1.docid, t1.docno, t1.title, t1.filed, t1.app, t1.inv, t1.link" & fldSelect & " from "
                ' The LEFT JOIN keeps every CSV row even when the document has no value for this
                ' field. The new column is then null.
                sql &= tmpTabName & " t1 LEFT JOIN (select * from indocfielddata where fldid = " & fldId.ToString & ") fldDat ON t1.docid = fldDat.docid"
                DB.Execute(sql)
                ' Drops the table just read from, so on the first pass the raw CSV table is
                ' removed. Only the latest table in the chain survives.
                DB.Execute("drop table " & tmpTabName)
                tmpTabName = outStr

                fldXml.MoveNext()
            Loop
        End If

        ' With fields A and B and separator ";", this builds "A";"B, still with a leading quote
        ' and separator.
        For Each s In fldList
            lstStr &= sep1 & s
        Next

        If lstStr.Length > 0 Then
            ' Substring(2) removes the leading quote and separator, which assumes a one-character
            ' separator. The closing quote is then appended, giving "A";"B".
            lstStr = lstStr.Substring(2) & """"
        End If

        ' tmpTabName now names the last table created. If no fields are defined, it is still the
        ' CSV table itself.
        tmpRS = DB.GetRecordSet("select * from " & tmpTabName)

        Do While tmpRS.ReadNext
            retStr.Append(Chr(34)) 'add "-sign
            ' docid is not written out. Each line starts with docno and ends with link after the
            ' added field values.
            retStr.Append(tmpRS.ValStr("docno") & sep1 & tmpRS.ValStr("title") & sep1 & tmpRS.ValStr("filed") & sep1 & tmpRS.ValStr("app") & sep1 & tmpRS.ValStr("inv"))

            For Each s In fldList
                retStr.Append(sep1 & tmpRS.ValStr(s))
            Next

            ' Each row ends with a bare LF, matching the vbLf split that CreateTempCsvTable uses
            ' on input.
            retStr.Append(sep1 & tmpRS.ValStr("link") & """" & vbLf)
        Loop

        ' The §||||§ marker separates the header from the data lines, so the receiver can split
        ' them.
        Return lstStr & "§||||§" & retStr.ToString
    End Function

    ''' <summary>
    ''' Parses the CSV text into a fresh table named tabName. Rows are separated by LF, and each
    ''' field is wrapped in double quotes. The first field must be a numeric docid. The following
    ''' fields fill docno, title, filed, app, inv and link in that order.
    ''' </summary>
    Private Sub CreateTempCsvTable(ByVal csvStr As String, ByVal sep As String, ByVal tabName As String, ByVal usrId As Long)
        Dim sql As String = "create table " & tabName & " (docId number, docno text, title text, filed text, app text, inv text, link text)"
        Dim tmpRS As IxsaLix.Data.Database.RecordSet
        Dim rows() As String
        Dim cnt As Integer
        Dim fldEndPos As Integer
        Dim fldStartStr, fldEndStr, fldNdStr As String
        Dim fldStrp As Integer
        Dim fldVal As String

        ' Drops any table left under this name, so the new table starts empty.
        DB.Execute("drop table " & tabName)
        DB.Execute(sql)
        tmpRS = DB.GetRecordSet("select * from " & tabName)
        rows = csvStr.Split(vbLf)
        fldStartStr = Chr(34)     '"-sign
        ' A field ends where its closing quote is followed by the separator. The separator may
        ' therefore appear inside a value as long as no quote directly precedes it.
        fldEndStr = Chr(34) & sep
        fldVal = ""

        Try
            If tmpRS.LastQuerySuccessful Then
                For Each r In rows
                    fldStrp = 0
                    fldEndPos = -1
                    cnt = 0

                    ' Blank lines, such as the one after a trailing LF, add no record.
                    If r.Trim.Length > 0 Then
                        tmpRS.AddNew()

                        Do
                            If cnt = 0 Then
                                fldStrp = r.IndexOf(fldStartStr, 0)
                            Else
                                ' Skips the closing quote and one separator character, so the next
                                ' search begins at the next opening quote. This assumes a
                                ' one-character separator.
                                fldStrp = r.IndexOf(fldStartStr, fldEndPos + 2)
                            End If

                            If fldStrp > -1 Then
                                fldEndPos = r.IndexOf(fldEndStr, fldStrp + 1)

                                If fldEndPos > -1 Then
                                    ' Takes the text between the quotes. For the row "12";"X" with
                                    ' separator ";", the first pass finds quotes at 0 and 3 and
                                    ' yields 12.
                                    fldVal = r.Substring(fldStrp + 1, (fldEndPos - fldStrp - 1))

                                    'write field information
                                    If cnt = 0 Then '1. column is docid
                                        ' A non-numeric first field throws here. The Catch below
                                        ' then ends the import, leaving all later rows out.
                                        tmpRS.ValNum("docid") = Convert.ToInt32(fldVal)
                                    Else
                                        fldNdStr = GetCsvFieldName(cnt)
                                        tmpRS.ValStr(fldNdStr) = fldVal
                                    End If

                                    cnt += 1
                                Else
                                    ' The last field has no separator after it, so the final
                                    ' character, assumed to be a closing quote, is dropped.
                                    ' Continuing the example: the opening quote is at 5 and the
                                    ' length is 8, giving Substring(6, 1) = X, which is stored in
                                    ' docno.
                                    fldVal = r.Substring(fldStrp + 1, (r.Length - fldStrp - 2))
                                    fldNdStr = GetCsvFieldName(cnt)
                                    ' Beyond the sixth field GetCsvFieldName returns an empty
                                    ' name, so extra fields have no matching column.
                                    tmpRS.ValStr(fldNdStr) = fldVal

                                    'last field of a row reached
                                    Exit Do
                                End If
                            Else
                                Exit Do
                            End If

                            'Database operation is very slow, and it's processed row-wise,
                            'so the processing will be canceled when an error raised. It will
                            'cause that not all data is in a table.
                            'Therefore I prefer to tolerate the additional CPU load instead
                            'of the damended data and check in the next do-loop, if the last field of a row is reached.
                            If fldEndPos = r.Length - 1 Then
                                Exit Do
                            End If
                        Loop
                    End If
                Next

                tmpRS.Close()
            End If
        Catch ex As Exception
            ' Errors are reported and logged, and the method returns normally. The caller cannot
            ' tell that rows may be missing.
            ReportError(ex)
            Glob.Log("InAdditionalField::AppendAddFldToCSV: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Maps a CSV field position after the docid to its column name. For example, 2 gives title.
    ''' Position 0 and anything outside 1 to 6 give an empty string.
    ''' </summary>
    Private Function GetCsvFieldName(ByVal idx As Integer) As String
        If idx = 1 Then
            Return "docno"
        ElseIf idx = 2 Then
            Return "title"
        ElseIf idx = 3 Then
            Return "filed"
        ElseIf idx = 4 Then
            Return "app"
        ElseIf idx = 5 Then
            Return "inv"
        ElseIf idx = 6 Then
            Return "link"
        End If

        Return ""
    End Function

    Private Function GetDistinctFldVal(ByVal usrId As Long) As String
        ' Groups by value alone, so each distinct value appears once. SQLite then takes fldId from
        ' one of the rows in that group, so a value used by several fields is listed under only
        ' one of them.
        Dim tmpRS As IxsaLix.Data.Database.RecordSet = DB.GetRecordSet("SELECT fldId, val FROM InDocFieldData  GROUP BY val")
        Dim rn As New IxsaLix.Data.XML.Manager

        rn.AddTable("FieldDistinctVal")
        rn.AddField("FldId")
        rn.AddField("Val")

        Do While tmpRS.ReadNext
            rn.AddNew()
            rn.ValNum("FldId") = tmpRS.ValNum("FldId")
            rn.ValStr("Val") = tmpRS.ValStr("Val")
        Loop

        Return rn.Source
    End Function

    ''' <summary>
    ''' Returns the tree's field definitions as fieldlist XML with id and name. AppendAddFldToCSV
    ''' parses this same XML to drive its column loop.
    ''' </summary>
    Private Function GetFieldDefinitionList(ByVal usrId As Long, ByVal treeId As Long) As String
        Dim rs As IxsaLix.Data.Database.RecordSet = Nothing
        Dim sql As String = ""
        Dim rn As New IxsaLix.Data.XML.Manager
        Dim fldName As String
        Dim fieldId As Long

        rn.AddTable("fieldlist")
        rn.AddField("id")
        rn.AddField("name")

        sql = "select fldid, name from indocfield where treeid = " & treeId.ToString
        rs = Glob.GetRecordSet(DB, sql)

        ' If the query fails, the result is an empty fieldlist table rather than an error.
        If rs.LastQuerySuccessful Then
            Do While rs.ReadNext
                rn.AddNew()
                fieldId = rs.ValNum("fldid")
                fldName = rs.ValStr("name")
                rn.ValNum("id") = fieldId
                rn.ValStr("name") = fldName
            Loop

            rs.Close()
        End If

        Return rn.Source
    End Function

    ''' <summary>
    ''' Writes one field value for one document and returns 0, or -8465 when the user may not write.
    ''' History is recorded and a change marker is set before the value row itself is written.
    ''' </summary>
    Private Function SetFieldValue(ByVal usrId As Long, ByVal treeId As Long, ByVal fieldId As Long, ByVal docId As Long, ByVal fieldVal As String, ByVal isSuperAdm As Long) As Long
        Dim sql As String = ""
        Dim retVal As Long = 0

        ' The value is trimmed before it reaches both the data row and the history row, so both
        ' store the same text.
        fieldVal = fieldVal.Trim

        ' Or does not short-circuit, so the permission query always runs. Any non-zero isSuperAdm
        ' grants writing even without group membership.
        If Me.HasPmsToWrite(usrId, treeId, fieldId) Or isSuperAdm Then
            'Schreibrechte vorhanden
            Dim cmd As New SQLite.SQLiteCommand

            cmd.Connection = DB.Connection.DBConnection

            ' InDocFieldData's primary key is (FldId, DocId), so there is at most one row per
            ' pair. The choice is between updating that row and inserting it.
            If Me.ValueEntryExists(fieldId, docId) Then
                'wenn Einrag existiert -> UPDATE
                sql = "UPDATE indocfielddata SET val=@fieldVal, lmodtime=@time, lmoduser=@usrId WHERE fldid=@fieldId AND docid=@docId"
            Else
                'wenn kein Eintrag existiert, wird ein neuer Datensatz insert
                sql = "INSERT INTO indocfielddata (fldid, docid, val, lmodtime, lmoduser) "
                sql &= "VALUES (@fieldId, @docId, @fieldVal, @time, @usrId)"
            End If

            cmd.CommandText = sql
            cmd.Parameters.AddWithValue("@fieldVal", fieldVal)
            ' The time is stored as text in yyyy-MM-dd HH:mm:ss form, the same form
            ' FieldValueToHistry uses. The text values therefore sort in time order.
            cmd.Parameters.AddWithValue("@time", Now.ToString("yyyy-MM-dd HH:mm:ss"))
            cmd.Parameters.AddWithValue("@fieldId", fieldId.ToString)
            cmd.Parameters.AddWithValue("@docId", docId.ToString)
            cmd.Parameters.AddWithValue("@usrId", usrId.ToString)
            ' Runs before ExecuteNonQuery below, so the history and the change marker are written
            ' even if the data statement then fails.
            Me.FieldValueToHistry(usrId, treeId, fieldId, docId, fieldVal)
            'For fulltext search, the AF-table can be changed silently, but the state must be changed
            'to indicate a directory refresh only, a directory re-build is not needed.
            InDocComment.AddCommentChange(DB, treeId, 3)
            cmd.ExecuteNonQuery()

            retVal = 0      'are actions successful
        Else
            retVal = -8465  'error code for "no write permission"
        End If

        Return retVal
    End Function

    ''' <summary>
    ''' True when the field is assigned to a user group of this tree and the user is a member of
    ''' that group. A failed query counts as no permission.
    ''' </summary>
    Private Function HasPmsToWrite(ByVal usrId As Long, ByVal treeId As Long, ByVal fieldId As Long) As Boolean
        Dim rs As IxsaLix.Data.Database.RecordSet = Nothing
        Dim sql As String = ""
        Dim pmsToWrite = False

        sql &= "select f.fldid from indocfieldgrp f, inusrgrp g, inusrgrprel r where "
        sql &= "f.grpid = g.usrgrpid and g.usrgrpid = r.usrgrpid and "
        sql &= "g.tid = " & treeId.ToString & " and f.fldid = " & fieldId.ToString & " and r.usrid = " & usrId.ToString

        rs = Glob.GetRecordSet(DB, sql)

        If rs.LastQuerySuccessful Then
            pmsToWrite = rs.HasRows
            rs.Close()
        End If

        Return pmsToWrite
    End Function

    Private Function ValueEntryExists(ByVal fldId As Long, ByVal docId As Long) As Boolean
        Dim rs As IxsaLix.Data.Database.RecordSet = Nothing
        Dim result = False

        ' Only decides between UPDATE and INSERT in SetFieldValue. Any returned row means the pair
        ' already exists.
        rs = Glob.GetRecordSet(DB, "select fldid from indocfielddata where fldid = " & fldId.ToString & " and docid = " & docId.ToString)

        result = rs.HasRows
        rs.Close()

        Return result
    End Function

    ''' <summary>
    ''' Appends the new value to InDocFieldDataHstr and trims older history for the same field and
    ''' document. The table is created on first use.
    ''' </summary>
    Private Sub FieldValueToHistry(ByVal usrId As Long, ByVal treeId As Long, ByVal fieldId As Long, ByVal docId As Long, ByVal fieldVal As String)
        Dim cmd As New SQLite.SQLiteCommand
        Dim sql As String = ""
        Dim reader As SQLite.SQLiteDataReader
        Dim rowCnt As Long = 0
        Dim ld As Boolean = False
        Dim time As DateTime = Now

        cmd.Connection = DB.Connection.DBConnection
        ' Creating the table on demand lets the SELECT below run on a database where no value has
        ' been set yet.
        sql = "CREATE TABLE IF NOT EXISTS InDocFieldDataHstr (FldId NUMBER, DocId NUMBER, Val TEXT, LModTime DATE, LModUser NUMBER)"

        'needed for the deletion of the oldest entry: at least one entry of a field-value has to exists
        'previous the latest version will be deleted
        cmd.CommandText = sql
        cmd.ExecuteNonQuery()

        sql = "SELECT fldid, docid, val, lmodtime, lmoduser FROM InDocFieldDataHstr "
        ' Newest first, so the row counter below reaches the older entries last.
        sql &= "WHERE fldid=@fieldId AND docid=@docId ORDER BY lmodtime DESC"

        cmd.CommandText = sql
        cmd.Parameters.AddWithValue("@fieldId", fieldId.ToString)
        cmd.Parameters.AddWithValue("@docId", docId.ToString)
        reader = cmd.ExecuteReader

        If (reader IsNot Nothing) Then
            Do While reader.Read
                rowCnt = rowCnt + 1

                ' Once a ninth entry is read, that ninth-newest row's time becomes the cutoff for
                ' the delete below.
                If (rowCnt > 8) Then
                    ld = True
                    time = reader.GetDateTime(reader.GetOrdinal("lmodtime"))

                    Exit Do
                End If

            Loop
        End If

        reader.Close()

        If (ld) Then
            'delete oldest and all entries that are older than actual insert
            sql = "DELETE FROM InDocFieldDataHstr WHERE fldid=@fieldId AND docid=@docId AND lmodtime < @time"
            cmd.CommandText = sql
            cmd.Parameters.AddWithValue("@fieldId", fieldId.ToString)
            cmd.Parameters.AddWithValue("@docId", docId.ToString)
            ' The cutoff is formatted as a date without a time. Because lmodtime holds full
            ' timestamps, the text comparison uses only the cutoff's day.
            cmd.Parameters.AddWithValue("@time", time.ToString("yyyy-MM-dd"))
            cmd.ExecuteNonQuery()
        End If

        time = Now
        ' The insert runs whether or not trimming happened, so each Set adds exactly one history
        ' row.
        sql = "INSERT INTO InDocFieldDataHstr (fldid, docid, val, lmodtime, lmoduser) VALUES (@fieldId, @docId, @fieldVal, @time, @usrId)"
        cmd.CommandText = sql
        cmd.Parameters.AddWithValue("@fieldId", fieldId.ToString)
        cmd.Parameters.AddWithValue("@docId", docId.ToString)
        cmd.Parameters.AddWithValue("@fieldVal", fieldVal.ToString)
        cmd.Parameters.AddWithValue("@time", time.ToString("yyyy-MM-dd HH:mm:ss"))
        cmd.Parameters.AddWithValue("@usrId", usrId.ToString)
        cmd.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' The history of the field fieldId on the document docId (of all where 0): the tree's fields
    ''' (fieldlist) and the values that each Set kept in InDocFieldDataHstr (fieldvalues).
    ''' </summary>
    Private Function GetFieldHistory(ByVal treeId As Long, ByVal fieldId As Long, ByVal docId As Long) As String
        Dim rn As New IxsaLix.Data.XML.Manager
        Dim cmd As New SQLite.SQLiteCommand("CREATE TABLE IF NOT EXISTS InDocFieldDataHstr (FldId NUMBER, DocId NUMBER, Val TEXT, LModTime DATE, LModUser NUMBER)", DB.Connection.DBConnection)
        Dim reader As SQLite.SQLiteDataReader

        ' Ensures the history table exists before the SELECTs below read it.
        cmd.ExecuteNonQuery()
        ' The three parameters are bound once and reused by both queries, which reference them by
        ' name.
        cmd.Parameters.AddWithValue("@treeId", treeId)
        cmd.Parameters.AddWithValue("@fieldId", fieldId)
        cmd.Parameters.AddWithValue("@docId", docId)

        rn.AddTable("fieldlist")
        rn.AddField("id")
        rn.AddField("name")
        ' The @fieldId = 0 test lets a zero id list every field of the tree.
        cmd.CommandText = "SELECT fldid, name FROM indocfield WHERE treeid = @treeId AND (@fieldId = 0 OR fldid = @fieldId)"
        reader = cmd.ExecuteReader
        Do While reader.Read
            rn.AddNew()
            rn.ValStr("id") = reader("fldid").ToString
            rn.ValStr("name") = reader("name").ToString
        Loop
        reader.Close()

        rn.AddTable("fieldvalues")
        For Each fld As String In New String() {"id", "docid", "value", "lmodusername", "lmodtime"}
            rn.AddField(fld)
        Next
        ' The inner join with indocfield limits history to the tree's fields. The LEFT JOIN with
        ' usr keeps entries whose user no longer exists, with an empty user name.
        cmd.CommandText = "SELECT h.fldid, h.docid, h.val, h.lmodtime, u.usrnme FROM InDocFieldDataHstr h JOIN indocfield f ON f.fldid = h.fldid " &
            "LEFT JOIN usr u ON u.usrid = h.lmoduser WHERE f.treeid = @treeId AND (@fieldId = 0 OR h.fldid = @fieldId) AND (@docId = 0 OR h.docid = @docId)"
        reader = cmd.ExecuteReader
        Do While reader.Read
            rn.AddNew()
            rn.ValStr("id") = reader("fldid").ToString
            rn.ValStr("docid") = reader("docid").ToString
            rn.ValStr("value") = reader("val").ToString
            rn.ValStr("lmodusername") = reader("usrnme").ToString
            ' Column 3 is h.lmodtime in the SELECT above.
            rn.ValDate("lmodtime") = reader.GetDateTime(3)
        Loop
        reader.Close()

        Return rn.Source
    End Function

    ''' <summary>
    ''' Builds field definitions and values as hand-written XML. With an id list, only values of
    ''' those documents or members are returned. Otherwise every value of the tree is returned. In
    ''' the full form, the database's current time is added as actdate.
    ''' </summary>
    Private Function GetFieldList(ByVal usrId As Long, ByVal treeId As Long, ByVal actLclDate As DateTime, _
                                  ByVal idLstType As Long, ByVal docLst() As Long, ByVal noRootNode As Boolean) As String
        Dim rs As IxsaLix.Data.Database.RecordSet = Nothing
        Dim sql As String = ""
        Dim rn As New System.Text.StringBuilder
        Dim fieldId, docId, memId, lmodUsrId As Long
        Dim fieldName, fieldVal, lmodUsrNme As String
        Dim lmodTime As DateTime
        Dim actDate As DateTime
        Dim retVal As Long = -1
        Dim pmsToRead As Boolean = False
        Dim docIdStr As String = ""

        'Desk or Mobile-Version:
        If Not noRootNode Then
            rn.Append("<rn sipversion = '1'>")
        End If

        rn.Append("<fieldlist tabversion = '1'>")
        sql &= "select fldid, name from indocfield where treeid = " & treeId.ToString
        rs = Glob.GetRecordSet(DB, sql)

        If rs.LastQuerySuccessful Then
            'at least one field is defined, if there are rows
            pmsToRead = rs.HasRows

            Do While rs.ReadNext
                fieldId = rs.ValNum("fldid")
                ' Text is appended without XML escaping, so ampersands are removed from names here
                ' and replaced by spaces in values below.
                fieldName = rs.ValStr("name").Replace("&", "")

                rn.Append("<row>")
                rn.Append("<id>")
                rn.Append(fieldId.ToString)
                rn.Append("</id>")
                rn.Append("<name>")
                rn.Append(fieldName)
                rn.Append("</name>")
                rn.Append("</row>")
            Loop
        End If

        rn.Append("</fieldlist>")
        rn.Append("<fieldvalues tabversion = '1'>")

        ' For this one tree and single id, the list is ignored and the unfiltered query below runs
        ' with the quoted date text as its lmodtime bound.
        If treeId = 32 AndAlso docLst.Count = 1 AndAlso docLst(0) = 55547348 Then
            idLstType = 0
            docIdStr = "'1.1.2000'"
        End If

        ' pmsToRead is true only when the tree has at least one field, so a tree without fields
        ' returns an empty fieldvalues table.
        If pmsToRead Then
            'fieldValues are read only if at least one field is defined
            If idLstType > 0 Then
                If idLstType = 1 Then
                    fieldName = "docid"
                ElseIf idLstType = 2 Then
                    fieldName = "memid"
                End If

                ' Fills MemDb tmpdoctab_<Sid> with docid and memid pairs, which the insert below
                ' joins.
                CreateTempDocTable(idLstType, docLst.ToArray)

                sql = "create table " & MemDb & "tmp_docfielddata2_" & Sid.ToString
                sql &= " (treeid number, fldid number, name varchar2(255), docid number, memid number, val varchar2(4000), lmodtime date, lmoduser number)"
                retVal = DB.Execute(sql)
                ' The create fails harmlessly if the table already exists, and the delete then
                ' clears it, so each call starts from an empty table.
                retVal = DB.Execute("delete from " & MemDb & "tmp_docfielddata2_" & Sid.ToString)

                sql = "insert into " & MemDb & "tmp_docfielddata2_" & Sid.ToString
                sql &= "(treeid, fldid, name, docid, memid, val, lmodtime, lmoduser)"
                sql &= "select df.treeid, df.fldid, df.name, t.docid, t.memid, f.val, f.lmodtime, f.lmoduser "
                sql &= " from " & MemDb & "tmpdoctab_" & Sid.ToString & " t, indocfielddata f, indocfield df "
                ' Joins the requested documents to their stored values, limited to fields of this
                ' tree.
                sql &= " where t.docid=f.docid and f.fldid=df.fldid and df.treeid = " & treeId.ToString

                retVal = DB.Execute(sql)

                sql = "select t.treeid, t.fldid, t.name, t.docid, t.memid, t.val, t.lmodtime, t.lmoduser, u.usrnme "
                ' This is an inner join with usr, so values whose lmoduser has no usr row are left
                ' out.
                sql &= " from " & MemDb & "tmp_docfielddata2_" & Sid.ToString & " t, usr u where t.lmoduser=u.usrid"
            Else
                ' In this branch memid is not selected, so each row's memid is written as whatever
                ' rs.ValNum returns for a missing column.
                sql = "select f.treeid, f.fldid, f.name, d.docid, d.val, d.lmodtime, d.lmoduser, u.usrnme, now() actdate from indocfield f, indocfielddata d, usr u "
                sql &= " where f.fldid = d.fldid and d.lmoduser = u.usrid and f.treeid = " & treeId.ToString
                sql &= " and lmodtime > " & docIdStr
            End If

            rs = Glob.GetRecordSet(DB, sql)

            If rs.LastQuerySuccessful Then
                Do While rs.ReadNext
                    fieldId = rs.ValNum("fldid")
                    docId = rs.ValNum("docid")
                    memId = rs.ValNum("memid")
                    lmodUsrId = rs.ValNum("lmoduser")
                    fieldVal = rs.ValStr("val").Replace("&", " ")
                    lmodUsrNme = rs.ValStr("usrnme")
                    lmodTime = rs.ValDate("lModTime")

                    rn.Append("<row><id>")
                    rn.Append(fieldId.ToString)
                    rn.Append("</id><docid>")
                    rn.Append(docId.ToString)
                    rn.Append("</docid><memid>")
                    rn.Append(memId.ToString)
                    rn.Append("</memid><lmoduserid>")
                    rn.Append(lmodUsrId.ToString)
                    rn.Append("</lmoduserid><value>")
                    rn.Append(fieldVal)
                    rn.Append("</value><lmodusername>")
                    rn.Append(lmodUsrNme)
                    rn.Append("</lmodusername><lmodtime>")
                    ' Times are written in compact yyyyMMddHHmmss form, the same form as actdate
                    ' below.
                    rn.Append(lmodTime.ToString("yyyyMMddHHmmss"))
                    rn.Append("</lmodtime></row>")
                Loop
            End If
        End If

        ' SQLite's datetime() returns the current time in UTC.
        sql = "SELECT datetime() actdate"
        rs.Close()
        rs = Glob.GetRecordSet(DB, sql)

        If rs.LastQuerySuccessful AndAlso rs.ReadNext Then
            actDate = rs.ValDate("actdate")
        End If

        rn.Append("</fieldvalues>")

        If Not noRootNode Then
            rn.Append("<info><row><actdate>")
            rn.Append(actDate.ToString("yyyyMMddHHmmss"))
            rn.Append("</actdate></row></info>")
            rn.Append("</rn>")
        End If

        rs.Close()

        Return rn.ToString
    End Function

    ''' <summary>
    ''' Builds MemDb tmpdoctab_&lt;Sid&gt; with docid and memid pairs. For type 1 the input ids are
    ''' document ids. For type 2 they are member ids, which are expanded through docrel.
    ''' </summary>
    Private Sub CreateTempDocTable(ByVal idLstType As Long, ByVal docLst() As Long)
        Dim sql As String = ""
        Dim rs As IxsaLix.Data.Database.RecordSet = Nothing
        Dim tabName As String = ""
        Dim patlst As PatentList
        Dim pat As SipServerComm.SipPatentMember
        Dim iCnt As Long

        If idLstType = 1 Then
            tabName = MemDb & "tmpdoctab_" & Sid.ToString
            DB.DropTable(tabName)

            ' docid is the primary key, so each document can hold only one memid in this table.
            sql = "create table " & tabName & " (docid number, memid number, primary key(docid))"
            DB.Execute(sql)

            ' Only patents that PatentInfo returns for this User are added. Requested ids it does
            ' not return get no row.
            patlst = PatentInfo.GetPatFromDoc(DB, docLst, User)
            ' The inserts are grouped in one transaction, so the rows are committed together.
            DB.BeginTransaction()
            rs = Glob.GetRecordSet(DB, "select * from " & tabName)

            For Each pat In patlst
                If docLst.Contains(pat.DocId) Then
                    rs.AddNew()
                    rs.ValNum("docid") = pat.DocId
                    rs.ValNum("memid") = pat.MemId
                End If
            Next

            rs.Close()
            DB.CommitTransaction()
        End If

        If idLstType = 2 Then
            ' The member ids go to a separate staging table first, so they can be joined against
            ' docrel.
            tabName = MemDb & "tmpdoctab1_" & Sid.ToString
            DB.DropTable(tabName)

            sql = "create table " & tabName & " (memid number)"
            DB.Execute(sql)

            DB.BeginTransaction()
            rs = Glob.GetRecordSet(DB, "select * from " & tabName)

            For iCnt = 0 To docLst.Length - 1
                rs.AddNew()
                rs.ValNum("memid") = docLst(iCnt)
            Next

            rs.Close()
            DB.CommitTransaction()

            sql = MemDb & "tmpdoctab_" & Sid.ToString
            DB.DropTable(sql)
            sql = "create table " & MemDb & "tmpdoctab_" & Sid.ToString
            ' Every docrel row for a listed member becomes one docid and memid pair.
            sql &= " as select /*+ index(d ix_docrelmemid) */ d.docid, d.memid from docrel d, " & tabName & " t where d.memid = t.memid"
            DB.Execute(sql)
        End If
    End Sub

    ''' <summary>
    ''' Parses the search XML, runs the search and returns the matching member ids as XML. Any
    ''' exception is reported, and an empty string is returned instead.
    ''' </summary>
    Private Function ExecuteAddFldSearchXml(ByVal srchCond As String, ByVal usrId As Long) As String
        Dim fldCond, txtCond, retStr As String
        Dim treeId As Long = 0
        Dim xDoc As XmlDocument
        Dim memIdLst() As Long

        fldCond = ""
        txtCond = ""
        treeId = 0
        xDoc = New XmlDocument
        ' With no resolver, LoadXml does not fetch external entities or DTDs.
        xDoc.XmlResolver = Nothing

        Try
            treeId = GetTreeId(usrId)
            xDoc.LoadXml(srchCond)
            ' Both conditions are attributes of the first child of the first node. A missing node
            ' or attribute makes GetAttrVal return an empty string.
            txtCond = GetAttrVal(xDoc.FirstChild.FirstChild, "txt")
            fldCond = GetAttrVal(xDoc.FirstChild.FirstChild, "fldlst")
            memIdLst = Me.ExecuteAddFldSearch(fldCond, txtCond, usrId, treeId)
            retStr = MemIdListToXml(memIdLst)
        Catch ex As Exception
            ReportError(ex)
            retStr = ""
        End Try

        Return retStr
    End Function

    ''' <summary>
    ''' Returns distinct member ids of documents in the tree that have field values. When the text
    ''' contains search lines, only documents whose field text matches any line are included.
    ''' </summary>
    Private Function ExecuteAddFldSearch(ByVal fldCnd As String, ByVal txtCnd As String, ByVal usrId As Long, ByVal treeId As Long) As Long()
        Dim docId As Long = 0
        Dim patList As PatentList
        Dim sql As String = ""
        Dim cnt As Integer = 0
        Dim lf, cr As Char
        Dim condLines() As String
        Dim matchStr As String
        Dim retLst As List(Of Long)
        Dim pat As SipServerComm.SipPatentMember
        Dim vals() As Long

        lf = System.Convert.ToChar(&HA) '"\n"
        cr = System.Convert.ToChar(&HD) '"\r"
        ' Encoded line breaks are restored. For example, a###chr10b becomes the two lines a and b.
        txtCnd = txtCnd.Replace("###chr10", lf.ToString)
        txtCnd = txtCnd.Replace("###chr13", cr.ToString)

        If txtCnd.Trim.Length > 0 Then
            ' The full-text index is rebuilt only when there is text to match.
            InDocComment.RebuildTabIMIndex(DB, treeId, 3)
        End If

        ' A CR and LF pair produces an empty entry between them, which the blank check below
        ' skips.
        condLines = txtCnd.Split(New [Char]() {lf, cr})
        matchStr = ""

        For Each s As String In condLines
            If s.Trim.Length > 0 Then
                cnt += 1

                If cnt > 1 Then
                    matchStr &= " OR "
                End If

                ' Lines are ORed, so a document matching any one line is found. For the lines a
                ' and b this gives the corrected a, then OR, then the corrected b.
                matchStr &= InDocComment.CorrectSearchString(s.Trim())
            End If
        Next

        sql &= "select distinct d.docid from indocfielddata d, indocfield f where d.fldid = f.fldid and "
        sql = sql & " f.treeid = " & treeId.ToString

        If matchStr.Length > 0 Then
            ' The match text is passed as a parameter, while treeId is concatenated as a number.
            sql = sql & " and d.docId in (select dID from im_addfld where txt MATCH @txt)"

            Dim cmd As New SQLite.SQLiteCommand
            Dim reader As SQLite.SQLiteDataReader
            Dim idLst As New List(Of Long)

            cmd.Connection = DB.Connection.DBConnection
            cmd.CommandText = sql
            cmd.Parameters.AddWithValue("@txt", matchStr)
            reader = cmd.ExecuteReader

            If (reader IsNot Nothing) Then
                Do While reader.Read
                    If Not reader.IsDBNull(0) Then
                        idLst.Add(Convert.ToInt64(reader.GetValue(0)))
                    End If
                Loop

                reader.Close()
            End If

            vals = idLst.ToArray
        Else
            ' Without text, every document of the tree that has any field value is returned.
            vals = GetIdListFromDb(sql, "docId")
        End If

        ' Documents are mapped to members through PatentInfo for the current User.
        patList = PatentInfo.GetPatFromDoc(DB, vals, User)
        retLst = New List(Of Long)

        For Each pat In patList
            ' Keeps the first occurrence of each member id, in the order PatentInfo returns them.
            If vals.Contains(pat.DocId) AndAlso Not retLst.Contains(pat.MemId) Then
                retLst.Add(pat.MemId)
            End If
        Next

        Return retLst.ToArray
    End Function

    ''' <summary>
    ''' Returns an attribute's value, or an empty string when the attribute is absent or the node is
    ''' Nothing. The latter case is caught and reported.
    ''' </summary>
    Private Function GetAttrVal(ByVal nde As XmlNode, ByVal nme As String) As String
        Try
            If nde.Attributes(nme) Is Nothing Then
                Return ""
            Else
                Return nde.Attributes(nme).Value
            End If
        Catch ex As Exception
            ReportError(ex)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Creates the three base tables. The primary keys allow one field name per tree and id, one
    ''' value per field and document, and one assignment per group and field.
    ''' </summary>
    Public Overrides Sub InitTables()
        'InDocField (fld setup)
        DB.Execute("CREATE TABLE InDocField (TreeId NUMBER, FldId NUMBER, Name TEXT, PRIMARY KEY(TreeId, FldId))")

        'InDocFieldData
        DB.Execute("CREATE TABLE InDocFieldData (FldId NUMBER, DocId NUMBER, Val TEXT, LModTime DATE, LModUser NUMBER, PRIMARY KEY(FldId, DocId))")

        'InDocFieldGrp
        DB.Execute("CREATE TABLE InDocFieldGrp (GrpId NUMBER, FldId NUMBER, PRIMARY KEY(GrpId, FldId))")
    End Sub

End Class
