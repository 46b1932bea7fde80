Imports IxsaLix.Data.Database
Imports IxsaLix.Data.XML
Imports IxsaLix.Types

Imports System.Xml

Imports SipServerComm

Public Class InCmt
	Inherits ServerObject

	''' <summary>
	''' Returns -47 when the XML cannot be loaded, -3000 when there is no "info" table and -3001
	''' when the user's tree id is zero or negative. Otherwise it returns retVal, which only the
	''' DownloadCmt branch assigns, so every other branch returns 0 and passes its result back
	''' through outStr.
	''' </summary>
	Public Overrides Function Process(ByVal inXML As String, ByRef outStr As String) As Integer
		Dim xMan As New Manager(inXML)
		Dim getNewCmt, getHstr, isSrch, isCmtLst As Boolean
		Dim retVal, usrId, famId, memId, treeId, isSuperAdm As Int64

		isCmtLst = False
		isSuperAdm = 0

		If Not xMan.IsValid Then
			outStr = "xml parameter load failed"
			Return -47
		End If

		If xMan.SetTable("info") Then
			usrId = xMan.ValNum("usrid")
			getNewCmt = xMan.ValBool("getnewcmt")
			getHstr = xMan.ValBool("gethstr")
			isSrch = xMan.ValBool("issrch")
			isCmtLst = xMan.ValBool("isgetcmtlst")
			famId = xMan.ValNum("famId")
			memId = xMan.ValNum("memId")
			' A tree id of zero or less means the user has no tree to work in. The database is
			' closed before each early return from here on.
			treeId = GetTreeId(usrId, isSuperAdm)
			If treeId <= 0 Then
				outStr = "no network permission"
				CloseDatabase()
				Return -3001
			End If
		Else
			CloseDatabase()
			Return -3000
		End If

		' The flags are checked in a fixed order (getnewcmt, gethstr, issrch, isgetcmtlst), so
		' when several are set only the first true one takes effect. DownloadCmt runs when none of
		' them is set.
		If getNewCmt = True Then
		ElseIf getHstr = True Then
			outStr = GetCommentHistory(DB, Sid, famId, memId, treeId)
		ElseIf isSrch = True Then
			outStr = ExectueNetCmtSearchXML(xMan.ValStr("cond"), usrId)
		ElseIf isCmtLst = True Then
			outStr = GetCmtList(xMan)
		Else
			retVal = DownloadCmt(treeId, xMan, outStr)
		End If

		CloseDatabase()

		Return retVal

	End Function

	''' <summary>
	''' Reads the requested docIds from the "DocLst" table and resolves each to its member and
	''' family through PatentInfo. It stores those rows in a per-session table, then joins comments
	''' on family id. Each document therefore receives the comment of its whole family within the
	''' user's tree.
	''' </summary>
	Private Function GetCmtList(ByVal x As Manager) As String

		Dim idLst As New List(Of Int64)
		' The table name ends with Sid, so each session works in its own table.
		Dim tmpDocLst As String = MemDb + "tmpDocLst" + Sid.ToString
		Dim pats As PatentList
		Dim xOut As Manager
		Dim rs As IxsaLix.Data.Database.RecordSet
		Dim s As String

		Dim isSuperAdm As Int64 = 0
		Dim treeId As Int64 = GetTreeId(x.ValNum("usrid"), isSuperAdm)

		If x.SetTable("DocLst") Then
			While Not x.EOF
				idLst.Add(x.ValNum("docId"))
				x.MoveNext()
			End While
		End If

		' Dropping and recreating the table leaves it holding only this request's rows.
		DB.Execute("drop table " + tmpDocLst)
		DB.Execute("create table " + tmpDocLst + " (docId number, memId number, famId number)")
		rs = DB.GetRecordSet("select * from " + tmpDocLst)

		pats = PatentInfo.GetPatFromDoc(DB, idLst.ToArray, User)

		If rs.LastQuerySuccessful Then
			For Each p As SipPatentMember In pats
				' Only patents whose DocId was actually requested are written to the table.
				If idLst.Contains(p.DocId) Then
					rs.AddNew()
					rs.ValNum("docid") = p.DocId
					rs.ValNum("memid") = p.MemId
					rs.ValNum("famid") = p.FamId
				End If
			Next
			' A single Update after the loop stores all the added rows. If the select failed,
			' nothing is written and the join below returns no rows.
			rs.Update()
			rs.Close()
		End If

		xOut = New Manager
		s = ""

		xOut.AddTable("Comment")
		xOut.AddField("docid")
		xOut.AddField("memid")
		xOut.AddField("famid")
		xOut.AddField("cmt")
		xOut.AddField("usrid")
		xOut.AddField("usrnme")
		xOut.AddField("email")
		xOut.AddField("lmod")

		' docId and memId come from the session table, while the comment text and modifier come
		' from inCmt and usr. Two requested documents in the same family therefore yield two
		' output rows with the same cmt.
		s += "SELECT d.docId, d.memId, c.famId, c.cmt, c.lmod, u.usrid, u.usrnme, u.email FROM inCmt c, usr u, " + tmpDocLst + " d "
		s += "where u.usrid = c.lmodusr and c.famId = d.famId and c.treeid = " + treeId.ToString

		rs = DB.GetRecordSet(s)

		If rs.LastQuerySuccessful Then
			While rs.ReadNext
				xOut.AddNew()
				xOut.ValNum("docid") = rs.ValNum("docid")
				xOut.ValNum("memId") = rs.ValNum("memId")
				xOut.ValNum("famId") = rs.ValNum("famId")
				xOut.ValStr("cmt") = rs.ValStr("cmt")
				xOut.ValNum("usrid") = rs.ValNum("usrid")
				xOut.ValStr("usrnme") = rs.ValStr("usrnme")
				xOut.ValStr("email") = rs.ValStr("email")
				xOut.ValDate("lmod") = rs.ValDate("lmod")
			End While
			rs.Close()
		End If

		Return xOut.Source
	End Function


	''' <summary>
	''' Builds the history XML by hand rather than through Manager. If the query fails, the result
	''' is an empty commenthistory element.
	''' </summary>
	Public Shared Function GetCommentHistory(ByVal inDb As Connector, ByVal inSid As Int64, ByVal famId As Int64, ByVal memId As Int64, ByVal treeId As Int64) As Object
		Dim sql As String = ""
		Dim usrId, lmodUsrId As Int64
		Dim crusr, cmt, lmodusrNme As String
		Dim crtme, lmod As DateTime
		Dim rs As IxsaLix.Data.Database.RecordSet = Nothing
		Dim xOut As New System.Text.StringBuilder()
		xOut.Append("<search sipversion='1'>")
		xOut.Append("<commenthistory tabversion = '1'>")

		sql += "select c.cmt, c.famid, c.crtme, c.crusr, u1.usrnme crusrnme, c.lmod, c.lmodusr, u2.usrnme lmodusrnme from "
		' A positive famId filters the history directly. Otherwise the frel join selects the
		' histories of every family that memId belongs to.
		If famId > 0 Then
			sql += "incmthstr c, usr u1, usr u2 where c.crusr = u1.usrid and c.lmodusr = u2.usrid and c.famid = " + famId.ToString + " and c.treeid = " + treeId.ToString
		Else
			sql += "incmthstr c, frel f, usr u1, usr u2 where c.crusr = u1.usrid and c.lmodusr = u2.usrid and c.famid = f.famid and f.memid = " + memId.ToString + " and c.treeid = " + treeId.ToString
		End If

		rs = GlobMain.Glob.GetRecordSet(inDb, sql)

		If rs.LastQuerySuccessful Then
			While rs.ReadNext
				cmt = rs.ValStr("cmt")
				crtme = rs.ValDate("crtme")
				lmod = rs.ValDate("lmod")
				usrId = rs.ValNum("crusr")
				lmodUsrId = rs.ValNum("lmodusr")
				' The famId parameter is overwritten with each row's value. In the memId branch,
				' rows can belong to different families.
				famId = rs.ValNum("famid")
				crusr = rs.ValStr("crusrnme")
				lmodusrNme = rs.ValStr("lmodusrnme")

				' The comment and user names are escaped before insertion, because they are
				' concatenated into raw XML text.
				cmt = Glob.XmlText(cmt)

				xOut.Append("<row>")
				xOut.Append("<famid>" + famId.ToString + "</famid>")
				xOut.Append("<cmt>" + cmt + "</cmt>")
				xOut.Append("<crtme>" + crtme.ToString("yyyyMMddHHmmss") + "</crtme>")
				xOut.Append("<crusr>" + usrId.ToString + "</crusr>")
				xOut.Append("<crusrnme>" + Glob.XmlText(crusr) + "</crusrnme>")
				xOut.Append("<lmod>" + lmod.ToString("yyyyMMddHHmmss") + "</lmod>")
				xOut.Append("<lmodusr>" + lmodUsrId.ToString + "</lmodusr>")
				xOut.Append("<lmodusrnme>" + Glob.XmlText(lmodusrNme) + "</lmodusrnme>")
				xOut.Append("</row>")
			End While
			rs.Close()
		End If

		xOut.Append("</commenthistory>")
		xOut.Append("</search>")

		Return xOut.ToString

	End Function

	''' <summary>
	''' Builds the family table from the member ids in "memlst", joins it against incmt for the
	''' tree, and converts the rows into a "cmtlst" table. Returns -8005 if the query fails.
	''' </summary>
	Private Function DownloadCmt(ByVal treeId As Int64, ByVal xml As Manager, ByRef outStr As String) As Object
		Dim retVal As Int64
		Dim rs As IxsaLix.Data.Database.RecordSet
		Dim xmlOut As New Manager
		Dim sql As String = ""

		retVal = 0

		' For tree id 20, no lookup is done; the call succeeds with empty output.
		If treeId = 20 Then
			retVal = 0
			outStr = ""
			Return 0
		End If

		CreateFamTable(DB, Sid, User, GetIdList(xml))

		' This table name must match the one CreateFamTable builds for the same Sid.
		sql = "select t.memid, c.cmt, c.lmod, c.lmodusr from incmt c, " + MemDb + "tmpFamIdTab_" + Sid.ToString + " t where c.famid=t.famid and c.treeid = " + treeId.ToString

		rs = GlobMain.Glob.GetRecordSet(DB, sql)
		If Not rs.LastQuerySuccessful Then
			CloseDatabase()
			Return -8005
		End If

		CreateXmlTable(rs, xmlOut, "cmtlst")

		If retVal >= 0 Then
			retVal = 0
			outStr = xmlOut.Source
		Else
			outStr = ""
		End If

		rs.Close()

		Return retVal

	End Function

	''' <summary>
	''' Returns an empty array when the request has no "memlst" table.
	''' </summary>
	Private Function GetIdList(ByVal x As Manager) As Int64()
		Dim retLst As New List(Of Int64)
		If x.SetTable("memlst") Then
			While Not x.EOF
				retLst.Add(x.ValNum("memid"))
				x.MoveNext()
			End While
		End If
		Return retLst.ToArray
	End Function

	''' <summary>
	''' Recreates the session's family table and stores one row per family, keeping the first member
	''' seen. For example, members 5 and 6 in family 9 produce only the row (9, 5). Returns the
	''' table name so callers can query it.
	''' </summary>
	Public Shared Function CreateFamTable(ByVal inDb As Connector, ByVal sId As Int64, ByVal usr As User, ByVal ids() As Int64) As String
		Dim q As String
		Dim tab As String = GetMemDb() + "tmpFamIdTab_" + sId.ToString
		Dim sql As String = ""
		Dim rs As IxsaLix.Data.Database.RecordSet
		Dim addedList As New List(Of Int64)
		Dim pats As PatentList

		pats = PatentInfo.GetPatFromMem(inDb, ids, usr)

		GlobMain.Glob.ExecuteSQL(inDb, "drop table " + tab)
		GlobMain.Glob.ExecuteSQL(inDb, "create table " + tab + " (famid number, memId number)")

		q = "select famid, memid from " + tab

		rs = GlobMain.Glob.GetRecordSet(inDb, q)
		If rs.LastQuerySuccessful Then
			For Each pat As SipPatentMember In pats
				If Not addedList.Contains(pat.FamId) Then
					rs.AddNew()
					rs.ValNum("famid") = pat.FamId
					rs.ValNum("memid") = pat.MemId
					addedList.Add(pat.FamId)
				End If
			Next
			rs.Update()
		End If
		rs.Close()
		addedList.Clear()

		Return tab
	End Function

	''' <summary>
	''' Returns an empty string when the attribute is missing or when any exception occurs,
	''' reporting the exception in the latter case.
	''' </summary>
	Private Function GetAttrVal(ByVal nde As XmlNode, ByVal nme As String) As String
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
	''' Expects srchCond to be XML whose first child's first child carries the search text in "txt",
	''' for example "&lt;a&gt;&lt;b txt='x'/&gt;&lt;/a&gt;" gives "x". Any parse or search error is
	''' reported and results in an empty string.
	''' </summary>
	Private Function ExectueNetCmtSearchXML(ByVal srchCond As String, ByVal usrId As Int64) As Object
		Dim xDoc As New XmlDocument
		Dim srchTxt As String

		srchTxt = ""

		Try
			xDoc.LoadXml(srchCond)
			srchTxt = GetAttrVal(xDoc.FirstChild.FirstChild, "txt")
			Return MemIdListToXml(ExectueNetCmtSearch(srchTxt, usrId))
		Catch ex As Exception
			IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
			Return ""
		End Try

	End Function

	Private Function ExectueNetCmtSearch(ByVal txtCnd As String, ByVal usrId As Int64) As Int64()
		Dim cond As String
		Dim pats As PatentList
		Dim setSearch As New List(Of Int64)
		Dim isSuperAdm As Int64

		cond = ""
		isSuperAdm = 0

		Dim treeId As Int64 = GetTreeId(usrId, isSuperAdm)
		' The full-text index for this tree is rebuilt before querying, so the MATCH sees the
		' current comments.
		InDocComment.RebuildTabIMIndex(DB, treeId, InDocComment.InDocCommentType.NetCmt)

		cond = "select famid from im_famcmt where cmt MATCH '" + InDocComment.CorrectSearchString(txtCnd) + "'"

		' Matching family ids are expanded to all their members. The result is not deduplicated,
		' so a family with three members contributes three ids.
		pats = PatentInfo.GetPatFromFam(DB, GetIdListFromDb(cond, "famid"), User)
		For Each p As SipPatentMember In pats
			setSearch.Add(p.MemId)
		Next

		Return setSearch.ToArray
	End Function

	''' <summary>
	''' InCmt's key (treeid, famid) allows one current comment per family per tree. InCmtHstr adds
	''' lmod to its key, which allows one history row per modification time.
	''' </summary>
	Public Overrides Sub InitTables()
		Call DB.Execute("create table InCmt (treeId number, famId number, cmt clob, crtme date, crusr number, lmod date, lmodusr number, locktme date, lockusr number, primary key(treeid, famid))")
		Call DB.Execute("create table InCmtHstr (treeId number, famId number, cmt clob, crtme date, crusr number, lmod date, lmodusr number, locktme date, lockusr number, primary key(treeid, famid, lmod))")
	End Sub


End Class
