' Client calls for document comments and comment statuses. Each public method builds a small
' "info" XML request through the builders in the xml region, carrying a numeric action code and
' the user id. It sends the request through ServerObject.Type.InDocComment, or InCmt for history,
' using GetServerResponse or ExecuteProcess. Responses are parsed into User, DocumentComment,
' DocCmtStatus and FamilyComment objects, and the dictionary types below key them by id.
' DocCmtStatGrpPmsList replaces entries that share a status and group and raises SomethingChanged.
' DocCmtStatus handles that event by recomputing its Pms as the highest group permission for its
' own id.
Imports SipServerComm.SimpleInterface
Imports IxsaLix.Data
Imports IxsaLix.Data.XML
Imports IxsaLix.Types
Imports IxsaLix.Diagnostics
Imports IxsaLix.Imaging

Public Class ServerDocComment
    ''' <summary>
    ''' Sends action 10 and creates one User per "User" row. An invalid response or a missing table
    ''' yields an empty array, not Nothing.
    ''' </summary>
    Public Shared Function GetAllUsrInGroup(ByVal usrId As Long) As User()
        Dim xmlStr As String = ServerObject.Type.InDocComment.GetServerResponse(GetAllUsrInGrpXML(usrId))
        Dim lst As New List(Of User)

        Dim x As Manager = New Manager(xmlStr)
        If x.IsValid AndAlso x.SetTable("User") Then
            Do Until x.EOF
                Dim usr As New User(x.ValNum("usrId"), x.ValStr("usrNme"))
                usr.Email = x.ValStr("email")
                usr.SurName = x.ValStr("nme")
                usr.PreName = x.ValStr("preNme")
                lst.Add(usr)

                x.MoveNext()
            Loop
        End If

        Return lst.ToArray()
    End Function

    ''' <summary>
    ''' Sends action 9 for the given document and member, then hands the parsed response to
    ''' CreateCommentListFromXML.
    ''' </summary>
    Public Shared Function GetCommentList(ByVal docId As Long, ByVal memId As Long, ByVal usrId As Long) As DocCommentList
        Dim xmlStr As String = ServerObject.Type.InDocComment.GetServerResponse(GetCommentListXML(docId, memId, usrId))
        Return CreateCommentListFromXML(New Manager(xmlStr))
    End Function

    ''' <summary>
    ''' Builds a dictionary keyed by comment id from the "DocCommentList" table, giving each comment
    ''' a creator and a last-modifier User with name, first name and email. An invalid document
    ''' yields an empty list.
    ''' </summary>
    Public Shared Function CreateCommentListFromXML(ByVal x As Manager) As DocCommentList
        Dim lst As New DocCommentList()

        If x.IsValid AndAlso x.SetTable("DocCommentList") Then
            Do Until x.EOF
                Dim cm As DocumentComment = New DocumentComment(x.ValNum("cmtId"), x.ValNum("docId"), x.ValNum("famId"), x.ValNum("statId"), x.ValStr("cmtText"))
                Dim crUsr As User = New User(x.ValNum("crUsr"), x.ValStr("crUsrNme"))
                Dim modUsr As User = New User(x.ValNum("lModUsr"), x.ValStr("lModUsrNme"))


                modUsr.Email = x.ValStr("lModEmail")
                crUsr.Email = x.ValStr("crEmail")

                modUsr.PreName = x.ValStr("lModPreName")
                crUsr.PreName = x.ValStr("crPreName")

                modUsr.SurName = x.ValStr("lModSurName")
                crUsr.SurName = x.ValStr("crSurName")

                cm.CC = x.ValStr("cc")
                cm.DocNo = x.ValStr("docNo")
                cm.KD = x.ValStr("kd")
                cm.LMod = x.ValDate("lMod")
                cm.CrDate = x.ValDate("crDte")

                cm.LModUsr = modUsr
                cm.CrUsr = crUsr

                ' When a cmtId repeats, the first row is kept and later ones are dropped instead
                ' of making Dictionary.Add throw.
                If Not lst.ContainsKey(cm.CmtId) Then lst.Add(cm.CmtId, cm)
                x.MoveNext()
            Loop
        End If
        Return lst
    End Function

    ''' <summary>
    ''' Sends action 7 and returns only the ExecuteProcess result.
    ''' </summary>
    Public Shared Function RemoveComment(ByVal cmtId As Long, ByVal usrId As Long) As Boolean
        Return ServerObject.Type.InDocComment.ExecuteProcess(GetRemCommentXML(cmtId, usrId))
    End Function

    ''' <summary>
    ''' Edits use action 8 and pass -1 for docId and memId, so the comment is addressed by cmtId
    ''' alone. usr must be non-null because usr.Id is read.
    ''' </summary>
    Public Shared Function ModifyComment(ByVal cmtId As Long, ByVal statId As Long, ByVal inCmt As String, ByVal usr As User) As Boolean
        Return ServerObject.Type.InDocComment.ExecuteProcess(GetAddEditComment(cmtId, -1, -1, statId, inCmt, usr.Id, True))
    End Function

    ''' <summary>
    ''' Wraps the id in a User with an empty name, and the returned comment carries that user as
    ''' both creator and modifier.
    ''' </summary>
    Public Shared Function AddComment(ByVal docId As Long, ByVal memId As Long, ByVal statId As Long, ByVal inCmt As String, ByVal usrId As Long) As DocumentComment
        Return AddComment(docId, memId, statId, inCmt, New User(usrId, ""))
    End Function

    ''' <summary>
    ''' Sends action 6 with cmtId -1, then reads the new id and a success flag from the "info" row.
    ''' The returned comment is always built locally with famId 0, DateTime.Now for both dates and
    ''' usr for both users. Failure shows only as CmtId -1.
    ''' </summary>
    Public Shared Function AddComment(ByVal docId As Long, ByVal memId As Long, ByVal statId As Long, ByVal inCmt As String, ByVal usr As User) As DocumentComment
        Dim str As String = ""
        Dim cmtId As Long = -1
        Dim success As Boolean = False

        If ServerObject.Type.InDocComment.ExecuteProcess(GetAddEditComment(-1, docId, memId, statId, inCmt, usr.Id, False), str) Then
            Dim x As New Manager(str)

            If x.IsValid AndAlso x.SetTable("info") AndAlso Not x.EOF Then
                cmtId = x.ValNum("cmtId")
                success = x.ValBool("success")
            End If
        End If
        ' The id is forced to -1 if the call fails, the "info" table is missing or empty, or
        ' success is false. For example, a reply with cmtId=42 and success=false still returns a
        ' comment with id -1.
        If Not success Then cmtId = -1
        Return New DocumentComment(cmtId, docId, 0, statId, inCmt, DateTime.Now, usr, DateTime.Now, usr)
    End Function

    ''' <summary>
    ''' These status calls are instance methods because their request builders are not Shared. This
    ''' one sends action 3.
    ''' </summary>
    Public Function RemoveCmtStatus(ByVal statId As Long, ByVal usrId As Long) As Boolean
        Return ServerObject.Type.InDocComment.ExecuteProcess(GetRemCmtStatXML(statId, usrId))
    End Function

    ''' <summary>
    ''' Sends action 4 with the existing statId. A Nothing icon is sent as an empty string.
    ''' </summary>
    Public Function ModifyCmtStatus(ByVal statId As Long, ByVal text As String, ByVal val As Long, ByVal clr As Color, ByVal usrId As Long, ByVal icon As Image) As Boolean
        Return ServerObject.Type.InDocComment.ExecuteProcess(GetAddEditCmtStatXML(statId, text, clr, val, True, usrId, icon))

    End Function

    Public Function AddCmtStatus(ByVal text As String, ByVal val As Long, ByVal clr As Color, ByVal usrId As Long) As DocCmtStatus
        Return AddCmtStatus(text, val, clr, usrId, Nothing)
    End Function

    ''' <summary>
    ''' Sends action 11 with one GroupPms row per entry and returns the ExecuteProcess result.
    ''' </summary>
    Public Function SetCmtStatusGroupPms(ByVal usrId As Long, ByVal pms() As DocCmtStatGrpPms)
        Return ServerObject.Type.InDocComment.ExecuteProcess(GetSetCmtStatusGroupPmsXML(usrId, pms))
    End Function

    ''' <summary>
    ''' Sends action 2 with statid -1 and reads the new statId from the "info" row. Unlike
    ''' AddComment there is no success flag, so the id stays -1 only when the call fails or no info
    ''' row comes back. The returned status has Pms notSet and an empty GroupPmsList.
    ''' </summary>
    Public Function AddCmtStatus(ByVal text As String, ByVal val As Long, ByVal clr As Color, ByVal usrId As Long, ByVal icon As Image) As DocCmtStatus
        Dim str As String = ""
        Dim statId As Long = -1

        If ServerObject.Type.InDocComment.ExecuteProcess(GetAddEditCmtStatXML(-1, text, clr, val, False, usrId, icon), str) Then
            Dim x As New Manager(str)

            If x.IsValid AndAlso x.SetTable("info") AndAlso Not x.EOF Then
                statId = x.ValNum("statId")
            End If
        End If
        Return New DocCmtStatus(statId, text, val, clr, icon)
    End Function

    ''' <summary>
    ''' Returns the raw response XML without parsing. Action 101 is used here and 102 in
    ''' GetCmtStatForPatentView, with the same document list.
    ''' </summary>
    Public Shared Function GetCmtStatForResultList(ByVal docIds() As Long, ByVal usrId As Long) As String
        Return ServerObject.Type.InDocComment.GetServerResponse(GetCmtStatForResultListXML(docIds, usrId, True))
    End Function

    ''' <summary>
    ''' Passes the caller's condition XML through as the string field "cond" under action 100 and
    ''' returns the raw response.
    ''' </summary>
    Public Shared Function ExecuteDocCmtSearch(ByVal xmlCond As String, ByVal usrId As Long) As String
        Return ServerObject.Type.InDocComment.GetServerResponse(ExecuteDocCmtSearchXML(xmlCond, usrId))
    End Function

    Public Shared Function GetCmtStatForPatentView(ByVal docIds() As Long, ByVal usrId As Long) As String
        Return ServerObject.Type.InDocComment.GetServerResponse(GetCmtStatForResultListXML(docIds, usrId, False))
    End Function

    Public Shared Function GetCmtStatusList(ByVal usrId As Long) As DocCmtStatusList
        Dim xmlStr As String = ServerObject.Type.InDocComment.GetServerResponse(GetCmtStatListXML(usrId))
        Return CreateCmtStatusListFromXML(New Manager(xmlStr))
    End Function

    ''' <summary>
    ''' Parses in two passes. The first pass builds statuses from "CmtStatusList", keyed by statId.
    ''' The second pass attaches "CmtStatusGrpRel" rows to the matching statuses and skips rows
    ''' whose statId was not loaded. Each attached row raises SomethingChanged, so Pms is recomputed
    ''' from the group rows and replaces the pms column. For example, status 7 with pms 3 and group
    ''' rows with pms 1 and 2 ends with Pms 2.
    ''' </summary>
    Public Shared Function CreateCmtStatusListFromXML(ByVal x As Manager) As DocCmtStatusList
        Dim lst As New DocCmtStatusList()

        If x.IsValid Then
            If x.SetTable("CmtStatusList") Then

                Do Until x.EOF
                    Dim icoStr As String
                    Dim cs As DocCmtStatus = New DocCmtStatus(x.ValNum("statId"), x.ValStr("txt"), x.ValNum("val"), x.ValNum("pms"), x.ValNum("clr"))
                    icoStr = x.ValStr("ico")
                    ' A blank or whitespace-only ico column leaves Icon as Nothing.
                    If icoStr.Trim.Length > 0 Then cs.Icon = Graphics.ImageFromBase64(icoStr)
                    ' An exception while adding is reported through ErrorReporting and parsing
                    ' continues with the next row. Duplicate ids are already skipped by
                    ' ContainsKey.
                    Try
                        If Not lst.ContainsKey(cs.Id) Then lst.Add(cs.Id, cs)
                    Catch ex As Exception
                        ErrorReporting.ReportError(ex)
                    End Try
                    x.MoveNext()
                Loop
            End If


            ' This table is read whenever the document is valid, even if "CmtStatusList" was
            ' missing. In that case no statId matches and every row is skipped.
            If x.SetTable("CmtStatusGrpRel") Then
                Do Until x.EOF
                    Dim id As Long = x.ValNum("statId")

                    If lst.ContainsKey(id) Then
                        Dim lob As DocCmtStatus = lst.Item(id)
                        lob.GroupPmsList.Add(New DocCmtStatGrpPms(x.ValNum("grpId"), id, CType(x.ValNum("pms"), DocCmtStatPms), CType(x.ValNum("orgpms"), DocCmtStatPms)))
                    End If
                    x.MoveNext()
                Loop
            End If
        End If

        Return lst
    End Function

    ''' <summary>
    ''' Uses the InCmt endpoint instead of InDocComment and returns one FamilyComment per
    ''' "CommentHistory" row, in response order. An invalid response gives an empty list.
    ''' </summary>
    Public Shared Function GetCommentHistory(ByVal memId As Long, ByVal famId As Long, ByVal usrId As Long) As FamCommentList
        Dim xmlStr As String = ServerObject.Type.InCmt.GetServerResponse(GetCommentHistoryXML(memId, famId, usrId))
        Dim x As Manager = New Manager(xmlStr)
        Dim lst As New FamCommentList()

        If x.IsValid AndAlso x.SetTable("CommentHistory") Then
            Do Until x.EOF
                Dim cmt As FamilyComment = New FamilyComment(x.ValNum("famId"), x.ValStr("cmt"))
                cmt.Created = x.ValDate("crtme")
                cmt.LastModified = x.ValDate("lmod")
                cmt.CreationUser = New User(x.ValNum("crUsr"), x.ValStr("crUsrNme"))
                cmt.LastModUser = New User(x.ValNum("lModUsr"), x.ValStr("lModUsrNme"))
                lst.Add(cmt)
                x.MoveNext()
            Loop
        End If
        Return lst
    End Function


#Region "xml"
    ''' <summary>
    ''' Request for the users of the caller's group: action 10 plus the user id.
    ''' </summary>
    Private Shared Function GetAllUsrInGrpXML(ByVal usrId As Long) As String
        Dim x As New Manager()

        x.AddTable("info")
        x.AddField("action")
        x.AddField("usrid")
        x.AddNew()
        x.ValNum("action") = 10
        x.ValNum("usrid") = usrId
        Return x.Source
    End Function

    Public Shared Function ExecuteDocCmtSearchXML(ByVal xmlCond As String, ByVal usrId As Long) As String
        Dim x As New Manager()

        x.AddTable("info")
        x.AddField("action")
        x.AddField("usrid")
        x.AddField("cond")
        x.AddNew()
        x.ValNum("action") = 100
        x.ValNum("usrid") = usrId
        x.ValStr("cond") = xmlCond
        Return x.Source
    End Function

    ''' <summary>
    ''' The "info" row carries action 101 for a result list or 102 otherwise, followed by a "doclst"
    ''' table with one docid row per id. An empty array gives a table with no rows.
    ''' </summary>
    Public Shared Function GetCmtStatForResultListXML(ByVal docIds() As Long, ByVal usrId As Long, ByVal isForResultList As Boolean) As String
        Dim x As New Manager()
        Dim docId As Long
        x.AddTable("info")
        x.AddField("action")
        x.AddField("usrid")
        x.AddNew()
        x.ValNum("action") = IIf(isForResultList, 101, 102)
        x.ValNum("usrid") = usrId
        x.AddTable("doclst")
        x.AddField("docid")
        For Each docId In docIds
            x.AddNew()
            x.ValNum("docid") = docId
        Next
        Return x.Source
    End Function

    ''' <summary>
    ''' Request for the status list: action 5 plus the user id.
    ''' </summary>
    Public Shared Function GetCmtStatListXML(ByVal usrId As Long) As String
        Dim x As New Manager()

        x.AddTable("info")
        x.AddField("action")
        x.AddField("usrid")
        x.AddNew()
        x.ValNum("action") = 5
        x.ValNum("usrid") = usrId
        Return x.Source
    End Function

    ''' <summary>
    ''' Request to remove a status: action 3 with the status id.
    ''' </summary>
    Private Function GetRemCmtStatXML(ByVal statId As Long, ByVal usrId As Long) As String
        Dim x As New Manager()

        x.AddTable("info")
        x.AddField("action")
        x.AddField("usrid")
        x.AddField("statid")
        x.AddNew()
        x.ValNum("action") = 3
        x.ValNum("usrid") = usrId
        x.ValNum("statid") = statId
        Return x.Source
    End Function

    ''' <summary>
    ''' Each entry sends its StatId, GrpId and Pms cast to Int32, and OrgPms is not sent. A Nothing
    ''' array throws in the For Each.
    ''' </summary>
    Private Function GetSetCmtStatusGroupPmsXML(ByVal usrId As Long, ByVal pms() As DocCmtStatGrpPms) As String
        Dim x As New Manager
        x.AddTable("info")
        x.AddField("action")
        x.AddField("usrid")


        x.AddNew()
        x.ValNum("action") = 11
        x.ValNum("usrid") = usrId

        x.AddTable("GroupPms")
        x.AddField("statid")
        x.AddField("grpid")
        x.AddField("pms")

        For Each lob As DocCmtStatGrpPms In pms
            x.AddNew()
            x.ValNum("statid") = lob.StatId
            x.ValNum("grpid") = lob.GrpId
            x.ValNum("pms") = CType(lob.Pms, Int32)
        Next
        Return x.Source
    End Function

    ''' <summary>
    ''' One builder serves both add (action 2, statId -1) and edit (action 4). The color is sent as
    ''' its ARGB integer, which the Long-ARGB DocCmtStatus constructor turns back into a Color with
    ''' FromArgb.
    ''' </summary>
    Private Function GetAddEditCmtStatXML(ByVal statId As Long, ByVal text As String, ByVal clr As Color, ByVal val As Long, ByVal isEdit As Boolean, ByVal usrId As Long, ByVal icon As Image) As String
        Dim x As New Manager()
        Dim icoStr As String = ""

        ' When there is no icon, an empty string is sent, which CreateCmtStatusListFromXML reads
        ' back as no icon.
        If Not icon Is Nothing Then
            icoStr = Graphics.ImageToBase64(icon)
        End If

        x.AddTable("info")
        x.AddField("action")
        x.AddField("statid")
        x.AddField("stattxt")
        x.AddField("statclr")
        x.AddField("statval")
        x.AddField("staticon")
        x.AddField("usrid")

        x.AddNew()
        x.ValNum("statid") = statId
        x.ValStr("stattxt") = text
        x.ValStr("staticon") = icoStr
        x.ValNum("statclr") = clr.ToArgb()
        x.ValNum("statval") = val
        x.ValNum("usrid") = usrId

        If isEdit Then
            x.ValNum("action") = 4
        Else
            x.ValNum("action") = 2
        End If

        Return x.Source
    End Function

    ''' <summary>
    ''' The history request has no action field. It sets the gethstr flag instead, alongside the
    ''' user, member and family ids.
    ''' </summary>
    Private Shared Function GetCommentHistoryXML(ByVal memId As Long, ByVal famId As Long, ByVal usrId As Long) As String
        Dim x As New Manager()

        x.AddTable("info")
        x.AddField("gethstr")
        x.AddField("usrid")
        x.AddField("memid")
        x.AddField("famid")
        x.AddNew()
        x.ValBool("gethstr") = True
        x.ValNum("usrid") = usrId
        x.ValNum("memid") = memId
        x.ValNum("famId") = famId
        Return x.Source
    End Function

    ''' <summary>
    ''' Shared by add (action 6) and edit (action 8). The caller fills the ids it does not use with
    ''' -1: cmtId on add, docId and memId on edit.
    ''' </summary>
    Private Shared Function GetAddEditComment(ByVal cmtId As Long, ByVal docId As Long, ByVal memId As Long, ByVal statId As Long, ByVal cmtText As String, ByVal usrId As Long, ByVal isEdit As Boolean) As String
        Dim x As New Manager()

        x.AddTable("info")
        x.AddField("action")
        x.AddField("docId")
        x.AddField("memId")
        x.AddField("statid")
        x.AddField("cmttext")
        x.AddField("usrid")
        x.AddField("cmtid")

        x.AddNew()
        x.ValNum("docId") = docId
        x.ValNum("memId") = memId
        x.ValNum("statid") = statId
        x.ValStr("cmttext") = cmtText
        x.ValNum("usrid") = usrId
        x.ValNum("cmtid") = cmtId

        If isEdit Then
            x.ValNum("action") = 8
        Else
            x.ValNum("action") = 6
        End If
        Return x.Source
    End Function

    ''' <summary>
    ''' Request to remove a comment: action 7 with the comment id.
    ''' </summary>
    Private Shared Function GetRemCommentXML(ByVal cmtId As Long, ByVal usrId As Long) As String
        Dim x As New Manager()

        x.AddTable("info")
        x.AddField("action")
        x.AddField("usrid")
        x.AddField("cmtid")
        x.AddNew()

        x.ValNum("action") = 7
        x.ValNum("usrid") = usrId
        x.ValNum("cmtid") = cmtId
        Return x.Source
    End Function

    ''' <summary>
    ''' Request for a document's comments: action 9 with document and member ids.
    ''' </summary>
    Public Shared Function GetCommentListXML(ByVal docId As Long, ByVal memId As Long, ByVal usrId As Long) As String
        Dim x As New Manager()

        x.AddTable("info")
        x.AddField("action")
        x.AddField("usrid")
        x.AddField("docid")
        x.AddField("memid")
        x.AddNew()

        x.ValNum("action") = 9
        x.ValNum("usrid") = usrId
        x.ValNum("docid") = docId
        x.ValNum("memid") = memId
        Return x.Source
    End Function

#End Region

End Class

''' <summary>
''' Family comments in the order the history response lists them.
''' </summary>
Public Class FamCommentList
    Inherits List(Of FamilyComment)
