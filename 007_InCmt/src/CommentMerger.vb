' Reconciles the comments stored locally in netCmt with the server's versions. Merge connects to
' the local database and gets a server reply, either by sending the request from
' CommentServerFunctions.CreateServerRequset or by taking XML the caller passes in. It then clears
' every toMerge flag, walks the reply's svrCmt rows through a comparison dialog, and lists the
' reply's lockCmt rows in one message. Members the user skips, and members locked by others, get
' toMerge = 1 again so a later merge picks them up. All methods share the db connector field,
' which Merge must connect before the others run.
Imports IxsaLix.Data.Database
Imports LngSelect
Imports System.Windows.Forms
Imports IxsaLix.Diagnostics

Public Class CommentMerger

    ''' <summary>
    ''' Shared by every private method; they assume Merge has already connected it.
    ''' </summary>
    Private db As New IxsaLix.Data.Database.Connector()

    Public Sub Merge(ByVal usrId As Long, ByVal dbPath As String, inSvrXmlData As String)
        Dim success As Boolean, rsStr As String = ""
        ' If the connection fails the method returns silently, with no request sent and no flags
        ' touched.
        If db.Connect(dbPath) Then
            ' An empty argument means the reply must be fetched from the server. Otherwise the
            ' caller already holds a reply, no request is built, and the flagged rows are not
            ' read.
            If String.IsNullOrEmpty(inSvrXmlData) Then
                success = SipServerComm.SimpleInterface.ExecuteProcess(SipServerComm.ServerObject.Type.comments, CommentServerFunctions.CreateServerRequset(usrId,db), rsStr)
            Else
                success = True
                rsStr = inSvrXmlData
            End If
            If success Then
                ' The flags must be cleared before the two steps below, because those steps set
                ' toMerge = 1 only for members that stay unresolved. Clearing afterwards would
                ' wipe those flags.
                db.Execute("update netCmt set toMerge = 0")
                CompareComment(rsStr, usrId)
                ShowLockPatent(rsStr)
            End If
        End If
    End Sub
    Private Sub CompareComment(ByVal xmlStr As String, ByVal usrId As Long)
        Dim xmlManager As New IxsaLix.Data.XML.Manager(xmlStr)
        ' Passed ByRef to ShowCompareWindow, which sets it when the user chooses break. Rows after
        ' that point are not shown and keep toMerge = 0.
        Dim doStop As Boolean = False
        Dim memid As Long, lMod As DateTime, svrCmt As String, usrName As String
        ' An invalid reply or a missing svrCmt table leaves the loop unrun.
        If xmlManager.IsValid Then
            If xmlManager.SetTable("svrCmt") Then
                Do While Not xmlManager.EOF
                    memid = xmlManager.ValNum("memId")
                    lMod = xmlManager.ValDate("lMod")
                    usrName = xmlManager.ValStr("usrNme")
                    svrCmt = xmlManager.ValStr("cmt")
                    ShowCompareWindow(memid, svrCmt, lMod, usrName, usrId, doStop)
                    If doStop Then Exit Do
                    xmlManager.MoveNext()
                Loop
            End If
        End If
    End Sub
    Private Sub ShowLockPatent(ByVal rsStr As String)
        Dim locks As New IxsaLix.Data.XML.Manager()
        Dim docRecordSet As RecordSet = Nothing
        ' Starts with a localised heading and a blank line; each lock appends one line to it.
        Dim strMsg As String = String.Concat(LocalisationDb.GetLng(1681), ControlChars.CrLf, ControlChars.CrLf), hasLocks As Boolean
        Dim em As String, memId As Long, usrNme As String

        locks.Source = rsStr
        locks.SetTable("lockCmt")
        Do While Not locks.EOF
            hasLocks = True
            memId = locks.ValNum("memid")
            usrNme = locks.ValStr("lockusrnme")
            em = locks.ValStr("email")
            ' A member locked by another user is flagged so the next merge sends it again.
            db.Execute("update netCmt set toMerge = 1 where memId = " & memId)
            docRecordSet = db.GetRecordSet("select d.CC, d.DocNo, d.KD from DocRel d where memid = " & memId)
            ' Each line quotes the country code, document number and kind code, then adds
            ' localised text and the lock holder's name with the email in brackets.
            strMsg = String.Concat(strMsg, """", docRecordSet.ValStr("CC"), " ", docRecordSet.ValStr("DocNo"), " ", docRecordSet.ValStr("KD"), """ ", _
                                    LocalisationDb.GetLng(1682), " ", usrNme, "(", em, ")", ControlChars.CrLf)
            docRecordSet.Close()
            locks.MoveNext()
        Loop
        strMsg &= ControlChars.CrLf & LocalisationDb.GetLng(1683)
        ' The message is shown only if at least one lockCmt row was read; otherwise the built text
        ' is discarded.
        If hasLocks Then InCmtGlob.Message.ShowOk(strMsg, LocalisationDb.GetLng(1628), InCmtGlob.Message.Images.SipStar)
    End Sub
    Private Sub ShowCompareWindow(ByVal memid As Long, ByVal svrCmt As String, ByVal lMod As Date, ByVal usrNme As String, ByVal usrId As Long, ByRef doStop As Boolean)
        Dim cmtCmp As frmCommentCompare, cmpTyp As New DocumentCompareType, selStr As String
        Dim recSet As RecordSet = Nothing
            ' Joins DocRel, Title, fRel and NetCmt to collect the member's family, document, title
            ' and local comment; only the first matching row is read.
            selStr = "select d.docId, d.cc, d.docno, t.title, f.famId, c.netcmt from DocRel d, Title t, fRel f, NetCmt c "
            selStr &= " where f.memId = d.memId And d.docId = t.docId And c.famid = f.famId and d.memId = " & memid.ToString
            recSet = db.GetRecordSet(selStr)
            recSet.ReadNext()

            cmpTyp.famId = recSet.ValNum("famId")
            cmpTyp.docId = recSet.ValNum("docId")
            cmpTyp.lclCmt = recSet.ValStr("netCmt")
            cmpTyp.title = recSet.ValStr("title")
            cmpTyp.cc = recSet.ValStr("cc")
            cmpTyp.docNo = recSet.ValStr("docNo")
            cmpTyp.usrName = usrNme
            cmpTyp.lMod = lMod
            cmpTyp.usrId = usrId
            cmpTyp.memId = memid
            cmpTyp.svrCmt = svrCmt
            recSet.Close()
            ' An exact, case-sensitive comparison. Identical texts open no dialog and leave
            ' toMerge cleared.
            If Not cmpTyp.lclCmt.Equals(cmpTyp.svrCmt) Then
                cmtCmp = New frmCommentCompare(cmpTyp)
                cmtCmp.ShowDialog()
                Select Case cmtCmp.ret
                    Case frmCommentCompare.ReturnType.ok
                        ' Stores the dialog's svrCmt, which may hold the user's edited text, and
                        ' sends it to the server with the server's original lMod.
                        CmtToDb(memid, cmtCmp.svrCmt)
                        CommentServerFunctions.SndChngdNetCmt(memid, cmtCmp.svrCmt, lMod, usrId)
                    Case frmCommentCompare.ReturnType.break
                        doStop = True
                    ' Any other result, such as closing the dialog, re-flags the member for a
                    ' later merge.
                    Case Else
                        db.Execute("update netCmt set toMerge = 1 where memId = " & memid)
                End Select
            End If
    End Sub
    ''' <summary>
    ''' Overwrites the first netCmt row of the member and stamps svrCmtLMod with the local current
    ''' time, not the server's lMod.
    ''' </summary>
    Private Sub CmtToDb(ByVal memId As Long, ByVal newCmt As String)
        Dim recSet As RecordSet = Nothing
        recSet = db.GetRecordSet("select * from netCmt where memid = " & memId)
        recSet.ReadNext()
        recSet.ValStr("netCmt") = newCmt
        recSet.ValDate("svrCmtLMod") = DateTime.Now
        recSet.Update()
        recSet.Close()
    End Sub
End Class
