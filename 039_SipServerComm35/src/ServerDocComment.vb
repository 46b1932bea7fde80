' Acts as the client for the server's document-comment service. Each public method builds an
' "info" XML request with a numeric action code, sends it through the SimpleInterface given to the
' constructor, and turns the reply into the collection types. Queries use GetServerResponse and
' parse named tables. Changes use ExecuteProcess and return its Boolean, and the Add methods also
' read the new id from an "info" reply table, falling back to -1. Comment history goes to
' ServerObject.Type.InCmt, and every other call goes to InDocComment. The Shared builders and
' parsers need no instance, so callers can create request XML or parse a response they already
' hold.
Imports IxsaLix.Data.XML

Public Class ServerDocComment
    ''' <summary>
    ''' Every public instance method dereferences this, so constructing with Nothing makes each of
    ''' them throw NullReferenceException.
    ''' </summary>
    Private meSimpleItf As SimpleInterface = Nothing
    Public Sub New(ByVal inSimpleItf As SimpleInterface)
        meSimpleItf = inSimpleItf
    End Sub

    ''' <summary>
    ''' Sends action 10 and converts each "User" row into a User with id, login name, email, surname
    ''' and first name. An invalid reply or a missing table yields an empty array rather than
    ''' Nothing.
    ''' </summary>
    Public Function GetAllUsrInGroup(ByVal usrId As Long) As IxsaLix.Types.User()
        Dim resStr As String = meSimpleItf.GetServerResponse(ServerObject.Type.InDocComment, GetAllUsrInGrpXML(usrId))

        Dim usrList As New List(Of IxsaLix.Types.User)

        Dim xmlmg As New IxsaLix.Data.XML.Manager(resStr)
        If xmlmg.IsValid Then
            If xmlmg.SetTable("User") Then
                Do Until xmlmg.EOF
                    Dim usr As New IxsaLix.Types.User(xmlmg.ValNum("usrId"), xmlmg.ValStr("usrNme"))
                    usr.Email = xmlmg.ValStr("email")
                    usr.SurName = xmlmg.ValStr("nme")
                    usr.PreName = xmlmg.ValStr("preNme")
                    usrList.Add(usr)
                    xmlmg.MoveNext()
                Loop
            End If
        End If

        Return usrList.ToArray
    End Function

    Public Function GetCommentList(ByVal docId As Long, _
    ByVal memId As Long, ByVal usrId As Long) As DocCommentList
        Dim resStr As String = meSimpleItf.GetServerResponse(ServerObject.Type.InDocComment, GetCommentListXML(docId, memId, usrId))
        Dim xmlmg As New IxsaLix.Data.XML.Manager(resStr)
        ' Parsing is delegated to the Shared parser so that callers holding a response string can
        ' reuse it.
        Return CreateCommentListFromXML(xmlmg)

    End Function

    ''' <summary>
    ''' Builds each comment from its base fields plus two User objects, one for the creator and one
    ''' for the last modifier, filled from "cr" and "lMod" prefixed fields. An invalid document or a
    ''' missing DocCommentList table returns an empty dictionary.
    ''' </summary>
    Public Shared Function CreateCommentListFromXML(ByVal x As IxsaLix.Data.XML.Manager) As DocCommentList
        Dim cmtLst As New DocCommentList
        If x.IsValid Then
            If x.SetTable("DocCommentList") Then
                Do Until x.EOF
                    Dim c As New DocumentComment(x.ValNum("cmtId"), _
                        x.ValNum("docId"), x.ValNum("famId"), x.ValNum("statId"), x.ValStr("cmtText"))

                    Dim crUsr As New IxsaLix.Types.User(x.ValNum("crUsr"), x.ValStr("crUsrNme"))
                    Dim lModUsr As New IxsaLix.Types.User(x.ValNum("lModUsr"), x.ValStr("lModUsrNme"))
                    lModUsr.Email = x.ValStr("lModEmail")
                    crUsr.Email = x.ValStr("crEmail")
                    lModUsr.PreName = x.ValStr("lModPreName")
                    crUsr.PreName = x.ValStr("crPreName")
                    lModUsr.SurName = x.ValStr("lModSurName")
                    crUsr.SurName = x.ValStr("crSurName")

                    c.CC = x.ValStr("cc")
                    c.DocNo = x.ValStr("docNo")
                    c.KD = x.ValStr("kd")

                    c.LMod = x.ValDate("lMod")
                    c.CrDate = x.ValDate("crDte")
                    c.LModUsr = lModUsr
                    c.CrUsr = crUsr
                    ' Dictionary.Add throws ArgumentException on a repeated key, so the first row
                    ' for a cmtId is kept and later duplicates are skipped.
                    If Not cmtLst.ContainsKey(c.CmtId) Then cmtLst.Add(c.CmtId, c)
                    x.MoveNext()
                Loop
            End If
        End If

        Return cmtLst
    End Function

    Public Function RemoveComment(ByVal cmtId As Long, ByVal usrId As Long) As Boolean
        Dim myRes As String = ""
        ' Sends action 7; the reply text is discarded and only the Boolean from ExecuteProcess is
        ' returned.
        Return meSimpleItf.ExecuteProcess(ServerObject.Type.InDocComment, GetRemCommentXML(cmtId, usrId), myRes)
    End Function

    Public Function ModifyComment(ByVal cmtId As Long, ByVal statId As Long, ByVal inCmt As String, ByVal usr As IxsaLix.Types.User) As Boolean
        Dim myRes As String = ""
        ' Edit mode sends action 8 with docId and memId set to -1, since only the comment id,
        ' status and text change. Only usr.Id is used, so a Nothing user throws
        ' NullReferenceException.
        Return meSimpleItf.ExecuteProcess(ServerObject.Type.InDocComment, GetAddEditComment(cmtId, -1, -1, statId, inCmt, usr.Id, True), myRes)
    End Function

    ''' <summary>
    ''' This passes back a comment. In case of error the cmtId is -1 /Success: indicates that no Exception was thrown/
    ''' </summary>
    Public Function AddComment(ByVal docId As Long, _
    ByVal memId As Long, _
    ByVal statId As Long, _
    ByVal inCmt As String, _
    ByVal usrId As Long) As DocumentComment

        ' Wraps the id in a User with an empty name, so the returned comment carries that empty
        ' name as both creator and modifier.
        Return AddComment(docId, memId, statId, inCmt, New IxsaLix.Types.User(usrId, ""))
    End Function

    ''' <summary>
    ''' This passes back a comment. In case of error the cmtId is -1 /Success: indicates that no Exception was thrown/
    ''' </summary>
    Public Function AddComment(ByVal docId As Long, _
    ByVal memId As Long, _
    ByVal statId As Long, _
    ByVal inCmt As String, _
    ByVal usr As IxsaLix.Types.User) As DocumentComment

        ' Always returns a comment object, built locally rather than read back from the server.
        ' Its id stays -1 unless ExecuteProcess succeeds, the "info" table has a row, and that
        ' row's success flag is true. For example, a reply with cmtId 57 and success false still
        ' gives -1.
        Dim newCmtId As Long = -1
        Dim outXML As String = ""
        Dim bSuccess As Boolean = False
        If meSimpleItf.ExecuteProcess(ServerObject.Type.InDocComment, GetAddEditComment(-1, docId, memId, statId, inCmt, usr.Id, False), outXML) Then
            Dim outXmlSvr As New IxsaLix.Data.XML.Manager(outXML)
            If outXmlSvr.IsValid AndAlso outXmlSvr.SetTable("info") Then
                If Not outXmlSvr.EOF Then
                    newCmtId = outXmlSvr.ValNum("cmtId")
                    bSuccess = outXmlSvr.ValBool("success")
                End If
            End If
        End If

        ' A reply carrying an id without a true success flag is treated as a failure, so callers
        ' need only test for -1.
        If bSuccess = False Then
            newCmtId = -1
        End If

        ' famId is 0 and memId is not kept. Both timestamps are the local time of the call, and
        ' the given user is recorded as both creator and last modifier.
        Return New DocumentComment(newCmtId, _
                docId, 0, statId, inCmt, DateTime.Now, usr, DateTime.Now, usr)
    End Function

    Public Function RemoveCmtStatus(ByVal statId As Long, ByVal usrId As Long) As Boolean
        Dim myRes As String = ""
        ' Sends action 3 for the given status id.
        Return meSimpleItf.ExecuteProcess(ServerObject.Type.InDocComment, GetRemCmtStatXML(statId, usrId), myRes)
    End Function

    Public Function ModifyCmtStatus(ByVal statId As Long, _
    ByVal text As String, _
    ByVal val As Long, _
    ByVal clr As System.Drawing.Color, _
    ByVal usrId As Long, _
    ByVal icon As System.Drawing.Image) As Boolean

        Dim myRes As String = ""
        ' Edit mode sends action 4. A Nothing icon is sent as an empty "staticon" string.
        Return meSimpleItf.ExecuteProcess(ServerObject.Type.InDocComment, GetAddEditCmtStatXML(statId, text, clr, val, True, usrId, icon), myRes)
    End Function

    Public Function AddCmtStatus(ByVal text As String, _
    ByVal val As Long, _
    ByVal clr As System.Drawing.Color, _
    ByVal usrId As Long) As DocCmtStatus

        Return AddCmtStatus(text, val, clr, usrId, Nothing)
    End Function

    ''' <summary>
    ''' Returns the Boolean from ExecuteProcess boxed as Object. Each entry's StatId, GrpId and Pms
    ''' are sent under action 11; OrgPms is not sent.
    ''' </summary>
    Public Function SetCmtStatusGroupPms(ByVal usrId As Long, ByVal pms() As DocCmtStatGrpPms) As Object
        Dim xmlIn As String = GetSetCmtStatusGroupPmsXML(usrId, pms)
        Dim outXML As String = ""
        Return meSimpleItf.ExecuteProcess(ServerObject.Type.InDocComment, xmlIn, outXML)
    End Function


    Public Function AddCmtStatus(ByVal text As String, _
    ByVal val As Long, _
    ByVal clr As System.Drawing.Color, _
    ByVal usrId As Long, _
    ByVal icon As System.Drawing.Image) As DocCmtStatus

        'add stati
        Dim outXML As String = ""
        Dim newStatId As Long = -1
        ' Add mode sends statId -1 and action 2. Unlike AddComment, no success flag is checked, so
        ' any id in the "info" row is taken as is.
        If meSimpleItf.ExecuteProcess(ServerObject.Type.InDocComment, GetAddEditCmtStatXML(-1, _
        text, _
        clr, _
        val, _
        False, usrId, icon), outXML) Then
            Dim outXmlSvr As New IxsaLix.Data.XML.Manager(outXML)
            If outXmlSvr.IsValid AndAlso outXmlSvr.SetTable("info") Then
                If Not outXmlSvr.EOF Then
                    newStatId = outXmlSvr.ValNum("statId")
                End If
            End If
        End If

        ' The status is built from the arguments, so its Pms stays notSet and its group list empty
        ' whether or not the server call worked. newStatId remains -1 on failure.
        Return New DocCmtStatus(newStatId, text, val, clr, icon)
    End Function

    Public Function GetCmtStatForResultList(ByVal docIds() As Long, ByVal usrId As Long) As String
        ' Result-list and patent-view lookups share one builder; the flag picks action 101 here
        ' and 102 below. The raw response string is returned unparsed.
        Return meSimpleItf.GetServerResponse(ServerObject.Type.InDocComment, GetCmtStatForResultListXML(docIds, usrId, True))
    End Function

    Public Function ExecuteDocCmtSearch(ByVal xmlCond As String, ByVal usrId As Long) As String
        ' The condition XML is passed verbatim inside the "cond" field under action 100.
        Return meSimpleItf.GetServerResponse(ServerObject.Type.InDocComment, ExecuteDocCmtSearchXML(xmlCond, usrId))
    End Function

    Public Function GetCmtStatForPatentView(ByVal docIds() As Long, ByVal usrId As Long) As String
        Return meSimpleItf.GetServerResponse(ServerObject.Type.InDocComment, GetCmtStatForResultListXML(docIds, usrId, False))
    End Function

    Public Function GetCmtStatusList(ByVal usrId As Long) As DocCmtStatusList

        ' Sends action 5; the Shared parser below turns the reply into the keyed status list.
        Dim resStr As String = meSimpleItf.GetServerResponse(ServerObject.Type.InDocComment, GetCmtStatListXML(usrId))

        Return CreateCmtStatusListFromXML(New IxsaLix.Data.XML.Manager(resStr))
    End Function

    ''' <summary>
    ''' This function creates a list of comment status from a given XML-string.
    ''' </summary>
    ''' <param name="x">XML-Manager containing an XML-string with the status data.</param>
    ''' <returns>The list containing the comment status.</returns>
    Public Shared Function CreateCmtStatusListFromXML(ByVal x As IxsaLix.Data.XML.Manager) As DocCmtStatusList
        Dim statList As New DocCmtStatusList
        If x.IsValid Then
            If x.SetTable("CmtStatusList") Then
                Do Until x.EOF
                    ' This constructor applies CInt to pms and clr, so a value outside the Int32
                    ' range throws OverflowException and aborts the whole parse.
                    Dim s As New DocCmtStatus(x.ValNum("statId"), _
                            x.ValStr("txt"), _
                            x.ValNum("val"), _
                            x.ValNum("pms"), _
                            x.ValNum("clr"))
                    Dim iconStr As String = x.ValStr("ico")
                    ' A blank or whitespace-only "ico" leaves Icon as Nothing, so IconOK is false.
                    If iconStr.Trim.Length > 0 Then
                        s.Icon = IxsaLix.Imaging.Graphics.ImageFromBase64(iconStr)
                    End If
                    ' ContainsKey already keeps the first row per statId. The empty Catch swallows
                    ' any remaining Add failure, so one bad row does not stop the loop.
                    Try
                        If Not statList.ContainsKey(s.Id) Then
                            statList.Add(s.Id, s)
                        End If
                    Catch ex As Exception
                    End Try
                    x.MoveNext()
                Loop
            End If

            ' Read even when CmtStatusList was missing; in that case the dictionary is empty and
            ' every relation row is skipped.
            If x.SetTable("CmtStatusGrpRel") Then
                Do Until x.EOF
                    Dim stId As Long = x.ValNum("statId")
                    If statList.ContainsKey(stId) Then
                        statList(stId).GroupPmsList.Add(New DocCmtStatGrpPms(x.ValNum("grpId"), stId, CType(CInt(x.ValNum("pms")), DocCmtStatPms), CType(CInt(x.ValNum("orgpms")), DocCmtStatPms)))
                    End If
                    x.MoveNext()
                Loop
            End If
        End If

        Return statList
    End Function

    ''' <summary>
    ''' Sends to InCmt rather than InDocComment and fills the function's own return variable. Rows
    ''' keep the server's order, duplicates are kept, and an invalid reply gives an empty list.
    ''' </summary>
    Public Function GetCommentHistory(ByVal memId As Long, ByVal famId As Long, ByVal usrId As Long) As FamCommentList
        Dim resStr As String = meSimpleItf.GetServerResponse(ServerObject.Type.InCmt, GetCommentHistoryXML(memId, famId, usrId))
        Dim xmlmg As New IxsaLix.Data.XML.Manager(resStr)
        GetCommentHistory = New FamCommentList
        If xmlmg.IsValid Then
            If xmlmg.SetTable("CommentHistory") Then
                Do Until xmlmg.EOF
                    Dim fc As New FamilyComment(xmlmg.ValNum("famId"), xmlmg.ValStr("cmt"))
                    fc.Created = xmlmg.ValDate("crtme")
                    fc.LastModified = xmlmg.ValDate("lmod")
                    fc.CreationUser = New IxsaLix.Types.User(xmlmg.ValNum("crUsr"), xmlmg.ValStr("crUsrNme"))
                    fc.LastModUser = New IxsaLix.Types.User(xmlmg.ValNum("lModUsr"), xmlmg.ValStr("lModUsrNme"))
                    GetCommentHistory.Add(fc)
                    xmlmg.MoveNext()
                Loop
            End If
        End If
    End Function

    ''' <summary>
    ''' Sends action 10 with the user id.
    ''' </summary>
    Private Function GetAllUsrInGrpXML(ByVal usrId As Long) As String
        Dim xml As New IxsaLix.Data.XML.Manager

        xml.AddTable("info")
        xml.AddField("action")
        xml.AddField("usrid")

        xml.AddNew()
        xml.ValNum("action") = 10
        xml.ValNum("usrid") = usrId

        Return xml.Source()
    End Function

    ''' <summary>
    ''' Shared so a search request can be built without a server interface; action 100 carries the
    ''' caller's condition string.
    ''' </summary>
    Public Shared Function ExecuteDocCmtSearchXML(ByVal xmlCond As String, ByVal usrId As Long) As String
        Dim xml As New IxsaLix.Data.XML.Manager
        xml.AddTable("info")
        xml.AddField("action")
        xml.AddField("usrid")
        xml.AddField("cond")

        xml.AddNew()
        xml.ValNum("action") = 100
        xml.ValNum("usrid") = usrId
        xml.ValStr("cond") = xmlCond

        Return xml.Source()
    End Function

    Public Shared Function GetCmtStatForResultListXML(ByVal docIds() As Long, ByVal usrId As Long, ByVal isForResultList As Boolean) As String
        Dim xml As New IxsaLix.Data.XML.Manager

        xml.AddTable("info")
        xml.AddField("action")
        xml.AddField("usrid")

        xml.AddNew()
        ' IIf evaluates both branches and returns Object, so CLng converts the result back to
        ' Long: true gives 101, false gives 102.
        xml.ValNum("action") = CLng(IIf(isForResultList, 101L, 102L))
        xml.ValNum("usrid") = usrId

        ' A second table lists the documents, one row per id. An empty array gives a table with no
        ' rows, and Nothing throws NullReferenceException in the loop.
        xml.AddTable("doclst")
        xml.AddField("docid")

        'fill the doclist
        For Each docId As Long In docIds
            xml.AddNew()
            xml.ValNum("docid") = docId
        Next

        Return xml.Source()
    End Function

    Public Shared Function GetCmtStatListXML(ByVal usrId As Long) As String
        Dim xml As New IxsaLix.Data.XML.Manager

        xml.AddTable("info")
        xml.AddField("action")
        xml.AddField("usrid")
        xml.AddNew()

        ' Action 5 requests every status visible to the user, together with its group relations.
        xml.ValNum("action") = 5
        xml.ValNum("usrid") = usrId
        Return xml.Source()
    End Function

    Private Function GetRemCmtStatXML(ByVal statId As Long, ByVal usrId As Long) As String
        Dim xml As New IxsaLix.Data.XML.Manager

        xml.AddTable("info")
        xml.AddField("action")
        xml.AddField("usrid")
        xml.AddField("statid")
        xml.AddNew()

        ' Action 3 removes the given status.
        xml.ValNum("action") = 3
        xml.ValNum("usrid") = usrId
        xml.ValNum("statid") = statId
        Return xml.Source()
    End Function

    Private Function GetSetCmtStatusGroupPmsXML(ByVal usrId As Long, ByVal pms() As DocCmtStatGrpPms) As String

        Dim xml As New IxsaLix.Data.XML.Manager

        xml.AddTable("info")
        xml.AddField("action")
        xml.AddField("usrid")
        xml.AddNew()

        ' Action 11 is followed by a GroupPms table with one row per entry.
        xml.ValNum("action") = 11
        xml.ValNum("usrid") = usrId

        xml.AddTable("GroupPms")
        xml.AddField("statid")
        xml.AddField("grpid")
        xml.AddField("pms")

        For Each g As DocCmtStatGrpPms In pms
            xml.AddNew()
            xml.ValNum("statid") = g.StatId
            xml.ValNum("grpid") = g.GrpId
            ' The enum is written as its Int32 value, which matches how CreateCmtStatusListFromXML
            ' reads "pms" back through CInt and CType.
            xml.ValNum("pms") = CInt(g.Pms)
        Next

        Return xml.Source()
    End Function

    Private Function GetAddEditCmtStatXML(ByVal statId As Long, _
    ByVal text As String, _
    ByVal clr As System.Drawing.Color, _
    ByVal val As Long, _
    ByVal isEdit As Boolean, _
    ByVal usrId As Long, _
    ByVal icon As System.Drawing.Image) As String

        Dim xml As New IxsaLix.Data.XML.Manager
        Dim myIcon As String = ""
        ' The image is sent as Base64 text, which CreateCmtStatusListFromXML decodes back with
        ' ImageFromBase64.
        If Not icon Is Nothing Then myIcon = IxsaLix.Imaging.Graphics.ImageToBase64(icon)

        xml.AddTable("info")
        xml.AddField("action")
        xml.AddField("statid")
        xml.AddField("stattxt")
        xml.AddField("statclr")
        xml.AddField("statval")
        xml.AddField("staticon")
        xml.AddField("usrid")
        xml.AddNew()

        xml.ValNum("statid") = statId
        xml.ValStr("stattxt") = text
        xml.ValStr("staticon") = myIcon
        ' ToArgb yields an Int32, so the stored value always fits the CInt applied by the
        ' DocCmtStatus constructor when read back.
        xml.ValNum("statclr") = clr.ToArgb
        xml.ValNum("statval") = val
        xml.ValNum("usrid") = usrId
        ' Fields can be set in any order on the current row, so the action is chosen last: 4 to
        ' edit, 2 to add.
        If isEdit Then
            xml.ValNum("action") = 4
        Else
            xml.ValNum("action") = 2
        End If
        Return xml.Source()
    End Function

    Private Function GetCommentHistoryXML(ByVal memId As Long, ByVal famId As Long, ByVal usrId As Long) As String
        Dim xml As New IxsaLix.Data.XML.Manager

        xml.AddTable("info")
        ' Unlike the other requests, this one carries no action field; a true "gethstr" flag marks
        ' it as a history request.
        xml.AddField("gethstr")
        xml.AddField("usrid")
        xml.AddField("memid")
        xml.AddField("famid")

        xml.AddNew()
        xml.ValBool("gethstr") = True
        xml.ValNum("usrid") = usrId
        xml.ValNum("memid") = memId
        xml.ValNum("famId") = famId

        Return xml.Source()
    End Function

    ''' <summary>
    ''' Shared by add and edit. On add, cmtid is -1 and action is 6; on edit, docId and memId are -1
    ''' and action is 8.
    ''' </summary>
    Private Function GetAddEditComment(ByVal cmtId As Long, _
    ByVal docId As Long, _
    ByVal memId As Long, _
    ByVal statId As Long, _
    ByVal cmtText As String, _
    ByVal usrId As Long, _
    ByVal isEdit As Boolean) As String

        Dim xml As New IxsaLix.Data.XML.Manager

        xml.AddTable("info")
        xml.AddField("action")
        xml.AddField("docId")
        xml.AddField("memId")
        xml.AddField("statid")
        xml.AddField("cmttext")
        xml.AddField("usrid")
        xml.AddField("cmtid")

        xml.AddNew()
        xml.ValNum("docId") = docId
        xml.ValNum("memId") = memId
        xml.ValNum("statid") = statId
        xml.ValStr("cmttext") = cmtText
        xml.ValNum("usrid") = usrId
        xml.ValNum("cmtid") = cmtId

        If isEdit Then
            xml.ValNum("action") = 8
        Else
            xml.ValNum("action") = 6
        End If

        Return xml.Source()

    End Function

    Private Function GetRemCommentXML(ByVal cmtId As Long, ByVal usrId As Long) As String

        Dim xml As New IxsaLix.Data.XML.Manager

        xml.AddTable("info")
        xml.AddField("action")
        xml.AddField("usrid")
        xml.AddField("cmtid")

        xml.AddNew()
        ' Action 7 deletes the comment with the given id.
        xml.ValNum("action") = 7
        xml.ValNum("usrid") = usrId
        xml.ValNum("cmtid") = cmtId

        Return xml.Source()
    End Function

    ''' <summary>
    ''' Action 9 asks for the comments of a document and member; Shared so the request can be built
    ''' without an instance.
    ''' </summary>
    Public Shared Function GetCommentListXML(ByVal docId As Long, _
    ByVal memId As Long, ByVal usrId As Long) As String

        Dim xml As New IxsaLix.Data.XML.Manager

        xml.AddTable("info")
        xml.AddField("action")
        xml.AddField("usrid")
        xml.AddField("docid")
        xml.AddField("memid")

        xml.AddNew()
        xml.ValNum("action") = 9
        xml.ValNum("usrid") = usrId
        xml.ValNum("docid") = docId
        xml.ValNum("memid") = memId

        Return xml.Source()
    End Function

End Class