End Class

''' <summary>
''' Statuses keyed by status id, so each id appears once.
''' </summary>
Public Class DocCmtStatusList
    Inherits Dictionary(Of Long, DocCmtStatus)
End Class

''' <summary>
''' Comments keyed by comment id; CreateCommentListFromXML keeps the first row for each id.
''' </summary>
Public Class DocCommentList
    Inherits Dictionary(Of Long, DocumentComment)
End Class

''' <summary>
''' Pairs a document id with a status id; both default to 0.
''' </summary>
Public Class DocStatRel
    Public DocId As Long = 0
    Public StatId As Long = 0

    Public Sub New()
    End Sub

    Public Sub New(ByVal inDocId As Long, ByVal inStatId As Long)
        DocId = inDocId
        StatId = inStatId
    End Sub

End Class

''' <summary>
''' The permission of one group on one status, plus a second value read from the "orgpms" column.
''' Both default to notSet.
''' </summary>
Public Class DocCmtStatGrpPms
    Public GrpId As Long = 0
    Public StatId As Long = 0
    Public Pms As DocCmtStatPms = DocCmtStatPms.notSet
    Public OrgPms As DocCmtStatPms = DocCmtStatPms.notSet

    Public Sub New()

    End Sub

    ''' <summary>
    ''' OrgPms stays notSet with this overload.
    ''' </summary>
    Public Sub New(ByVal inGrpId As Long, ByVal inStatId As Long, ByVal inPms As DocCmtStatPms)
        GrpId = inGrpId
        StatId = inStatId
        Pms = inPms
    End Sub

    Public Sub New(ByVal inGrpId As Long, ByVal inStatId As Long, ByVal inPms As DocCmtStatPms, ByVal inOrgPms As DocCmtStatPms)
        GrpId = inGrpId
        StatId = inStatId
        Pms = inPms
        OrgPms = inOrgPms
    End Sub
