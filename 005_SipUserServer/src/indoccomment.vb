Imports System.Text

Partial Public Class InDocComment
    Inherits ServerObject

    ''' <summary>
    ''' Status id with special handling throughout. The memo branches of the list and search queries
    ''' match comments with this status only against the calling user. The creator may modify or
    ''' remove such a comment without super-admin rights. Process refuses to delete or modify the
    ''' status itself. CreateAllStatPmsTab adds it at write whenever its filter is blank or mentions
    ''' it, and InitTables seeds it in tree 0.
    ''' </summary>
    Private Const MEMO_STATUS_ID As Integer = 9000001

    ''' <summary>
    ''' Permission levels are compared numerically. A caller needs at least add (2) to create a
    ''' comment and write (3) to change status-group permissions; max is the value GetCmtStatList
    ''' reports to super admins.
    ''' </summary>
    Private Enum CmtStatPms
        read = 1
        add = 2
        write = 3
        max = write
    End Enum

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Dispatches one request. It parses inXML, reads every parameter from its "info" table up
    ''' front, resolves the tree, runs the branch chosen by the numeric action field, closes the
    ''' database and returns errCode. Results go to outStr; refusals put a message there and a
    ''' negative code in the return value. An unknown action returns 0 and leaves outStr unset.
    ''' </summary>
    Public Overrides Function Process(ByVal inXML As String, ByRef outStr As String) As Integer
        Dim famId As Long
        Dim memId As Long
        Dim usrId As Long
        Dim docId As Long
        Dim cmtId As Long
        Dim statId As Long
        Dim statClr As Long
        Dim statVal As Long
        Dim statTxt As String
        Dim statImg As String
        Dim locTreeId As Long
        Dim cmtTxt As String
        Dim action As Long
        Dim isSuperAdm As Long
        Dim errCode As Long = 0
        Dim xIn As New IxsaLix.Data.XML.Manager(inXML)

        ' Malformed input stops here with -8470 and leaves outStr untouched.
        If xIn.IsValid = False Then Return -8470

        ' get global values
        xIn.SetTable("info")
        ' All fields are read whatever the action, and each branch uses only the ones it needs.
        ' For example, action 7 uses only cmtId and usrId plus the tree values.
        action = xIn.ValNum("action")
        usrId = xIn.ValNum("usrid")
        famId = xIn.ValNum("famid")
        memId = xIn.ValNum("memid")
        docId = xIn.ValNum("docId")
        statId = xIn.ValNum("statid")
        statClr = xIn.ValNum("statclr")
        statVal = xIn.ValNum("statval")
        statTxt = xIn.ValStr("stattxt")
        statImg = xIn.ValStr("staticon")
        cmtTxt = xIn.ValStr("cmttext")
        cmtId = xIn.ValNum("cmtid")

        ' get tree
        locTreeId = GetTreeId(usrId, isSuperAdm)

        ' isSuperAdm is handed to GetTreeId just above and is assigned nowhere else in Process.
        ' Every permission check below reads it together with locTreeId from that same call.
        Select Case action
            Case 1 ' return comment history
                outStr = InCmt.GetCommentHistory(DB, Sid, famId, memId, locTreeId)
            Case 2 ' add comment status
                ' Adding a status is gated here, because AddCmtStatus performs no permission check
                ' of its own.
                If isSuperAdm <> 0 Then
                    outStr = AddCmtStatus(statTxt, statClr, statVal, statImg, usrId, locTreeId)
                Else
                    outStr = "For this action you need to be a super admin."
                    errCode = -3979
                End If
            Case 3 ' remove comment status
                ' The memo status is refused before RemCmtStatus is reached, giving -3997. Any
                ' other status still needs a super admin (RemCmtStatus returns -3991 otherwise),
                ' and any nonzero result is reported with the super-admin message.
                If statId = MEMO_STATUS_ID Then
                    outStr = "This status attribute cannot be deleted."
                    errCode = -3997
                Else
                    errCode = RemCmtStatus(statId, usrId, locTreeId, isSuperAdm)
                    If errCode Then outStr = "For this action you need to be a super admin."
                End If
            Case 4 ' modify comment status
                ' Same pattern as removal: the memo status gives -3998 here, and ModifyCmtStatus
                ' returns -3990 for callers who are not super admins.
                If statId = MEMO_STATUS_ID Then
                    outStr = "This status attribute cannot be modified."
                    errCode = -3998
                Else
                    errCode = ModifyCmtStatus(statId, statTxt, statClr, statVal, statImg, usrId, locTreeId, isSuperAdm)
                    If errCode Then outStr = "For this action you need to be a super admin."
                End If
            Case 5 ' returns all comment status based on treeId (isSuperAdm = 1) or from treeId and usrId
                ' The status list comes back with its own top node (withTopNode True), unlike
                ' actions 101 and 102, which wrap their output below.
                outStr = GetCmtStatList(locTreeId, isSuperAdm, usrId, Sid, True)
            Case 6 ' add comment
                outStr = AddComment(docId, memId, usrId, statId, cmtTxt, locTreeId, isSuperAdm)
            Case 7 ' remove comment
                ' RemoveComment and ModifyComment return -3989 and -3988 when the caller is
                ' neither a super admin nor the creator of a memo-status comment. VB treats any
                ' nonzero Long in If as True, so the message is set only on those paths.
                errCode = RemoveComment(cmtId, usrId, locTreeId, isSuperAdm)
                If errCode Then outStr = "For this action you need to be a super admin."
            Case 8 ' modify comment
                errCode = ModifyComment(cmtId, usrId, statId, locTreeId, isSuperAdm, cmtTxt)
                If errCode Then outStr = "For this action you need to be a super admin."
            Case 9 ' get comment list
                outStr = GetCmtList(famId, memId, docId, usrId, locTreeId, isSuperAdm, Sid)
            Case 10 ' get all users in grp based on given treeId (isSuperAdm = 1) or from treeId and usrId
                outStr = GetAllUsrInGrp(usrId, Sid, locTreeId, isSuperAdm)
            Case 11 ' set status-user-group permissions this is for status settings
                ' SetStatusGroupPms returns -3992 when the caller lacks write on any status named
                ' in the "grouppms" table.
                errCode = SetStatusGroupPms(usrId, Sid, isSuperAdm, xIn)
                If errCode Then outStr = "For this action you need at least a write permission."
            Case 100 ' execute search
                ' The search condition is a separate XML string carried in the "cond" field of the
                ' info table and parsed on its own by ExecuteDocCmtSearchXml.
                outStr = ExecuteDocCmtSearchXml(xIn.ValStr("cond"), usrId, locTreeId, isSuperAdm)
            Case 101 ' get comment-status list for result list
                ' Both result-list actions read document ids from the "doclst" table and build
                ' their body without a top node, so the <search> wrapper is added here. With no
                ' ids, action 101 yields an empty <search> element.
                outStr = GetCmtStatForResultList(GetDocIdListFromXml(xIn), usrId)
                outStr = "<search sipversion='1'>" + outStr + "</search>"
            Case 102 ' get comment-status list for result list
                outStr = GetCmtStatListFromDoc(GetDocIdListFromXml(xIn), usrId)
                outStr = "<search sipversion='1'>" + outStr + "</search>"
        End Select

        ' Reached by every action, including unknown ones.
        CloseDatabase()

        Return errCode
    End Function

    ''' <summary>
    ''' Collects every docid row of the "doclst" table in order, duplicates included. If that table
    ''' is missing, the array is empty.
    ''' </summary>
    Private Function GetDocIdListFromXml(ByVal x As IxsaLix.Data.XML.Manager) As Long()
        Dim docId As Long
        Dim idList = New List(Of Long)

        If x.SetTable("doclst") Then
            While x.EOF = False
                docId = x.ValNum("docid")
                idList.Add(docId)
                x.MoveNext()
            End While
        End If

        Return idList.ToArray()
    End Function

    ''' <summary>
    ''' Replaces group permissions for the (status, group) pairs sent in "grouppms". The pairs are
    ''' first staged in a table suffixed with sId, and each status is checked for write permission.
    ''' Only if every check passes are the existing rows for those pairs deleted and the staged rows
    ''' with pms &gt; 0 inserted. For example, rows (5,10,3) and (5,11,0) leave group 10 with write
    ''' on status 5 and group 11 with no row at all.
    ''' </summary>
    Private Function SetStatusGroupPms(ByVal usrId As Long, _
                                       ByVal sId As Long, _
                                       ByVal isSuperAdm As Long, _
                                       ByVal x As IxsaLix.Data.XML.Manager) As Integer
        Dim sql As String = ""
        Dim errCode As Long = 0
        Dim statId, grpId, pms As Long
        Dim tmpTbNme As String = ""
        Dim rsIn As IxsaLix.Data.Database.RecordSet
        Dim denied As Boolean = False

        ' The drop clears a staging table left by an earlier call with the same sId; its result is
        ' ignored, so the first call, when no table exists yet, carries on.
        tmpTbNme = MemDb + "tmppmstab_" + sId.ToString()
        'delete temp table
        Glob.ExecuteSQL(DB, "drop table " + tmpTbNme)

        ' create temp table
        sql = ""
        sql += "create table " + tmpTbNme + " (statid number, grpid number, pms number)"
        errCode = Glob.ExecuteSQL(DB, sql)

        ' The staging rows are added through an empty recordset inside one transaction, and
        ' rsIn.Update is called once, after the loop has added every row.
        DB.BeginTransaction()

        ' fill up temp table
        rsIn = Glob.GetRecordSet(DB, "select * from " + tmpTbNme)
        If x.SetTable("grouppms") Then
            While x.EOF = False
                statId = x.ValNum("statid")
                grpId = x.ValNum("grpid")
                pms = x.ValNum("pms")
                ' denied only latches: one status below write rejects the whole request, but the
                ' loop keeps staging the remaining rows.
                If GetCmtStatPms(-1, statId, usrId, 0, isSuperAdm) < CmtStatPms.write Then denied = True
                rsIn.AddNew()
                rsIn.ValNum("statid") = statId
                rsIn.ValNum("grpid") = grpId
                rsIn.ValNum("pms") = pms
                x.MoveNext()
            End While
            rsIn.Update()
        End If

        DB.CommitTransaction()

        ' The check comes after the commit, so on refusal the staging table holds the request
        ' while indoccmtstatpms is left as it was.
        If denied Then Return -3992

        ' delete all permissions
        sql = ""
        ' Deletion matches each staged (grpid, statid) pair. The SQLite branch does it through
        ' rowid and a join; the other branches use a tuple IN list.
        If DB.DatabaseType = IxsaLix.Data.Database.SipConnection.ConnectionType.SQLite Then
            sql = "delete from indoccmtstatpms where rowid in (select p.rowid from indoccmtstatpms p, " + tmpTbNme + " t where t.grpid = p.grpid and p.statid = t.statid)"
        ElseIf DB.DatabaseType = IxsaLix.Data.Database.SipConnection.ConnectionType.Oracle Then
            sql += "delete from indoccmtstatpms where (grpid, statid) in (select grpid, statid from " + tmpTbNme + ")"
        Else
            sql += "delete from indoccmtstatpms where (grpid, statid) in (select grpid, statid from " + tmpTbNme + ")"
        End If
        errCode = Glob.ExecuteSQL(DB, sql)

        ' set only new permissions
        sql = ""
        ' Rows with pms 0 or below are left out of the insert, so sending 0 for a pair turns it
        ' into a deletion. The method then returns 0 whatever ExecuteSQL reported.
        sql += "insert into indoccmtstatpms (grpid, statid, pms) select grpid, statid, pms from " + tmpTbNme + " where pms > 0"
        errCode = Glob.ExecuteSQL(DB, sql)

        Return 0
    End Function

    ''' <summary>
    ''' Returns the users the caller may see in the tree as an XML "user" table with usrid, usrnme,
    ''' email, nme and prenme. The rows come from the per-Sid table that CreateAllUserInGrpTab fills
    ''' with no user filter, and that table is dropped before returning. If the select fails, the
    ''' table is returned with its columns and no rows.
    ''' </summary>
    Private Function GetAllUsrInGrp(ByVal inUsrId As Long, _
                                    ByVal sId As Long, _
                                    ByVal treeId As Long, _
                                    ByVal isSuperAdm As Long) As String

        Dim usrId As Long
        Dim usrNme, usrEMail, usrTitle, usrForeNme As String
        Dim x = New IxsaLix.Data.XML.Manager()
        Dim sql As String = ""
        Dim rs As IxsaLix.Data.Database.RecordSet = Nothing

        CreateAllUserInGrpTab(inUsrId, sId, treeId, isSuperAdm, "")

        x.AddTable("user")
        x.AddField("usrid")
        x.AddField("usrnme")
        x.AddField("email")
        x.AddField("nme")
        x.AddField("prenme")

        ' distinct here and in the table's creation means a user reachable through several shared
        ' groups appears once.
        sql += "select distinct usrid, usrnme, email, nme, prenme from " + MemDb + "tmpalluseringrptab_" + sId.ToString()
        rs = Glob.GetRecordSet(DB, sql)

        If rs.LastQuerySuccessful Then
            While rs.ReadNext()
                usrId = rs.ValNum("usrid")
                usrNme = rs.ValStr("usrnme")
                usrEMail = rs.ValStr("email")
                usrTitle = rs.ValStr("nme")
                usrForeNme = rs.ValStr("prenme")
                x.AddNew()
                x.ValNum("usrid") = usrId
                x.ValStr("usrnme") = usrNme
                x.ValStr("email") = usrEMail
                x.ValStr("nme") = usrTitle
                x.ValStr("prenme") = usrForeNme
            End While
            rs.Close()
        End If

        DeleteAllUserInGrpTab(sId)

        Return x.Source
    End Function

    ''' <summary>
    ''' Builds, for the given documents, the result-list rows of every visible comment followed by
    ''' the status list. A visible comment is either a non-memo comment whose creator is in the
    ''' caller's user table and whose status is in the caller's permitted statuses, or a memo
    ''' comment created by the caller. Doc ids, users and statuses are staged first, the matching
    ''' comments are copied into tmpcmtstatlist2, and those are joined into tmpcmtstatlist1 and
    ''' rendered with act 2.
    ''' </summary>
    Private Function GetCmtStatListFromDoc(ByVal docIds As Long(), ByVal usrId As Long)
        Dim tmpSql As String = ""
        Dim ret As Boolean = False
        Dim tmpCmtList As String = ""
        Dim cmtList As String = ""
        Dim treeId As Long
        Dim isSuperAdm As Long = 0
        Dim selectStr, joinStr, listTbName2 As String

        ' Tree and super-admin flag are resolved here from usrId rather than taken from Process.
        treeId = GetTreeId(usrId, isSuperAdm)

        selectStr = ""

        ' create temp table that stores all doc-ids that should be used for search
        CreateTempDocIdTable(docIds, Sid)
        ' create all allowed user for current user
        CreateAllUserInGrpTab(usrId, Sid, treeId, isSuperAdm, "")
        ' create all allowed status-pmb for current user
        CreateAllStatPmsTab(usrId, Sid, treeId, isSuperAdm, "")

        ' drop temp table
        tmpSql = "drop table " + MemDb + "tmpcmtstatlist1_" + Sid.ToString()
        ret = Glob.ExecuteSQL(DB, tmpSql)

        ' Columns shared by the create-as-select and the insert below. The insert has no column
        ' list, so both statements must produce these columns in this order.
        selectStr += "e.docId, e.cmt, e.cmtId, e.statId, cs.val, e.lMod, e.crDte, e.lModUsr, e.crUsr, e.cc, e.docno, e.kd, "
        selectStr += "u1.usrNme lModUsrNme, u1.email lModEmail, u1.nme lModSurName, u1.prenme lModPreName, "
        selectStr += "u2.usrNme crUsrNme,   u2.email crEmail,   u2.nme crSurName,   u2.prenme crPreName "

        ' drop temp table
        tmpSql = "drop table " + MemDb + "tmpcmtstatlist2_" + Sid.ToString()
        ret = Glob.ExecuteSQL(DB, tmpSql)

        ' create temp table
        tmpSql = "create table " + MemDb + "tmpcmtstatlist2_" + Sid.ToString() + " AS "
        ' Comments of the requested documents, with famid, cc, docno and kd taken from the staged
        ' doc table rather than from indoccmt.
        tmpSql += "select e.cmt, t.famid, t.docid, t.cc, t.docno, t.kd, e.cmtid, e.statid, e.lmod, e.crdte, e.lmodusr, e.crusr from "
        tmpSql += MemDb + "tmpdocidtab_" + Sid.ToString() + " t, indoccmt e where t.docid = e.docid"
        ret = Glob.ExecuteSQL(DB, tmpSql)

        tmpCmtList = ""
        tmpCmtList = "create table " + MemDb + "tmpcmtstatlist1_" + Sid.ToString() + " as select "
        tmpCmtList = tmpCmtList + selectStr
        joinStr = "from " + MemDb + "tmpcmtstatlist2_" + Sid.ToString() + " e, Usr u1, Usr u2, indoccmtstat cs, " + MemDb + "tmpallstatpmstab_" + Sid.ToString() + " p, " + MemDb + "tmpalluseringrptab_" + Sid.ToString() + " g "
        tmpCmtList = tmpCmtList + joinStr
        ' Non-memo branch: the creator must be in the user table g, while u1 and u2 supply the
        ' names of the last modifier and the creator. A comment whose lModUsr or crUsr has no Usr
        ' row drops out of the inner join.
        tmpCmtList = tmpCmtList + "where e.crusr = g.usrid and e.lModUsr = u1.usrId and e.crUsr = u2.usrId and cs.statid = e.statid and e.statid = p.statid and cs.statid <> " + MEMO_STATUS_ID.ToString()
        ret = Glob.ExecuteSQL(DB, tmpCmtList)

        tmpCmtList = ""
        tmpCmtList = tmpCmtList + "insert into " + MemDb + "tmpcmtstatlist1_" + Sid.ToString() + " select "
        tmpCmtList = tmpCmtList + selectStr
        joinStr = "from " + MemDb + "tmpcmtstatlist2_" + Sid.ToString() + " e, Usr u1, Usr u2, indoccmtstat cs, " + MemDb + "tmpallstatpmstab_" + Sid.ToString() + " p "
        tmpCmtList = tmpCmtList + joinStr
        ' Memo branch: there is no user-table join; only memo comments created by usrId are added.
        tmpCmtList = tmpCmtList + "where e.crusr = " + usrId.ToString() + " and e.lModUsr = u1.usrId and e.crUsr = u2.usrId and cs.statid = e.statid and e.statid = p.statid and cs.statid = " + MEMO_STATUS_ID.ToString()
        ret = Glob.ExecuteSQL(DB, tmpCmtList)

        tmpSql = ""
        tmpSql = "select * from " + MemDb + "tmpcmtstatlist1_" + Sid.ToString()
        ' Create xml-comment-list and result list
        listTbName2 = CreateCmtListXML(tmpSql, Sid, False, 2)

        ' create comment status
        cmtList = GetCmtStatList(treeId, isSuperAdm, usrId, Sid, False)

        ' delete all allowed user for current user
        DeleteAllUserInGrpTab(Sid)


        ' The result is the doccommentlist element followed by the CmtStatusList and
        ' CmtStatusGrpRel XML, with no enclosing node; Process adds one.
        Return listTbName2 + cmtList
    End Function

    ''' <summary>
    ''' Reduces each document to one status for a result list: the highest val among its visible
    ''' non-memo comments, mapped back to a status id. For example, comments with statuses A (val
    ''' 10) and B (val 30) give one row with val 30 and statid -999, which the update loop sets to
    ''' B. When treeId is 0, memo comments created by the caller add a second row per document.
    ''' Returns "" for an empty id list, otherwise the list XML followed by the status list.
    ''' </summary>
    Private Function GetCmtStatForResultList(ByVal docIds As Long(), ByVal usrId As Long)
        Dim tmpSql As String = ""
        Dim errCode As Long = 0
        Dim tmpCmtList As String = ""
        Dim cmtList As String = ""
        Dim treeId As Long
        Dim isSuperAdm As Long = 0
        Dim myRs As IxsaLix.Data.Database.RecordSet
        Dim statId, statVal As String
        Dim listTbName3 As String


        treeId = GetTreeId(usrId, isSuperAdm)

        ' The check follows GetTreeId, so the tree lookup runs even for empty input, but no temp
        ' table is touched.
        If docIds.Length = 0 Then
            Return ""
        End If

        ' create temp table that stores all doc-ids that should be used for search
        CreateTempDocIdTable(docIds, Sid)
        ' create all allowed user for current user
        CreateAllUserInGrpTab(usrId, Sid, treeId, isSuperAdm, "")
        ' create all allowed status-pmb for current user
        CreateAllStatPmsTab(usrId, Sid, treeId, isSuperAdm, "")

        tmpSql = ""

        ' drop temp table
        tmpSql = "drop table " + MemDb + "tmpcmtstatlist_" + Sid.ToString()
        errCode = Glob.ExecuteSQL(DB, tmpSql)

        tmpCmtList = ""
        ' -999 is a placeholder: the aggregate keeps only the maximum val per document, so the
        ' status id is filled in afterwards by the update loop.
        tmpCmtList = tmpCmtList + "create table " + MemDb + "tmpcmtstatlist_" + Sid.ToString() + " as select t.famid famid, t.memid memid, e.docid docid, -999 statid, max(cs.val) val from "
        tmpCmtList = tmpCmtList + MemDb + "tmpDocIdTab_" + Sid.ToString() + " t, indoccmt e, indoccmtstat cs, " + MemDb + "tmpallstatpmstab_" + Sid.ToString() + " p, " + MemDb + "tmpalluseringrptab_" + Sid.ToString() + " g "
        tmpCmtList = tmpCmtList + "where e.crusr = g.usrid and cs.statid = e.statid and e.statid = p.statid and e.docId = t.docId and cs.statid <> " + MEMO_STATUS_ID.ToString()
        tmpCmtList = tmpCmtList + " group by t.famid, t.memid, e.docid"
        errCode = Glob.ExecuteSQL(DB, tmpCmtList)

        ' update list - set statid for "status-group" based on the status value
        myRs = DB.GetRecordSet("SELECT DISTINCT cs.statId, cs.val FROM InDocCmtStat cs, tmpAllStatPmsTab_" + Sid.ToString() + " ts, tmpCmtStatList_" + Sid.ToString() + " sl WHERE cs.statId = ts.statId AND cs.val = sl.val")

        While myRs.ReadNext()
            statId = myRs.ValStr("statid")
            statVal = myRs.ValStr("val")

            ' statId and statVal are read as strings so they can be spliced into the update text
            ' as they stand.
            tmpCmtList = "UPDATE tmpCmtStatList_" + Sid.ToString() + " SET statId = " + statId + " WHERE val = " + statVal

            errCode = Glob.ExecuteSQL(DB, tmpCmtList)
        End While
        myRs.Close()

        ' Memo rows are added only for tree 0. max(cs.statid) there always equals the memo id,
        ' because the where clause fixes it.
        If treeId = 0 Then
            tmpCmtList = ""
            tmpCmtList = tmpCmtList + "insert into " + MemDb + "tmpcmtstatlist_" + Sid.ToString() + " select t.famid famid, t.memid memid, e.docid docid, max(cs.statid) statid, max(cs.val) val from "
            tmpCmtList = tmpCmtList + MemDb + "tmpDocIdTab_" + Sid.ToString() + " t, indoccmt e, indoccmtstat cs, " + MemDb + "tmpallstatpmstab_" + Sid.ToString() + " p "
            tmpCmtList = tmpCmtList + "where e.crusr = " + usrId.ToString() + " and cs.statid = e.statid and e.statid = p.statid and e.docId = t.docId and cs.statid = " + MEMO_STATUS_ID.ToString()
            tmpCmtList = tmpCmtList + " group by t.famid, t.memid, e.docid"
            errCode = Glob.ExecuteSQL(DB, tmpCmtList)
        End If

        tmpSql = ""
        tmpSql = "select * from " + MemDb + "tmpcmtstatlist_" + Sid.ToString()
        ' Create xml-comment-list and result list
        listTbName3 = CreateCmtListXML(tmpSql, Sid, False, 2)

        ' create comment status
        cmtList = GetCmtStatList(treeId, isSuperAdm, usrId, Sid, False)

        ' delete all allowed user for current user
        DeleteAllUserInGrpTab(Sid)

        Return listTbName3 + cmtList
    End Function

    ''' <summary>
    ''' Returns the full comment rows of one document as a complete &lt;search&gt; document (act 1
    ''' with top node). Visibility follows the result-list variants: non-memo comments by users in
    ''' the caller's user table with a permitted status, plus the caller's own memo comments. The
    ''' doc id and user tables are dropped at the end. famid in the output comes from the staged doc
    ''' table.
    ''' </summary>
    Private Function GetCmtList(ByVal inFamId As Long, _
                                ByVal inMemId As Long, _
                                ByVal inDocId As Long, _
                                ByVal usrId As Long, _
                                ByVal treeId As Long, _
                                ByVal isSuperAdm As Long, _
                                ByVal sId As Long) As String
        Dim tmpSql As String = ""
        Dim ret As Boolean = False
        Dim tmpCmtList As String = ""
        Dim selectSQL As String = ""
        Dim listTbName As String


        ' create temp table that stores all doc-ids that should be used for search
        CreateTempDocIdTable(New Long() {inDocId}, sId)
        ' create all allowed user for current user
        CreateAllUserInGrpTab(usrId, sId, treeId, isSuperAdm, "")
        ' create all allowed status-pmb for current user
        CreateAllStatPmsTab(usrId, sId, treeId, isSuperAdm, "")

        selectSQL = ""

        ' Column list shared by the create and the insert; both must keep this order.
        selectSQL += "e.cmt, e.famid, e.docid, e.cc, e.docno, e.kd, e.cmtid, e.statid, "
        selectSQL += "e.lmod, e.crdte, e.lmodusr, e.crusr, "
        selectSQL += "u1.usrnme lmodusrnme, u1.email lmodemail, u1.nme lmodsurname, u1.prenme lmodprename, "
        selectSQL += "u2.usrnme crusrnme,   u2.email cremail,   u2.nme crsurname,   u2.prenme crprename "

        ' drop temp table
        tmpSql = "drop table " + MemDb + "tmpcmtlist_" + sId.ToString()
        ret = Glob.ExecuteSQL(DB, tmpSql)

        ' drop temp table
        tmpSql = "drop table " + MemDb + "tmpCmtList1_" + sId.ToString()
        ret = Glob.ExecuteSQL(DB, tmpSql)

        ' create temp table
        tmpSql = "create table " + MemDb + "tmpCmtList1_" + sId.ToString() + " AS "
        tmpSql += "select e.cmt, t.famid, t.docid, t.cc, t.docno, t.kd, e.cmtid, e.statid, e.lmod, e.crdte, e.lmodusr, e.crusr from "
        tmpSql += MemDb + "tmpdocidtab_" + sId.ToString() + " t, indoccmt e where t.docid = e.docid"

        ret = Glob.ExecuteSQL(DB, tmpSql)

        tmpCmtList = ""
        tmpCmtList = tmpCmtList + "create table " + MemDb + "tmpcmtlist_" + sId.ToString() + " as select "
        tmpCmtList = tmpCmtList + selectSQL
        tmpCmtList = tmpCmtList + "from " + MemDb + "tmpCmtList1_" + sId.ToString() + " e, usr u1, usr u2, " + MemDb + "tmpallstatpmstab_" + sId.ToString() + " p, " + MemDb + "tmpalluseringrptab_" + sId.ToString() + " g "
        ' Unlike GetCmtStatListFromDoc, this join has no indoccmtstat, so the memo exclusion is
        ' made on p.statid.
        tmpCmtList = tmpCmtList + "where e.crusr = g.usrid and e.statid = p.statid and e.lmodusr = u1.usrid and e.crusr = u2.usrid and p.statid <> " + MEMO_STATUS_ID.ToString()
        ret = Glob.ExecuteSQL(DB, tmpCmtList)

        ' insert additional memo status
        tmpCmtList = ""
        tmpCmtList = tmpCmtList + "insert into " + MemDb + "tmpcmtlist_" + sId.ToString() + " select "
        tmpCmtList = tmpCmtList + selectSQL
        tmpCmtList = tmpCmtList + "from " + MemDb + "tmpCmtList1_" + sId.ToString() + " e, usr u1, usr u2, " + MemDb + "tmpallstatpmstab_" + sId.ToString() + " p "
        tmpCmtList = tmpCmtList + "where e.statid = p.statid and e.lmodusr = u1.usrid and e.crusr = u2.usrid and "
        tmpCmtList = tmpCmtList + "e.crusr = " + usrId.ToString() + " and p.statid = " + MEMO_STATUS_ID.ToString()
        ret = Glob.ExecuteSQL(DB, tmpCmtList)

        tmpSql = ""
        tmpSql = "select * from " + MemDb + "tmpcmtlist_" + sId.ToString()
        ' Create xml-comment-list
        listTbName = CreateCmtListXML(tmpSql, sId, True, 1)

        ' free temp tables
        DeleteTempDocIdTable(sId)
        DeleteAllUserInGrpTab(sId)

        Return listTbName
    End Function

    ''' <summary>
    ''' Runs sqlCmd and wraps each row in &lt;row&gt; inside a &lt;doccommentlist&gt; element,
    ''' optionally inside &lt;search&gt;. act selects the row layout: 1 for full comment rows, 2 for
    ''' result-list rows, and any other value yields empty &lt;row&gt;&lt;/row&gt; elements. A
    ''' failed query still returns the empty list element.
    ''' </summary>
    Private Function CreateCmtListXML(ByVal sqlCmd As String, _
                                      ByVal sId As Long, _
                                      ByVal withTopNode As Boolean, _
                                      ByVal act As Long) As String
        Dim rs As IxsaLix.Data.Database.RecordSet = Nothing
        Dim resBuf As StringBuilder = New StringBuilder()

        If withTopNode Then resBuf.Append("<search sipversion='1'>")
        resBuf.Append("<doccommentlist tabversion = '1'>")

        rs = Glob.GetRecordSet(DB, sqlCmd)

        If rs.LastQuerySuccessful Then
            While rs.ReadNext() = True
                resBuf.Append("<row>")
                If act = 1 Then
                    AppendXMLFromDynaset(rs, resBuf)
                ElseIf act = 2 Then
                    AppendXMLForResultList(rs, resBuf)
                End If
                resBuf.Append("</row>")
            End While
            rs.Close()
        End If

        resBuf.Append("</doccommentlist>")
        If withTopNode Then resBuf.Append("</search>")

        Return resBuf.ToString()

    End Function

    ''' <summary>
    ''' Writes one full comment row as child elements. It reads the column aliases produced by
    ''' GetCmtList's select (lmodusrnme, crsurname and so on). Both dates are written as 14 digits
    ''' in yyyyMMddHHmmss order.
    ''' </summary>
    Private Sub AppendXMLFromDynaset(ByVal oDyn As IxsaLix.Data.Database.RecordSet, _
                                     ByVal resBuf As System.Text.StringBuilder)
        Dim cmt As String = ""
        Dim famId, docId, cmtId, statId, lmodUsr, crUsr As Long
        Dim cc, docno, kd, lmodUsrNme, lmodEmail, lmodSurName, lmodPreName, crUsrNme, cremail, crsurname, crprename As String
        Dim tmpStr As String = ""
        Dim lmodD As Date
        Dim crD As Date

        famId = oDyn.ValNum("famid")
        docId = oDyn.ValNum("docid")
        cmtId = oDyn.ValNum("cmtid")
        statId = oDyn.ValNum("statid")
        lmodUsr = oDyn.ValNum("lmodusr")
        crUsr = oDyn.ValNum("crusr")
        lmodUsrNme = Glob.XmlText(oDyn.ValStr("lmodusrnme"))
        crUsrNme = Glob.XmlText(oDyn.ValStr("crusrnme"))
        lmodEmail = oDyn.ValStr("lmodemail")
        cremail = oDyn.ValStr("cremail")
        lmodSurName = oDyn.ValStr("lmodsurname")
        crsurname = oDyn.ValStr("crsurname")
        lmodPreName = oDyn.ValStr("lmodprename")
        crprename = oDyn.ValStr("crprename")
        cc = oDyn.ValStr("cc")
        docno = oDyn.ValStr("docno")
        kd = oDyn.ValStr("kd")
        lmodD = oDyn.ValDate("lmod")
        crD = oDyn.ValDate("crdte")
        cmt = oDyn.ValStr("cmt")

        ' handle special characters
        cmt = Glob.XmlText(cmt)

        ' The comment text and both user names have passed through Glob.XmlText; the e-mail, name
        ' and document fields are placed between the tags as read.
        tmpStr = String.Format("<famid>{0}</famid><docid>{1}</docid>", famId, docId)
        resBuf.Append(tmpStr)
        tmpStr = String.Format("<cc>{0}</cc><docno>{1}</docno><kd>{2}</kd>", cc, docno, kd)
        resBuf.Append(tmpStr)
        tmpStr = String.Format("<cmtid>{0}</cmtid><statid>{1}</statid>", cmtId, statId)
        resBuf.Append(tmpStr)
        tmpStr = String.Format("<cmttext>{0}</cmttext>", cmt)
        resBuf.Append(tmpStr)
        tmpStr = String.Format("<lmodusr>{0}</lmodusr><lmodusrnme>{1}</lmodusrnme><lmod>{2}</lmod>", lmodUsr, lmodUsrNme, lmodD.ToString("yyyyMMddHHmmss"))
        resBuf.Append(tmpStr)
        tmpStr = String.Format("<crusr>{0}</crusr><crusrnme>{1}</crusrnme><crdte>{2}</crdte>", crUsr, crUsrNme, crD.ToString("yyyyMMddHHmmss"))
        resBuf.Append(tmpStr)
        tmpStr = String.Format("<lmodemail>{0}</lmodemail><cremail>{1}</cremail>", lmodEmail, cremail)
        resBuf.Append(tmpStr)
        tmpStr = String.Format("<lmodsurname>{0}</lmodsurname><crsurname>{1}</crsurname>", lmodSurName, crsurname)
        resBuf.Append(tmpStr)
        tmpStr = String.Format("<lmodprename>{0}</lmodprename><crprename>{1}</crprename>", lmodPreName, crprename)
        resBuf.Append(tmpStr)
    End Sub

    ''' <summary>
    ''' Writes one result-list row. It opens with camel-cased tags (famId, memId, orgMemId, docId,
    ''' cmtText, statId, cmtId, val) and then uses the same document, user and date tags as the full
    ''' layout.
    ''' </summary>
    Private Sub AppendXMLForResultList(ByVal oDyn As IxsaLix.Data.Database.RecordSet, _
                                       ByVal resBuf As System.Text.StringBuilder)
        Dim cmt As String = ""
        Dim famId, orgMemId, docId, cmtId, statId As Long
        Dim val As Long
        Dim lmodUsr As Integer = 0
        Dim crUsr As Long = 0
        Dim lmodUsrNme As String = ""
        Dim crUsrNme As String = ""
        Dim lmodEmail As String = ""
        Dim cremail As String = ""
        Dim cc As String = ""
        Dim docno As String = ""
        Dim kd As String = ""
        Dim lmodSurName As String = ""
        Dim crsurname As String = ""
        Dim lmodPreName As String = ""
        Dim crprename As String = ""
        Dim lmodD As Date = New Date()
        Dim crD As Date = New Date()
        Dim memId As Long
        Dim tmpStr As String = ""

        famId = oDyn.ValNum("famId")
        memId = oDyn.ValNum("memId")
        docId = oDyn.ValNum("docId")
        orgMemId = oDyn.ValNum("orgMemId")
        statId = oDyn.ValNum("statId")
        cmtId = oDyn.ValNum("cmtId")
        val = oDyn.ValNum("val")
        cmt = oDyn.ValStr("cmt")
        lmodUsrNme = oDyn.ValStr("lmodusrnme")
        crUsrNme = oDyn.ValStr("crusrnme")
        lmodEmail = oDyn.ValStr("lmodemail")
        cremail = oDyn.ValStr("cremail")
        lmodSurName = oDyn.ValStr("lmodsurname")
        crsurname = oDyn.ValStr("crsurname")
        lmodPreName = oDyn.ValStr("lmodprename")
        crprename = oDyn.ValStr("crprename")
        lmodD = oDyn.ValDate("lmod")
        crD = oDyn.ValDate("crdte")

        ' handle special characters
        cmt = Glob.XmlText(cmt)


        ' User ids and the string fields are read a second time. Only this second read applies
        ' Glob.XmlText to the user names, and these values are the ones that reach the output.
        lmodUsr = oDyn.ValNum("lmodusr")
        crUsr = oDyn.ValNum("crusr")

        lmodUsrNme = Glob.XmlText(oDyn.ValStr("lmodusrnme"))
        crUsrNme = Glob.XmlText(oDyn.ValStr("crusrnme"))
        lmodEmail = oDyn.ValStr("lmodemail")
        cremail = oDyn.ValStr("cremail")
        lmodSurName = oDyn.ValStr("lmodsurname")
        crsurname = oDyn.ValStr("crsurname")
        lmodPreName = oDyn.ValStr("lmodprename")
        crprename = oDyn.ValStr("crprename")
        cc = oDyn.ValStr("cc")
        docno = oDyn.ValStr("docno")
        kd = oDyn.ValStr("kd")
        lmodD = oDyn.ValDate("lmod")
        crD = oDyn.ValDate("crdte")

        tmpStr = String.Format("<famId>{0}</famId><memId>{1}</memId><orgMemId>{2}</orgMemId><docId>{3}</docId><cmtText>{4}</cmtText><statId>{5}</statId><cmtId>{6}</cmtId><val>{7}</val>", _
                               famId, memId, orgMemId, docId, cmt, statId, cmtId, val)
        resBuf.Append(tmpStr)
        tmpStr = String.Format("<cc>{0}</cc><docno>{1}</docno><kd>{2}</kd>", cc, docno, kd)
        resBuf.Append(tmpStr)
        tmpStr = String.Format("<lmodusr>{0}</lmodusr><lmodusrnme>{1}</lmodusrnme><lmod>{2}</lmod>", lmodUsr, lmodUsrNme, lmodD.ToString("yyyyMMddHHmmss"))
        resBuf.Append(tmpStr)
        tmpStr = String.Format("<crusr>{0}</crusr><crusrnme>{1}</crusrnme><crdte>{2}</crdte>", crUsr, crUsrNme, crD.ToString("yyyyMMddHHmmss"))
        resBuf.Append(tmpStr)
        tmpStr = String.Format("<lmodemail>{0}</lmodemail><cremail>{1}</cremail>", lmodEmail, cremail)
        resBuf.Append(tmpStr)
        tmpStr = String.Format("<lmodsurname>{0}</lmodsurname><crsurname>{1}</crsurname>", lmodSurName, crsurname)
        resBuf.Append(tmpStr)
        tmpStr = String.Format("<lmodprename>{0}</lmodprename><crprename>{1}</crprename>", lmodPreName, crprename)
        resBuf.Append(tmpStr)
    End Sub

    ''' <summary>
    ''' Recreates the per-Sid table of users the caller may see, with usrid, usrnme, email, nme and
    ''' prenme. A super admin gets every user linked to the tree through inusrtree. Others get the
    ''' members of any group they belong to whose tid is the tree, themselves included, since the
    ''' caller is also matched as g2. usr is an optional comma list of user ids that narrows either
    ''' branch; blank means no narrowing.
    ''' </summary>
    Private Sub CreateAllUserInGrpTab(ByVal usrId As Long, _
                                      ByVal sId As Long, _
                                      ByVal treeId As Long, _
                                      ByVal isSuperAdm As Long, _
                                      ByVal usr As String)
        Dim sql As String = ""
        Dim errCode As Long = 0
        Dim allUsrInGrpTabNme As String

        allUsrInGrpTabNme = MemDb + "tmpalluseringrptab_" + sId.ToString()

        Glob.ExecuteSQL(DB, "drop table " + allUsrInGrpTabNme)

        If isSuperAdm <> 0 Then
            sql = "create table " + allUsrInGrpTabNme + " as select distinct u.usrid usrid, u.usrnme usrnme, u.email email, u.nme nme, u.prenme prenme from usr u, inusrtree t where u.usrid = t.usrid and t.treeid = " + treeId.ToString()
            ' The filter goes through ToIdList, so only the numeric parts of usr reach the SQL;
            ' for example, "4, 7,abc" becomes "4,7".
            If usr.Trim().Length > 0 Then
                sql += " and u.usrid in (" + ToIdList(usr) + ")"
            End If
        Else
            sql += "create table " + allUsrInGrpTabNme + " as select distinct u.usrid usrid, u.usrnme usrnme, u.email email, u.nme nme, u.prenme prenme from usr u, inusrgrprel g1, inusrgrprel g2, inusrgrp g "
            sql += " where g1.usrid = " + usrId.ToString() + " and g1.usrgrpid = g2.usrgrpid and g2.usrid = u.usrid and g2.usrgrpid = g.usrgrpid and g.tid = " + treeId.ToString()
            If usr.Trim().Length > 0 Then
                sql += " and g2.usrid in (" + ToIdList(usr) + ")"
            End If
        End If

        errCode = Glob.ExecuteSQL(DB, sql)
    End Sub

    ' keeps only the numeric ids of a comma-separated list
    Private Shared Function ToIdList(ByVal lst As String) As String
        ' Each comma-separated piece is trimmed, parsed as Long and re-formatted. " 007" becomes
        ' "7" and empty pieces vanish, so ",5,,6" yields "5,6"; input with no numeric piece gives
        ' an empty string.
        Dim ids As List(Of String) = New List(Of String)
        Dim id As Long

        For Each s As String In lst.Split(","c)
            If Long.TryParse(s.Trim(), id) Then ids.Add(id.ToString())
        Next

        Return String.Join(",", ids)
    End Function

    ''' <summary>
    ''' Stages document metadata for the given doc ids in tmpDocIdTab (famid, memid, docid, cc,
    ''' docno, kd, keyed by docid). Members returned by PatentInfo.GetPatFromDoc are first written
    ''' to a keyless "X" table, then copied with select distinct into the keyed table, so identical
    ''' member rows collapse to one. The table name is built from Me.Sid; the sId argument does not
    ''' enter it.
    ''' </summary>
    Private Sub CreateTempDocIdTable(ByVal docIds As Long(), ByVal sId As Long)
        Dim docTabNme As String
        Dim myRs As IxsaLix.Data.Database.RecordSet = Nothing
        Dim pList = PatentInfo.GetPatFromDoc(DB, docIds, User)
        Dim idList = New List(Of Long)
        Dim m As SipServerComm.SipPatentMember

        docTabNme = MemDb + "tmpDocIdTab_" + Me.Sid.ToString()

        Glob.ExecuteSQL(DB, "drop table " + docTabNme + "X")
        Glob.ExecuteSQL(DB, "create table " + docTabNme + "X (famid number, memid number, docid number, cc varchar(2), docno varchar(20), kd varchar(2))")
        Glob.ExecuteSQL(DB, "drop table " + docTabNme)
        Glob.ExecuteSQL(DB, "create table " + docTabNme + " (famid number, memid number, docid number, cc varchar(2), docno varchar(20), kd varchar(2), primary key (docid))")

        ' The recordset inserts, the copy into the keyed table and the drop of the X table all run
        ' inside one transaction committed at the end.
        DB.BeginTransaction()

        myRs = Glob.GetRecordSet(DB, "select * from " + docTabNme + "X")

        ' If the X table cannot be read, no rows are added and the keyed table stays empty, so
        ' every later join over it yields nothing.
        If myRs.LastQuerySuccessful Then

            For Each m In pList
                myRs.AddNew()
                myRs.ValNum("docid") = m.DocId
                myRs.ValNum("memid") = m.MemId
                myRs.ValNum("famid") = m.FamId
                myRs.ValStr("cc") = m.CC
                myRs.ValStr("docno") = m.DocNo
                myRs.ValStr("kd") = m.KD
            Next

            myRs.Close()

        End If

        Glob.ExecuteSQL(DB, "insert into " + docTabNme + "(famid, memid, docid, cc, docno, kd) select distinct famid, memid, docid, cc, docno, kd from " + docTabNme + "X")
        Glob.ExecuteSQL(DB, "drop table " + docTabNme + "X")

        DB.CommitTransaction()
    End Sub

    ''' <summary>
    ''' Allowed for a super admin, or for the creator of a comment whose current status is the memo
    ''' status; anyone else gets -3988. Or evaluates both sides, so both lookups run even for a
    ''' super admin. The method overwrites status, text, last modifier and last-modified time, then
    ''' flags doc comments (type 2) as changed for the tree. A cmtId that matches no comment still
    ''' returns 0 and still sets the flag.
    ''' </summary>
    Private Function ModifyComment(ByVal cmtId As Long, ByVal usrId As Long, ByVal statId As Long, ByVal treeId As Long, ByVal isSuperAdm As Long, ByVal cmt As String) As Integer

        If isSuperAdm > 0 Or (GetCmtStatId(cmtId) = MEMO_STATUS_ID AndAlso GetCmtCrUsr(cmtId) = usrId) Then
            Dim myRs As IxsaLix.Data.Database.RecordSet
            Dim sql As String

            ' check if comment exists
            sql = "select cmtId, statId, cmt, lMod, lModUsr from InDocCmt where cmtId = " + cmtId.ToString()
            myRs = Glob.GetRecordSet(DB, sql)

            If myRs.LastQuerySuccessful AndAlso myRs.ReadNext() Then
                myRs.ValNum("statid") = statId
                myRs.ValNum("lModUsr") = usrId
                myRs.ValStr("cmt") = cmt
                ' lmod takes the server's local time from DateTime.Now, while the change table
                ' stamps rows with the database's current_timestamp.
                myRs.ValDate("lmod") = DateTime.Now()

                myRs.Update()
            End If

            ' Type 2 is the im_doccmt case in RebuildTabIMIndex, so the next text search rebuilds
            ' that full-text table.
            AddCommentChange(DB, treeId, 2)

            Return 0
        Else
            Return -3988
        End If
    End Function

    ''' <summary>
    ''' Uses the same permission rule as ModifyComment and returns -3989 on refusal. The change flag
    ''' is written before the delete runs. The delete's outcome is not inspected, so 0 comes back
    ''' once permission passes.
    ''' </summary>
    Private Function RemoveComment(ByVal cmtId As Long, ByVal usrId As Long, ByVal treeId As Long, ByVal isSuperAdm As Long) As Integer
        Dim sql As String = ""

        If isSuperAdm > 0 Or (GetCmtStatId(cmtId) = MEMO_STATUS_ID AndAlso GetCmtCrUsr(cmtId) = usrId) Then
            sql = "delete from indoccmt where cmtid = " + cmtId.ToString()
            AddCommentChange(DB, treeId, 2)
            Glob.ExecuteSQL(DB, sql)
            Return 0
        Else
            Return -3989
        End If
    End Function

    ''' <summary>
    ''' Requires at least add on statId; super admins and the memo status always have write.
    ''' Otherwise it returns result XML with success false and cmtid -1. The new id comes from the
    ''' inseq row named indoccmtid: 1000000 when that row does not exist yet, else the stored value
    ''' plus one, e.g. 1000041 after 1000040. The comment is inserted with both creation and
    ''' last-modified fields set to now and usrId, and the tree's comment-change flag is set.
    ''' </summary>
    Private Function AddComment(ByVal docId As Long, ByVal memId As Long, ByVal usrId As Long, ByVal statId As Long, ByVal cmt As String, ByVal treeId As Long, ByVal isSuperAdm As Long) As String
        Dim myRs As IxsaLix.Data.Database.RecordSet = Nothing
        Dim sql As String = ""
        Dim retVal As String = ""
        Dim newId As Long = 0
        Dim CmtStatPmsVal As CmtStatPms

        CmtStatPmsVal = GetCmtStatPms(-1, statId, usrId, treeId, isSuperAdm)

        ' need at least add permission to add a new comment
        If CmtStatPmsVal < CmtStatPms.add Then
            retVal = "<search sipversion = '1'><info><row><success>false</success><cmtid>-1</cmtid></row></info></search>"
            Return retVal
        End If

        ' The name is compared through lower(), so a row stored in any letter case matches.
        sql = "select seqno from inseq where lower(nme) = 'indoccmtid'"
        myRs = Glob.GetRecordSet(DB, sql)

        If myRs.LastQuerySuccessful Then
            If myRs.ReadNext() = False Then
                newId = 1000000
                sql = ""
                sql += "insert into inseq (seqno, nme) values(" + newId.ToString() + ", 'indoccmtid')"
            Else
                newId = myRs.ValNum("seqno")
                newId += 1
                sql = ""
                sql += "update inseq set seqno = " + newId.ToString() + " where lower(nme) = 'indoccmtid'"
            End If
            myRs.Close()

            Glob.ExecuteSQL(DB, sql)
        End If

        ' create new comment
        sql = "select cmtId, docId, memId, treeId, statId, cmt, crDte, crUsr, lMod, lModUsr from InDocCmt where cmtId = -999999"
        ' The -999999 filter returns an empty recordset with the needed columns, used only as the
        ' target for AddNew.
        myRs = Glob.GetRecordSet(DB, sql)

        If myRs.LastQuerySuccessful Then
            myRs.AddNew()
            myRs.ValNum("cmtId") = newId
            myRs.ValNum("docid") = docId
            myRs.ValNum("memId") = memId
            myRs.ValNum("treeId") = treeId
            myRs.ValNum("statId") = statId
            myRs.ValStr("cmt") = cmt
            myRs.ValDate("crDte") = DateTime.Now()
            myRs.ValDate("lMod") = DateTime.Now()
            myRs.ValNum("crUsr") = usrId
            myRs.ValNum("lModUsr") = usrId

            myRs.Update()
        End If

        AddCommentChange(DB, treeId, 2)

        retVal = "<search sipversion = '1'><info><row><success>true</success><cmtid>" + newId.ToString() + "</cmtid></row></info></search>"

        Return retVal
    End Function

    ''' <summary>
    ''' Marks the (tree, type) row as unchanged and stamps it with the database time, which also
    ''' restarts the six-day window checked by IsSomethingChanged. It only updates, so the row must
    ''' already exist.
    ''' </summary>
    Private Shared Sub RemoveCommentChange(ByVal inDb As IxsaLix.Data.Database.Connector, _
                                           ByVal treeId As Long, _
                                           ByVal type As Integer)

        Glob.ExecuteSQL(inDb, "update InCmtChange set isChanged = 0, dte = current_timestamp where treeId = " + treeId.ToString() + " and type =" + type.ToString())

    End Sub

    ''' <summary>
    ''' Flags a (tree, type) pair as changed so RebuildTabIMIndex rebuilds the matching full-text
    ''' table. The change table is ensured first: an unreadable one is dropped, then create is
    ''' attempted every time and its failure on an existing table is ignored. The pair's row is then
    ''' replaced by one with ischanged 1 and the current database time. Public and Shared, it needs
    ''' only the connection passed in.
    ''' </summary>
    Public Shared Sub AddCommentChange(ByVal inDb As IxsaLix.Data.Database.Connector, _
                                       ByVal treeId As Long, _
                                       ByVal type As Integer)
        Dim sql As String = ""

        ' check if table exists
        If IsChangeTableOK(inDb) = False Then
            Glob.ExecuteSQL(inDb, "drop table incmtchange")
        End If

        sql = "create table incmtchange (treeid number, type number, ischanged number, dte date)"
        Glob.ExecuteSQL(inDb, sql)

        sql = String.Format("delete from incmtchange where treeid = {0} and type = {1}", treeId, type)
        Glob.ExecuteSQL(inDb, sql)

        sql = String.Format("insert into incmtchange (treeid, type, ischanged, dte) values({0}, {1}, {2}, current_timestamp)", _
                            treeId, type, 1)
        Glob.ExecuteSQL(inDb, sql)

    End Sub

    ''' <summary>
    ''' Recreates a SQLite fts3 full-text table when its content may be stale: type 1 indexes incmt
    ''' cmt by famid, type 2 indoccmt cmt by memid (queried by CreateSQL), type 3 InDocFieldData val
    ''' by docid. A rebuild drops, recreates and refills the table. Another rebuild happens only
    ''' when AddCommentChange flags the pair again, when six days pass, or when the table cannot be
    ''' read.
    ''' </summary>
    Public Shared Sub RebuildTabIMIndex(ByVal inDb As IxsaLix.Data.Database.Connector, _
                                        ByVal treeId As Long, _
                                        ByVal type As Integer)
        Dim idxNme As String = ""
        Dim isOK As Boolean
        Dim sql As String = ""
        Dim sqlCreate As String = ""
        Dim sqlInsert As String = ""


        isOK = False

        ' init
        If type = 1 Then
            idxNme = "im_famcmt"
            sql = "drop table im_famcmt"
            sqlCreate = "CREATE VIRTUAL TABLE im_famcmt USING fts3(cmt, famid)"
            sqlInsert = "insert into im_famcmt (cmt, famid) select cmt, famid from incmt"
        ElseIf type = 2 Then
            idxNme = "im_doccmt"
            sql = "drop table im_doccmt"
            sqlCreate = "CREATE VIRTUAL TABLE im_doccmt USING fts3(cmt, memid)"
            sqlInsert = "insert into im_doccmt (cmt, memid) select cmt, memid from indoccmt"
        ElseIf type = 3 Then
            idxNme = "im_addfld"
            sql = "drop table im_addfld"
            sqlCreate = "CREATE VIRTUAL TABLE im_addfld USING fts3(txt, dID)"
            sqlInsert = "insert into im_addfld (txt, dID) select val, docid from InDocFieldData"
        End If

        ' check if table exists
        If IsChangeTableOK(inDb) = False Then
            ' Same repair as in AddCommentChange: a change table without a readable dte column is
            ' replaced.
            isOK = Glob.ExecuteSQL(inDb, "drop table InCmtChange")
            isOK = Glob.ExecuteSQL(inDb, "create table InCmtChange (treeId number, type number, isChanged number, dte date)")
        End If

        ' recreate im index only if something has changed
        If IsSomethingChanged(inDb, treeId, type) Or Not IndexExists(inDb, idxNme) Then

            ' Each result lands in isOK and the next statement runs regardless; the drop simply
            ' fails when the table does not exist yet. AddCommentChange runs before
            ' RemoveCommentChange so that the row RemoveCommentChange updates is sure to exist,
            ' leaving it with isChanged 0 and a fresh timestamp.
            isOK = Glob.ExecuteSQL(inDb, sql)
            isOK = Glob.ExecuteSQL(inDb, sqlCreate)
            isOK = Glob.ExecuteSQL(inDb, sqlInsert)

            ' add change
            AddCommentChange(inDb, treeId, type)

            ' remove change
            RemoveCommentChange(inDb, treeId, type)

        End If

    End Sub

    ''' <summary>
    ''' Probes a table by selecting from it: a successful query counts as existing, and only then is
    ''' the recordset closed.
    ''' </summary>
    Private Shared Function IndexExists(ByVal inDb As IxsaLix.Data.Database.Connector, _
                                        ByVal idxNme As String)
        Dim myRs = Glob.GetRecordSet(inDb, "select * from " + idxNme)
        Dim exists As Boolean = myRs.LastQuerySuccessful

        If exists Then myRs.Close()

        Return exists
    End Function

    ''' <summary>
    ''' Returns True when the (tree, type) row has a nonzero isChanged, when its date is more than
    ''' six days behind current_timestamp, or when no row exists. A failed query gives False. For
    ''' example, a row with isChanged 0 stamped seven days earlier returns True.
    ''' </summary>
    Private Shared Function IsSomethingChanged(ByVal inDb As IxsaLix.Data.Database.Connector, _
                                               ByVal treeId As Long, _
                                               ByVal type As Integer)
        Dim sql As String
        Dim isChanged As Long = 0
        Dim myRs As IxsaLix.Data.Database.RecordSet = Nothing
        Dim actDte, lchDte As Date

        sql = String.Format("select isChanged, current_timestamp actDte, dte from InCmtChange where treeId = {0} and type = {1}", _
                            treeId.ToString(), type.ToString())
        myRs = Glob.GetRecordSet(inDb, sql)

        If myRs.LastQuerySuccessful Then
            If myRs.ReadNext() Then
                isChanged = myRs.ValNum("isChanged")

                ' Both times come from the same row, so the age is measured on the database clock.
                lchDte = myRs.ValDate("dte")
                actDte = myRs.ValDate("actDte")

                ' set to changed if the change-date is older than 6 days
                If (actDte - lchDte).TotalDays > 6 Then
                    isChanged = 1
                End If
            Else
                ' set to changed if no record has been found
                isChanged = 1
            End If
            myRs.Close()
        End If

        Return (isChanged <> 0)
    End Function

    ''' <summary>
    ''' Treats the change table as usable when selecting its dte column succeeds, so a missing table
    ''' and a missing column both give False.
    ''' </summary>
    Private Shared Function IsChangeTableOK(ByVal inDb As IxsaLix.Data.Database.Connector) As Boolean
        Dim myRs As IxsaLix.Data.Database.RecordSet = Nothing
        Dim sql As String = ""
        Dim retVal As Boolean

        sql = "select dte from InCmtChange"
        retVal = False

        myRs = Glob.GetRecordSet(inDb, sql)

        If myRs.LastQuerySuccessful Then
            retVal = True
            myRs.Close()
        End If

        Return retVal
    End Function

    ''' <summary>
    ''' Creates a status in the given tree with txt, clr, val and an icon sent as base64. The id
    ''' comes from the InSeq row 'indoccmtstatid': 1000001 if that row is absent, else the stored
    ''' value plus one. It returns result XML with success true and the new statId. No group
    ''' permissions are written, so non-super-admins see the status only after SetStatusGroupPms
    ''' gives their groups a pms.
    ''' </summary>
    Private Function AddCmtStatus(ByVal txt As String, ByVal clr As Long, ByVal val As Long, ByVal b64Icon As String, ByVal usrId As Long, ByVal treeId As Long) As String
        Dim myRs As IxsaLix.Data.Database.RecordSet = Nothing
        Dim sql As String = ""
        Dim retVal As String = ""
        Dim newId As Long = 0
        Dim ico As Long = 0
        Dim binIcon() As Byte

        ' The icon is decoded before any database work, so invalid base64 raises a FormatException
        ' and nothing is written; an empty string gives an empty byte array.
        binIcon = Convert.FromBase64String(b64Icon)

        ' get new id and set new id
        sql = "select seqNo from InSeq where lower(nme) = 'indoccmtstatid'"
        myRs = Glob.GetRecordSet(DB, sql)

        If myRs.LastQuerySuccessful Then
            If myRs.ReadNext Then
                newId = myRs.ValNum("seqNo") + 1
                sql = "update InSeq set seqNo = " + newId.ToString() + " where lower(nme) = 'indoccmtstatid'"
            Else
                newId = 1000001
                ' The row is inserted under 'InDocCmtStatId'; the lower() comparison above still
                ' finds it on the next call.
                sql = "insert into InSeq (nme, seqNo) values('InDocCmtStatId', " + newId.ToString() + ")"
            End If
            myRs.Close()
            Glob.ExecuteSQL(DB, sql)
        End If


        ' add comment status
        sql = "select * from InDocCmtStat where statid = -99999999"
        ' The impossible id yields an empty recordset with every column, used as the target for
        ' AddNew.
        myRs = Glob.GetRecordSet(DB, sql)

        If myRs.LastQuerySuccessful Then
            myRs.AddNew()
            myRs.ValNum("treeid") = treeId
            myRs.ValNum("statId") = newId
            myRs.ValStr("txt") = txt
            myRs.ValNum("clr") = clr
            myRs.ValNum("val") = val
            myRs.Value("ico") = binIcon
            myRs.Update()
        End If

        retVal = "<Search SipVersion = '1'><info><row><success>true</success><statId>" + newId.ToString() + "</statId></row></info></Search>"

        Return retVal
    End Function

    ''' <summary>
    ''' Super admins only; anyone else gets -3990. Overwrites txt, clr, val and icon of the status.
    ''' A non-memo status must belong to treeId, while the memo status is matched by id alone. The
    ''' success path ends without a Return, so it yields 0, the Integer default.
    ''' </summary>
    Private Function ModifyCmtStatus(ByVal statId As Long, ByVal txt As String, ByVal clr As Long, ByVal val As Long, ByVal b64Icon As String, ByVal usrId As Long, ByVal treeId As Long, ByVal isSuperAdm As Long) As Integer
        Dim sql As String = ""

        If isSuperAdm = 0 Then
            Return -3990
        End If

        Dim binIcon() As Byte
        Dim rs As IxsaLix.Data.Database.RecordSet = Nothing

        binIcon = Convert.FromBase64String(b64Icon)

        If statId = MEMO_STATUS_ID Then
            rs = Glob.GetRecordSet(DB, "select statid, txt, clr, val, ico from InDocCmtStat where statid = " + statId.ToString())
        Else
            rs = Glob.GetRecordSet(DB, "select statid, txt, clr, val, ico from InDocCmtStat where statid = " + statId.ToString() + " and treeid = " + treeId.ToString())
        End If
        ' When no row matches, the fields are left as they are.
        If rs.ReadNext() Then
            rs.ValStr("txt") = txt
            rs.ValNum("clr") = clr
            rs.ValNum("val") = val
            rs.Value("ico") = binIcon
        End If

        rs.Update()

    End Function

    ''' <summary>
    ''' Returns the caller's level for a comment (cmtId &gt; 0) or for a status (cmtId &lt;= 0;
    ''' callers here pass -1). A comment whose status is the memo status gives write. Otherwise a
    ''' nonzero isSuperAdm or the memo statId gives write. Failing both, the result is the highest
    ''' pms among the caller's groups for that status, taken from the comment's status when cmtId is
    ''' given. pms starts at 0 and stays 0, below read, when no row is read.
    ''' </summary>
    Private Function GetCmtStatPms(ByVal cmtId As Long, ByVal statId As Long, ByVal usrId As Long, ByVal treeId As Long, isSuperAdm As Long) As CmtStatPms
        Dim sql As String = ""
        Dim pms As Long

        ' And does not short-circuit, so GetCmtStatId runs on every call, whatever cmtId is.
        If cmtId > 0 And GetCmtStatId(cmtId) = MEMO_STATUS_ID Then
            Return CmtStatPms.write
        ElseIf isSuperAdm Or statId = MEMO_STATUS_ID Then
            pms = CmtStatPms.write
            Return CmtStatPms.write
        End If

        If cmtId > 0 Then
            sql = "select max(p.pms) pms from indoccmtstatpms p, inusrgrprel g, indoccmt c where g.usrid = " + usrId.ToString() + " and c.cmtid = " + cmtId.ToString() + " and p.statid = c.statid and g.usrgrpid = p.grpid"
        Else
            sql = "select max(p.pms) pms from indoccmtstatpms p, inusrgrprel g where g.usrid = " + usrId.ToString() + " and p.statid = " + statId.ToString() + " and g.usrgrpid = p.grpid"
        End If

        Dim myRs As IxsaLix.Data.Database.RecordSet = Nothing

        myRs = Glob.GetRecordSet(DB, sql)

        If myRs.LastQuerySuccessful Then
            If myRs.ReadNext() Then
                pms = myRs.ValNum("pms")
            End If
            myRs.Close()
        End If

        Return pms
    End Function

    ''' <summary>
    ''' Returns the status id of a comment, or 0 when the comment is missing or the query fails. It
    ''' is read as Long and returned as Integer.
    ''' </summary>
    Private Function GetCmtStatId(ByVal cmtId As Long) As Integer
        Dim myRs As IxsaLix.Data.Database.RecordSet = Nothing
        Dim sql As String = ""
        Dim statId As Long = 0


        sql = "select statid from indoccmt where cmtid = "
        sql += cmtId.ToString()
        myRs = Glob.GetRecordSet(DB, sql)

        If myRs.LastQuerySuccessful Then
            If myRs.ReadNext() Then
                statId = myRs.ValNum("statid")
            End If
            myRs.Close()
        End If

        Return statId
    End Function

    ''' <summary>
    ''' Returns the creator id of a comment, or 0 when the comment is missing or the query fails, so
    ''' a missing comment matches only a caller whose id is 0.
    ''' </summary>
    Private Function GetCmtCrUsr(ByVal cmtId As Long) As Long
        Dim myRs As IxsaLix.Data.Database.RecordSet = Nothing
        Dim crUsr As Long = 0

        myRs = Glob.GetRecordSet(DB, "select crusr from indoccmt where cmtid = " + cmtId.ToString())

        If myRs.LastQuerySuccessful Then
            If myRs.ReadNext() Then crUsr = myRs.ValNum("crusr")
            myRs.Close()
        End If

        Return crUsr
    End Function

    ''' <summary>
    ''' Super admins only; anyone else gets -3991. The status is deleted only if it belongs to
    ''' treeId, so an id from another tree or an unknown id leaves the table unchanged and still
    ''' returns 0. Rows in indoccmtstatpms for the status are not touched here.
    ''' </summary>
    Private Function RemCmtStatus(ByVal statId As Long, ByVal usrId As Long, ByVal treeId As Long, ByVal isSuperAdm As Long) As Integer
        Dim sql As String = ""

        If isSuperAdm = 0 Then
            Return -3991
        End If

        sql = "delete from InDocCmtStat where statId = " + statId.ToString() + " and treeId = " + treeId.ToString()
        Glob.ExecuteSQL(DB, sql)

        Return 0
    End Function

    ''' <summary>
    ''' Builds two XML tables from the per-Sid permitted-status table, which is recreated here and
    ''' left in place. CmtStatusList holds each permitted status with txt, clr, val, base64 icon and
    ''' the caller's pms. CmtStatusGrpRel lists every group assignment of those statuses. For a
    ''' super admin, pms there is always max (3) while orgpms keeps the stored value; for others
    ''' both carry the stored value.
    ''' </summary>
    Private Function GetCmtStatList(ByVal treeId As Long, ByVal isSuperAdm As Long, ByVal usrId As Long, ByVal sId As Long, ByVal withTopNode As Boolean) As String
        Dim myRs As IxsaLix.Data.Database.RecordSet = Nothing
        Dim pms, grpId, statId, clr, val As Long
        Dim txt As String
        Dim tmpCmdList As String = ""
        Dim tmpCmdList2 As String = ""
        Dim sqlStr As String = ""
        Dim x As IxsaLix.Data.XML.Manager = New IxsaLix.Data.XML.Manager()
        Dim b64Image As String
        Dim bImage() As Byte

        x.AddTable("CmtStatusList")
        x.AddField("statId")
        x.AddField("txt")
        x.AddField("clr")
        x.AddField("val")
        x.AddField("ico")
        x.AddField("pms")

        CreateAllStatPmsTab(usrId, sId, treeId, isSuperAdm, "")

        ' The inner query collapses duplicate statId rows of the temp table to their highest pms
        ' before the join, so each status appears once. Duplicates arise with the memo status,
        ' which for tree 0 can come both from the tree query and from the explicit insert.
        tmpCmdList2 = "select distinct s.statId, max(p.pms) pms from InDocCmtStat s, " + MemDb + "tmpAllStatPmsTab_" + sId.ToString() + " p where p.statId = s.statId group by s.statId"
        sqlStr += "select s.statId, s.txt, s.clr, s.val, s.ico, p.pms from InDocCmtStat s, (" + tmpCmdList2 + ") p where s.statId = p.statId"
        myRs = Glob.GetRecordSet(DB, sqlStr)

        If myRs.LastQuerySuccessful Then
            While myRs.ReadNext()
                statId = myRs.ValNum("statId")
                clr = myRs.ValNum("clr")
                txt = myRs.ValStr("txt")
                val = myRs.ValNum("val")
                pms = myRs.ValNum("pms")
                ' A NULL icon becomes an empty array, which base64-encodes to an empty string.
                If TypeOf (myRs.Value("ico")) Is DBNull Then
                    bImage = New Byte() {}
                Else
                    bImage = CType(myRs.Value("ico"), Byte())
                End If
                b64Image = Convert.ToBase64String(bImage)

                x.AddNew()
                x.ValNum("statId") = statId
                x.ValNum("clr") = clr
                x.ValStr("txt") = txt
                x.ValNum("val") = val
                x.ValStr("ico") = b64Image
                x.ValNum("pms") = pms
            End While

            myRs.Close()
        End If

        x.AddTable("CmtStatusGrpRel")
        x.AddField("statId")
        x.AddField("grpId")
        x.AddField("pms") ' max. possible pms
        x.AddField("orgpms") ' assigned pms


        tmpCmdList = "select p.statId, p.grpId, p.pms from inDocCmtStatPms p, " + MemDb + "tmpAllStatPmsTab_" + sId.ToString() + " s where p.statId = s.statId"

        myRs = Glob.GetRecordSet(DB, tmpCmdList)

        If myRs.LastQuerySuccessful Then
            While myRs.ReadNext()
                statId = myRs.ValNum("statId")
                grpId = myRs.ValNum("grpId")
                pms = myRs.ValNum("pms")

                x.AddNew()
                x.ValNum("statId") = statId
                x.ValNum("grpId") = grpId
                If isSuperAdm = 0 Then
                    x.ValNum("pms") = pms
                    x.ValNum("orgpms") = pms
                Else
                    x.ValNum("pms") = CmtStatPms.max
                    x.ValNum("orgpms") = pms
                End If
            End While

            myRs.Close()
        End If

        ' withTopNode decides whether both tables are wrapped in the manager's top element.
        Return x.GetSource(withTopNode)
    End Function

    ''' <summary>
    ''' Recreates the per-Sid table of statuses the caller may use, with their pms. Super admins get
    ''' every status of treeId at write. Others get, per status of the tree, the highest pms over
    ''' their groups, with 0 excluded. stat optionally narrows either branch to a comma list of ids.
    ''' The memo status is then appended at write, because InitTables places it in tree 0 and the
    ''' tree filter picks it up only for tree 0.
    ''' </summary>
    Private Sub CreateAllStatPmsTab(ByVal usrId As Long, ByVal sId As Long, ByVal treeId As Long, ByVal isSuperAdm As Long, ByVal stat As String)
        Dim tmpCmdList As String = ""
        Dim errCode As Long = 0
        Dim allStatPtmsTabNme As String

        allStatPtmsTabNme = MemDb + "tmpAllStatPmsTab_" + sId.ToString()

        Glob.ExecuteSQL(DB, "drop table " + allStatPtmsTabNme)

        tmpCmdList = ""
        If isSuperAdm <> 0 Then
            ' The write level is emitted as a literal column value, e.g. "3 pms".
            tmpCmdList += "create table " + allStatPtmsTabNme + " as select distinct p.statId statid, " + Convert.ToInt32(CmtStatPms.write).ToString() + " pms from InDocCmtStat p "
            tmpCmdList += " where p.treeId = " + treeId.ToString()
        Else
            tmpCmdList += "create table " + allStatPtmsTabNme + " as select p.statId statid, max(p.pms) pms from InDocCmtStat cs, InDocCmtStatPms p "
            tmpCmdList += "where cs.statId = p.statId and cs.treeId = " + treeId.ToString() + " and p.grpId in (select usrgrpid from InUsrGrpRel where usrId = " + usrId.ToString() + ") and p.pms > 0"
        End If

        If stat.Trim().Length > 0 Then
            tmpCmdList += " and p.statid in (" + ToIdList(stat) + ")"
        End If
        ' Appended after the optional filter so it applies to both branches; in the super-admin
        ' branch it only restates distinct.
        tmpCmdList += " group by p.statid"

        errCode = Glob.ExecuteSQL(DB, tmpCmdList)

        ' add memo status if it's within the list or if the list is empty
        If stat.Trim().Length = 0 Or stat.IndexOf(MEMO_STATUS_ID.ToString()) > -1 Then
            tmpCmdList = ""
            tmpCmdList += "insert into " + allStatPtmsTabNme + " (statId, pms) values(" + MEMO_STATUS_ID.ToString() + ", " + Convert.ToInt32(CmtStatPms.write).ToString() + ")"
            errCode = Glob.ExecuteSQL(DB, tmpCmdList)
        End If

    End Sub

    ' executes document comment search
    ' the parameter must conform to the following structure:
    ' <doccmtsearch [sipversion = ]1>
    ' <dte cnd = 'datecond' [op = and|or]/>
    ' <txt cnd = 'textcond' [op = and|or]/>
    ' <usr cnd = 'usercond' [op = and|or]/>
    ' <stat cnd = 'statuscond'/>
    ' </doccmtsearch>
    Private Function ExecuteDocCmtSearchXml(ByVal srchCond As String, _
                                            ByVal usrId As Long, _
                                            ByVal treeId As Long, _
                                            ByVal isSuperAdm As Long) As String
        ' The four conditions are read from attributes named dte, txt, stat and usr on the first
        ' child of the document's first node, and a missing attribute becomes an empty condition.
        ' Any exception while loading or searching is reported and turns the result into an empty
        ' string.
        Dim dteCnd As String = ""
        Dim txtCnd As String = ""
        Dim statCnd As String = ""
        Dim usrCnd As String = ""
        Dim result As String
        Dim oDoc = New System.Xml.XmlDocument()

        ' With XmlResolver set to Nothing, LoadXml does not resolve external entities or DTDs.
        oDoc.XmlResolver = Nothing

        Try
            ' load xml doc
            oDoc.LoadXml(srchCond)

            ' get date condition
            dteCnd = GetAttrVal(oDoc.FirstChild.FirstChild, "dte")

            ' get text condition
            txtCnd = GetAttrVal(oDoc.FirstChild.FirstChild, "txt")

            ' get status condition
            statCnd = GetAttrVal(oDoc.FirstChild.FirstChild, "stat")

            ' get user condition
            usrCnd = GetAttrVal(oDoc.FirstChild.FirstChild, "usr")

            ' execute search
            result = MemIdListToXml(ExecuteDocCmtSearch(dteCnd, txtCnd, statCnd, usrCnd, usrId, treeId, isSuperAdm))
        Catch ex As Exception
            IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
            ' return with error
            result = ""
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Returns "" for a missing attribute. Any exception, such as one from a Nothing node, is
    ''' reported and also gives "".
    ''' </summary>
    Private Function GetAttrVal(ByVal nde As System.Xml.XmlNode, _
                                ByVal nme As String) As String
        Try
            If nde.Attributes(nme) Is Nothing Then
                Return ""
            End If

            Return nde.Attributes(nme).Value
        Catch ex As Exception
            IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' The SQL is built first because CreateSQL also recreates the per-Sid status and user tables
    ''' the query joins. Only then, and only with a text condition, is the im_doccmt table
    ''' refreshed, after which the memids are read through GetIdListFromDb.
    ''' </summary>
    Private Function ExecuteDocCmtSearch(ByVal dteCnd As String, _
                                         ByVal txtCnd As String, _
                                         ByVal statCnd As String, _
                                         ByVal usrCnd As String, _
                                         ByVal usrId As Long, _
                                         ByVal treeId As Long, _
                                         ByVal isSuperAdm As Long) As Long()
        Dim sql As String


        sql = CreateSQL(dteCnd, txtCnd, statCnd, usrCnd, usrId, treeId, isSuperAdm)

        ' rebuild index
        If txtCnd.Length > 0 Then
            RebuildTabIMIndex(DB, treeId, 2)
        End If

        Return GetIdListFromDb(sql, "memid")

    End Function

    ''' <summary>
    ''' Returns a select of memid values. The main part takes non-memo comments whose status is in
    ''' the (optionally stat-filtered) permitted-status table and whose last modifier is in the
    ''' (optionally user-filtered) user table, with date and text conditions joined in by and. If
    ''' statCnd mentions the memo id, a second part adds memo comments last modified by the caller
    ''' under the same date and text conditions, combined by union. For example, statCnd "12" with a
    ''' date condition yields one select with four conditions.
    ''' </summary>
    Private Function CreateSQL(ByVal dteCnd As String, _
                               ByVal txtCnd As String, _
                               ByVal statCnd As String, _
                               ByVal usrCnd As String, _
                               ByVal usrId As Long, _
                               ByVal treeId As Long, _
                               ByVal isSuperAdm As Long) As String
        Dim sql As String = ""
        Dim sql2 As String = ""
        Dim retVal As String = ""
        Dim isFirst As Boolean = True
        Dim s As String
        Dim ss As List(Of String) = New List(Of String)

        sql = ""
        sql = "select c.memid from indoccmt c, " + MemDb + "tmpallstatpmstab_" + Sid.ToString() + " s, " + MemDb + "tmpalluseringrptab_" + Sid.ToString() + " u where "
        isFirst = True

        ' create all allowed status-pmb for current user
        CreateAllStatPmsTab(usrId, Sid, treeId, isSuperAdm, statCnd)
        ' create all allowed user for current user
        CreateAllUserInGrpTab(usrId, Sid, treeId, isSuperAdm, usrCnd)

        If dteCnd.Length > 0 Then
            ss.Add(CreateDateSQL(dteCnd))
        End If

        If txtCnd.Length > 0 Then
            If DB.DatabaseType = IxsaLix.Data.Database.SipConnection.ConnectionType.Oracle Then
                ' Oracle uses contains() on the comment column, while other databases go through
                ' the fts3 table, matching memids. Single quotes are doubled so the condition
                ' stays one SQL string literal.
                ss.Add("contains(c.cmt, '" + CorrectSearchString(txtCnd).Replace("'", "''") + "', 0) > 0")
            Else
                ss.Add("c.memid in (select memid from im_doccmt where cmt MATCH '" + CorrectSearchString(txtCnd).Replace("'", "''") + "')")
            End If
        End If

        ss.Add("c.statid = s.statid")
        ss.Add("c.lmodusr = u.usrid")
        ss.Add("s.statid <> " + MEMO_STATUS_ID.ToString())

        For Each s In ss

            If isFirst = False Then
                sql += " and "
            End If
            sql += s
            isFirst = False
        Next

        ' A substring test on the raw condition, the same rule CreateAllStatPmsTab uses to add the
        ' memo row.
        If statCnd.IndexOf(MEMO_STATUS_ID.ToString()) > -1 Then
            ss.Clear()
            isFirst = True
            sql2 = "select c.memid from indoccmt c where "
            If dteCnd.Length > 0 Then
                ss.Add(CreateDateSQL(dteCnd))
            End If
            If txtCnd.Length > 0 Then
                If DB.DatabaseType = IxsaLix.Data.Database.SipConnection.ConnectionType.Oracle Then
                    ss.Add("contains(c.cmt, '" + CorrectSearchString(txtCnd).Replace("'", "''") + "', 0) > 0")
                Else
                    ss.Add("c.memid in (select memid from im_doccmt where cmt MATCH '" + CorrectSearchString(txtCnd).Replace("'", "''") + "')")
                End If
            End If
            ss.Add("c.statid = " + MEMO_STATUS_ID.ToString() + " and c.lmodusr = " + usrId.ToString())

            For Each s In ss
                If isFirst = False Then
                    sql2 += " and "
                End If
                sql2 += s
                isFirst = False
            Next
        End If

        If sql2.Length > 0 Then
            ' The outer select with distinct collapses memids found by both parts.
            retVal = "select distinct memid from (" + sql + " union " + sql2 + ")"
        Else
            retVal += sql
        End If

        Return retVal
    End Function

    ' Sql's special characters and's  etc have to be in capital letters
    ' hence, the case is corrected here
    Public Shared Function CorrectSearchString(ByVal str As String) As String
        ' Only lowercase words surrounded by single spaces change. "a and b or not c" becomes "a
        ' AND b OR NOT c", while a trailing "and" with no space after it stays as it is.
        Dim retStr As String

        retStr = str
        retStr = retStr.Replace(" and ", " AND ")
        retStr = retStr.Replace(" or ", " OR ")
        retStr = retStr.Replace(" not ", " NOT ")

        Return retStr
    End Function

    ''' <summary>
    ''' Turns the parsed condition into a crdte range with whole-day bounds. Type 1 (single day N)
    ''' gives N &lt;= crdte &lt; N+1. Type 2 ("&lt;N") gives crdte &lt; N+1, so day N is included.
    ''' Type 3 ("&gt;N") gives crdte &gt;= N, also including day N. Type 4 gives d1 &lt;= crdte &lt;
    ''' d2+1. Values are OLE Automation day numbers, so adding 1 moves to the next midnight.
    ''' </summary>
    Private Function CreateDateSQL(ByVal dteCnd As String) As String
        Dim dte1 As String = ""
        Dim dte2 As String = ""
        Dim sql As String = ""
        Dim dCnd1Type As Integer
        Dim dCnd1 As Date
        Dim dCnd2 As Date

        ParseDateCond(dteCnd, dCnd1Type, dCnd1, dCnd2)

        If dCnd1Type = 1 Then
            dte1 = DateToSql(dCnd1)
            dCnd1 = Date.FromOADate(dCnd1.ToOADate() + 1)
            dte2 = DateToSql(dCnd1)
            sql = "c.crdte >= " & dte1 & " and c.crdte < " & dte2
        ElseIf dCnd1Type = 2 Then
            dCnd1 = Date.FromOADate(dCnd1.ToOADate() + 1)
            dte1 = DateToSql(dCnd1)
            sql = "c.crdte < " & dte1
        ElseIf dCnd1Type = 3 Then
            dte1 = DateToSql(dCnd1)
            sql = "c.crdte >= " & dte1
        ElseIf dCnd1Type = 4 Then
            dCnd2 = Date.FromOADate(dCnd2.ToOADate() + 1)
            dte1 = DateToSql(dCnd1)
            dte2 = DateToSql(dCnd2)
            sql = "c.crdte >= " & dte1 & " and c.crdte < " & dte2
        End If

        Return sql
    End Function

    ''' <summary>
    ''' Reads the condition as OLE Automation day numbers. A leading "&lt;" or "&gt;" selects type 2
    ''' or 3. Otherwise a text longer than five characters is a range: the first day is the first
    ''' five characters and the second starts after one separator character. Anything else is a
    ''' single day. For example, "45010-45000" gives type 4 with d1 45010 and d2 45000, which are
    ''' swapped so that d1 &lt;= d2.
    ''' </summary>
    Private Sub ParseDateCond(ByVal dteCnd As String, ByRef type As Integer, ByRef d1 As Date, ByRef d2 As Date)
        Dim ch As String

        ch = dteCnd.Substring(0, 1)

        Dim str1 = ""
        Dim str2 = ""

        If ch = "<" Then
            type = 2
            str1 = dteCnd.Substring(1)
        ElseIf ch = ">" Then
            type = 3
            str1 = dteCnd.Substring(1)
        ElseIf dteCnd.Length > 5 Then
            type = 4
            ' The range form expects a five-character first day. A shorter text such as "7-9" is
            ' taken as a single day, and Convert.ToInt32 then throws; ExecuteDocCmtSearchXml
            ' catches that and returns "".
            str1 = dteCnd.Substring(0, 5)
            str2 = dteCnd.Substring(6)
        Else
            type = 1
            str1 = dteCnd
        End If

        d1 = Date.FromOADate(Convert.ToInt32(str1))

        If type = 4 Then
            d2 = Date.FromOADate(Convert.ToInt32(str2))

            If d1.ToOADate > d2.ToOADate Then
                Dim tmp = d1.ToOADate
                d1 = Date.FromOADate(d2.ToOADate)
                d2 = Date.FromOADate(tmp)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Drops the per-Sid user table built by CreateAllUserInGrpTab. The capitals in the name differ
    ''' from the creation text, which works because unquoted table names are matched without regard
    ''' to case.
    ''' </summary>
    Private Sub DeleteAllUserInGrpTab(ByVal sId As Long)

        Glob.ExecuteSQL(DB, "drop table " + MemDb + "tmpAllUserInGrpTab_" + sId.ToString())

    End Sub

    ''' <summary>
    ''' Drops the keyed doc id table; its "X" staging companion is already dropped inside
    ''' CreateTempDocIdTable.
    ''' </summary>
    Private Sub DeleteTempDocIdTable(ByVal sId As Long)

        Glob.ExecuteSQL(DB, "drop table " + MemDb + "tmpDocIdTab_" + sId.ToString())

    End Sub

    ''' <summary>
    ''' Creates the comment, status-permission and status tables. The memo status (tree 0, txt
    ''' 'Memo', val -1000, no clr or icon) is inserted only when creating INDOCCMTSTAT succeeds, so
    ''' a rerun against an existing table adds no second row.
    ''' </summary>
    Public Overrides Sub InitTables()
        Glob.ExecuteSQL(DB, "create table INDOCCMT          (CMTID NUMBER,DOCID NUMBER,TREEID NUMBER,STATID NUMBER,CMT CLOB,CRDTE DATE,CRUSR NUMBER,LMOD DATE,LMODUSR NUMBER,MEMID NUMBER, primary key(cmtid))")
        Glob.ExecuteSQL(DB, "create table INDOCCMTSTATPMS   (GRPID NUMBER,STATID NUMBER,PMS NUMBER, primary key(grpid, statid))")
        If Glob.ExecuteSQL(DB, "create table INDOCCMTSTAT (TREEID NUMBER,STATID NUMBER,TXT TEXT,CLR NUMBER,VAL NUMBER,ICO BLOB, primary key(statid))") Then
            Glob.ExecuteSQL(DB, "insert into INDOCCMTSTAT (treeid, statid, txt, val) values(0, " + MEMO_STATUS_ID.ToString() + ", 'Memo', -1000)")
        End If
    End Sub

End Class