End Class

''' <summary>
''' Keeps at most one entry per StatId/GrpId pair across separate Add calls, and announces changes
''' through SomethingChanged.
''' </summary>
Public Class DocCmtStatGrpPmsList
    Inherits List(Of DocCmtStatGrpPms)

    ''' <summary>
    ''' Raised once per public Add or Remove call, not once per item.
    ''' </summary>
    Public Event SomethingChanged()

    Public Shadows Sub Add(ByVal grpPms As DocCmtStatGrpPms)
        Add(New DocCmtStatGrpPms() {grpPms})
    End Sub

    ''' <summary>
    ''' Existing entries with the same StatId and GrpId are removed first, without raising an event,
    ''' and then every given entry is appended and one event is raised. For example, if the list
    ''' holds (stat 5, group 2, pms 1), adding (5, 2, 3) leaves only the new entry.
    ''' </summary>
    Public Shadows Sub Add(ByVal grpPms() As DocCmtStatGrpPms)
        Remove(grpPms, False)
        For Each lob As DocCmtStatGrpPms In grpPms
            MyBase.Add(lob)
        Next
        RaiseEvent SomethingChanged()
    End Sub

    Public Shadows Sub Remove(ByVal grpPms As DocCmtStatGrpPms)
        Remove(New DocCmtStatGrpPms() {grpPms})
    End Sub

    ''' <summary>
    ''' The public removal always raises SomethingChanged, even when nothing matched.
    ''' </summary>
    Public Shadows Sub Remove(ByVal grpPms() As DocCmtStatGrpPms)
        Remove(grpPms, True)
    End Sub

    ''' <summary>
    ''' Matches by StatId and GrpId, not by reference. Matches are collected into a separate list
    ''' before removal, because removing from Me inside its own For Each would throw
    ''' InvalidOperationException.
    ''' </summary>
    Private Shadows Sub Remove(ByVal grpPms() As DocCmtStatGrpPms, ByVal withEvent As Boolean)
        Dim lst As New DocCmtStatGrpPmsList
        For Each lob As DocCmtStatGrpPms In Me
            For Each lob2 As DocCmtStatGrpPms In grpPms
                If lob.StatId = lob2.StatId And lob.GrpId = lob2.GrpId Then lst.Add(lob)
            Next
        Next

        For Each lob3 As DocCmtStatGrpPms In lst
            MyBase.Remove(lob3)
        Next
        If (withEvent) Then RaiseEvent SomethingChanged()
    End Sub

End Class

''' <summary>
''' A comment status with id, text, numeric value, color, optional icon and a permission. Once group
''' entries exist, the permission follows GroupPmsList.
''' </summary>
Public Class DocCmtStatus
    Public Id As Long = 0
    Public Text As String = ""
    Public Value As Long = 0
    Public Pms As DocCmtStatPms = DocCmtStatPms.notSet
    Public Color As Drawing.Color = Drawing.Color.White
    Public Icon As Image

    ''' <summary>
    ''' Declared WithEvents so that GroupPmsList_SomethingChanged runs after every Add or public
    ''' Remove on this list.
    ''' </summary>
    Public WithEvents GroupPmsList As New DocCmtStatGrpPmsList()

    Public Sub New()

    End Sub

    Public Sub New(ByVal inId As Long, ByVal inText As String)
        Id = inId
        Text = inText
    End Sub

    Public Sub New(ByVal inId As Long, ByVal inText As String, ByVal inValue As Long, ByVal inClr As Drawing.Color)
        Id = inId
        Text = inText
        Value = inValue
        Color = inClr
    End Sub

    ''' <summary>
    ''' Used by parsing paths that carry the color as an ARGB number, which Color.FromArgb turns
    ''' back into a Color.
    ''' </summary>
    Public Sub New(ByVal inId As Long, ByVal inText As String, ByVal inValue As Long, ByVal inClrARGB As Long)
        Id = inId
        Text = inText
        Value = inValue
        Color = Drawing.Color.FromArgb(inClrARGB)
    End Sub

    ''' <summary>
    ''' Takes the numeric pms from the server and casts it to DocCmtStatPms.
    ''' CreateCmtStatusListFromXML uses this constructor.
    ''' </summary>
    Public Sub New(ByVal inId As Long, ByVal inText As String, ByVal inValue As Long, ByVal inPms As Long, ByVal inClrARGB As Long)
        Id = inId
        Text = inText
        Value = inValue
        Pms = CType(inPms, DocCmtStatPms)
        Color = Drawing.Color.FromArgb(inClrARGB)
    End Sub

    Public Sub New(ByVal inId As Long, ByVal inText As String, ByVal inValue As Long, ByVal inClr As Drawing.Color, ByVal inIcon As Image)
        Id = inId
        Text = inText
        Value = inValue
        Color = inClr
        Icon = inIcon
    End Sub

    ''' <summary>
    ''' Overwrites id, text, value, color and icon, but leaves Pms and GroupPmsList as they were.
    ''' </summary>
    Public Sub Init(ByVal inId As Long, ByVal inText As String, ByVal inValue As Long, ByVal inClr As Drawing.Color, ByVal inIcon As Image)
        Id = inId
        Text = inText
        Value = inValue
        Color = inClr
        Icon = inIcon
    End Sub

    Public Sub InitFromStat(ByVal s As DocCmtStatus)
        Init(s.Id, s.Text, s.Value, s.Color, s.Icon)
    End Sub

    Public ReadOnly Property IconOK() As Boolean
        Get
            Return Not (Icon Is Nothing)
        End Get
    End Property

    ''' <summary>
    ''' The copy shares the same Image object, while Pms returns to notSet and GroupPmsList starts
    ''' empty.
    ''' </summary>
    Public Function Clone() As DocCmtStatus
        Return New DocCmtStatus(Id, Text, Value, Color, Icon)
    End Function

    ''' <summary>
    ''' Takes the highest Pms among entries whose StatId equals this Id, or 0 if there are none, and
    ''' ignores entries for other ids. For example, (Id, grp 1, 2), (Id, grp 3, 4) and (other, grp
    ''' 1, 6) give Pms 4.
    ''' </summary>
    Private Sub UpdatePms()
        Dim newPms As Int32 = 0

        For Each lob As DocCmtStatGrpPms In GroupPmsList
            If lob.StatId = Id Then
                If lob.Pms > newPms Then newPms = lob.Pms
            End If
        Next

        Me.Pms = newPms
    End Sub

    Private Sub GroupPmsList_SomethingChanged() Handles GroupPmsList.SomethingChanged
        UpdatePms()
    End Sub
End Class
