' Reads and edits the segment tree on the server through the SimpleInterface passed to the
' constructor. Each operation builds a request with a private XML helper or with
' SipServerTreeAssign.CreateXMLRequest. It runs the request under a ServerObject.Type with
' ExecuteProcess or GetServerResponse, then either returns the Boolean outcome or parses the reply
' with Manager. GetSegmentList feeds the tree reply into CreateSegmentList, which turns rows of
' the sgt and missSgt tables into SipServerSegment objects keyed by id; GetSingleSegment picks one
' entry from that dictionary. AddSegment and MoveSegment share CreateAddSegmentXML and the same
' server type, and differ in the id and member-based flag they send.
Imports System.Collections.Generic
Imports IxsaLix.Data.XML

Public Class SipServerTreeSegment

    ''' <summary>
    ''' Every request of this class goes through this instance.
    ''' </summary>
    Private meSimpleItf As SimpleInterface = Nothing

    Public Sub New(ByVal inSimpleItf As SimpleInterface)
        meSimpleItf = inSimpleItf
    End Sub

    ''' <summary>
    ''' The Boolean and reply from ExecuteProcess are both dropped, so a failed update is not
    ''' reported to the caller.
    ''' </summary>
    Public Sub SetSegmentNotify(ByVal usrId As Long, _
                                ByVal sgtId As Long, _
                                ByVal isEnabled As Boolean, _
                                ByVal interval As NotifyInterval)

        Dim XmlReq As String = CreateSetNotifyXML(usrId, sgtId, isEnabled, interval)
        Dim outVal As String = ""
        meSimpleItf.ExecuteProcess(ServerObject.Type.InNtfyOnSgtAss, XmlReq, outVal)

    End Sub

    ''' <summary>
    ''' Uses the same server type as SetSegmentNotify; the only difference is that
    ''' CreateGetNotifyXML sets ntfyproc to get instead of set.
    ''' </summary>
    Public Function GetSegmentNotify(ByVal usrId As Long, _
                                     ByVal sgtId As Long, _
                                     ByRef outIsEnabled As Boolean) As NotifyInterval

        Dim XmlReq As String = CreateGetNotifyXML(usrId, sgtId)
        Dim outVal As String = meSimpleItf.GetServerResponse(ServerObject.Type.InNtfyOnSgtAss, XmlReq)

        ' The result table's ntfy field becomes the enabled flag, and prd is cast back to
        ' NotifyInterval, mirroring the Convert.ToInt32 used when the interval is written.
        outIsEnabled = Manager.GetValueFromTabB(outVal, "result", "ntfy")

        Return CType(Manager.GetValueFromTabN(outVal, "result", "prd"), NotifyInterval)

    End Function

    ''' <summary>
    ''' Never returns Nothing: when the reply lacks sgtId, a new default SipServerSegment comes
    ''' back, so callers must check its contents rather than test for Nothing.
    ''' </summary>
    Public Function GetSingleSegment(ByVal usrId As Long, _
                                     ByVal sgtId As Long, _
                                     ByVal ignorePms As Boolean) As SipServerSegment

        Dim retVal As Dictionary(Of Long, SipServerSegment)

        ' With a positive sgtId the request asks for fstsgtid sgtId with lvlcnt 1, so the
        ' requested segment is expected among the entries.
        retVal = GetSegmentList(usrId, sgtId, ignorePms)

        If retVal IsNot Nothing AndAlso retVal.ContainsKey(sgtId) Then
            Return retVal.Item(sgtId)
        End If

        Return New SipServerSegment

    End Function
    Public Function GetSegmentList(ByVal usrId As Long) As Dictionary(Of Long, SipServerSegment)

        ' sgtId 0 makes CreateXMLRequest write fstsgtid 0 and lvlcnt 0, the whole-tree form, with
        ' permissions not ignored.
        Return GetSegmentList(usrId, 0, False)

    End Function
    Public Function GetSegmentList(ByVal usrId As Long, ByVal sgtId As Long, ByVal ignorePms As Boolean) As Dictionary(Of Long, SipServerSegment)

        ' isMemRequest False selects the fstsgtid/lvlcnt form of the shared request.
        Dim xmlreq As String = SipServerComm.SipServerTreeAssign.CreateXMLRequest(usrId, sgtId, False, ignorePms)

        Return CreateSegmentList(meSimpleItf.GetServerResponse(ServerObject.Type.InGetSgtTree, xmlreq))

    End Function

    '*******************************************************************************************************
    '*******************************************************************************************************
    '*******************************************************************************************************
    '*******************************************************************************************************
    Private Function CreateSegmentList(ByVal inXML As String) As Dictionary(Of Long, SipServerSegment)
        ' Turns a tree reply into segments keyed by id. An invalid document yields an empty
        ' dictionary, and any exception while reading returns a fresh empty dictionary, discarding
        ' rows already read.
        Dim xmlManager As New Manager(inXML)
        Dim retVal As New Dictionary(Of Long, SipServerSegment)

        Dim isSuperAdmin As Boolean = False
        Dim garbageColId As Long = 0

        Try
            If xmlManager.IsValid Then
                ' The info table is optional; without it no user is treated as super-admin, and
                ' garbageColId stays 0.
                If xmlManager.SetTable("info") Then
                    isSuperAdmin = xmlManager.ValBool("issuperadmin")
                    garbageColId = xmlManager.ValNum("notRelId")
                End If

                ' Reads sgt first and missSgt second; because duplicates are skipped below, an id
                ' present in both keeps its sgt row.
                For i As Integer = 1 To 2

                    Dim tbName As String

                    If i = 1 Then tbName = "sgt" Else tbName = "missSgt"

                    If xmlManager.SetTable(tbName) Then
                        Do While Not xmlManager.EOF

                            Dim sgt As New SipServerSegment
                            sgt.Id = xmlManager.ValNum("id")
                            sgt.ParId = xmlManager.ValNum("parid")
                            sgt.Pms = xmlManager.ValNum("pms")
                            sgt.Name = xmlManager.ValStr("txt")
                            sgt.Description = xmlManager.ValStr("dsc")

                            ' memCnt wins unless it is 0, in which case famcnt is used: memCnt 0
                            ' with famcnt 12 gives FamilyCount 12, while memCnt 5 gives 5 whatever
                            ' famcnt holds.
                            If xmlManager.ValNum("memCnt") = 0 Then
                                sgt.FamilyCount = xmlManager.ValNum("famcnt")
                            Else
                                sgt.FamilyCount = xmlManager.ValNum("memCnt")
                            End If

                            sgt.LastModUserId = xmlManager.ValNum("lmoduid")
                            sgt.LastModTime = xmlManager.ValDate("lmodtme")
                            sgt.Comment = xmlManager.ValStr("cmt")
                            sgt.SearchId = xmlManager.ValNum("srchId")
                            sgt.FilterId = xmlManager.ValNum("FilterId")
                            ' Any nonzero value sets these flags; only 0 clears them.
                            sgt.IsObservated = (xmlManager.ValNum("isObs") <> 0)
                            sgt.IsMemBased = (xmlManager.ValNum("isMemberBased") <> 0)

                            ' The xUserDef permission marks the user's own folder and is replaced
                            ' by Write, so Pms never keeps xUserDef after this step.
                            If sgt.Pms = SegmentPermission.xUserDef Then
                                sgt.IsMyFolder = True
                                sgt.Pms = SegmentPermission.Write
                            End If

                            ' Super-admin overrides every permission with 1024, after the xUserDef
                            ' step, so IsMyFolder can stay True while Pms becomes 1024.
                            If isSuperAdmin Then sgt.Pms = 1024

                            ' The segment whose id matches notRelId from the info table is flagged
                            ' as the garbage collector.
                            If sgt.Id = garbageColId Then sgt.IsGarbageCollector = True

                            ' The first row with a given id wins; later duplicates are ignored
                            ' instead of making Dictionary.Add throw.
                            If Not retVal.ContainsKey(sgt.Id) Then
                                retVal.Add(sgt.Id, sgt)
                            End If

                            ' MoveNext must run on every row, or the Do While loop never reaches
                            ' EOF.
                            xmlManager.MoveNext()

                        Loop
                    End If

                Next
            End If


        Catch ex As Exception
            Return New Dictionary(Of Long, SipServerSegment)
        End Try

        Return retVal

    End Function
    ''' <summary>
    ''' Only the Boolean from ExecuteProcess is returned; the reply text is discarded.
    ''' </summary>
    Public Function DeleteServerSegemnt(ByVal usrId As Long, _
                                        ByVal sgtId As Long) As Boolean

        Dim xmlResponse As String = ""

        Return meSimpleItf.ExecuteProcess(ServerObject.Type.InDeleteSgtTree, CreateDelSegmentXML(usrId, sgtId), xmlResponse)

    End Function
    ''' <summary>
    ''' onlyStruct is passed through unchanged in the par table built by CreateCopySegmentXML, and
    ''' the result is just the Boolean from ExecuteProcess.
    ''' </summary>
    Public Function CopySegment(ByVal usrId As Long, _
                                ByVal sourceSgtId As Long, _
                                ByVal targetSgtId As Long, _
                                ByVal onlyStruct As Boolean) As Boolean

        Dim xmlString As String = CreateCopySegmentXML(usrId, sourceSgtId, targetSgtId, onlyStruct)
        Dim resp As String = ""
        Dim retValue As Boolean = False

        If meSimpleItf.ExecuteProcess(ServerObject.Type.InCopySgtTree, xmlString, resp) Then
            retValue = True
        End If

        Return retValue

    End Function
    ''' <summary>
    ''' Resubmits the segment through the add process with its existing sgtId and the new parId,
    ''' title, description and comment; the member-based flag is always sent as False.
    ''' </summary>
    Public Function MoveSegment(ByVal usrId As Long, _
                                ByVal sgtId As Long, _
                                ByVal parId As Long, _
                                ByVal txt As String, _
                                ByVal dsc As String, _
                                ByVal cmt As String) As Boolean

        Dim xmlString As String = CreateAddSegmentXML(usrId, sgtId, parId, txt, dsc, cmt, False)
        Dim resp As String = ""
        Dim retValue As Boolean = False

        If meSimpleItf.ExecuteProcess(ServerObject.Type.InAddSgtTree, xmlString, resp) Then
            retValue = True
        End If

        Return retValue

    End Function

    Public Function AddSegment(ByVal usrId As Long, _
                               ByVal parId As Long, _
                               ByVal txt As String, _
                               ByVal dsc As String, _
                               ByVal cmt As String, _
                               ByRef outSgt As SipServerSegment, _
                               ByVal isMemberBased As Boolean) As Boolean

        ' A fixed id value is sent in the newsgt row; the id actually assigned is read back from
        ' the reply's newsgt table.
        Dim xmlString As String = CreateAddSegmentXML(usrId, 1234, parId, txt, dsc, cmt, isMemberBased)
        Dim resp As String = ""
        Dim retValue As Boolean = False

        If meSimpleItf.ExecuteProcess(ServerObject.Type.InAddSgtTree, xmlString, resp) Then
            ' outSgt is written only on success; on failure it keeps whatever the caller passed
            ' in.
            outSgt = CreateServerSgtFromXML(resp, txt, dsc, isMemberBased)
            retValue = True
        End If

        Return retValue

    End Function
    ''' <summary>
    ''' Combines newid and newparid from the reply with the caller's own title and description. An
    ''' invalid reply, a missing newsgt table or an empty one gives a default SipServerSegment
    ''' rather than Nothing.
    ''' </summary>
    Private Function CreateServerSgtFromXML(ByVal inXml As String, _
                                            ByVal txt As String, _
                                            ByVal dsc As String, _
                                            ByVal isMemberbased As Boolean) As SipServerSegment


        Dim xmlMngr As New Manager(inXml)
        Dim retVal As New SipServerSegment

        If xmlMngr.IsValid Then
            If xmlMngr.SetTable("newsgt") Then
                If Not xmlMngr.EOF Then
                    retVal = New SipServerSegment(xmlMngr.ValNum("newid"), _
                                                  xmlMngr.ValNum("newparid"), _
                                                  txt, dsc)
                    retVal.IsMemBased = isMemberbased
                End If
            End If
        End If

        Return retVal

    End Function

    '*******************************************************************************************************
    '*******************************************************************************************************
    '*******************************************************************************************************
    '*******************************************************************************************************
    '*******************************************************************************************************
    '*******************************************************************************************************
    '*******************************************************************************************************
    '*******************************************************************************************************
    '*******************************************************************************************************
    '*******************************************************************************************************
    '*******************************************************************************************************
    '*******************************************************************************************************
    '*******************************************************************************************************
    '*******************************************************************************************************
    '*******************************************************************************************************
    '*******************************************************************************************************
    '*******************************************************************************************************
    '*******************************************************************************************************
    '*******************************************************************************************************
    '*******************************************************************************************************
    '*******************************************************************************************************
    '*******************************************************************************************************


    Private Function CreateAddSegmentXML(ByVal usrId As Long, _
                                         ByVal sgtId As Long, _
                                         ByVal parId As Long, _
                                         ByVal txt As String, _
                                         ByVal dsc As String, _
                                         ByVal cmt As String, _
                                         ByVal isMemberBased As Boolean) As String

        ' Builds the request shared by AddSegment and MoveSegment: an info row with parent and
        ' user, and one newsgt row describing the segment.
        Dim xmlManager As New Manager

        xmlManager.AddTable("info")
        xmlManager.AddField("parid")
        xmlManager.AddField("usrid")

        xmlManager.AddNew()
        xmlManager.ValNum("parid") = parId
        xmlManager.ValNum("usrid") = usrId

        xmlManager.AddTable("newsgt")
        xmlManager.AddField("parid")
        xmlManager.AddField("id")
        xmlManager.AddField("txt")
        xmlManager.AddField("dsc")
        xmlManager.AddField("cmt")
        xmlManager.AddField("lmodtme")
        xmlManager.AddField("cruid")
        xmlManager.AddField("crtme")
        xmlManager.AddField("isMemberBased")

        xmlManager.AddNew()
        ' The requesting user is recorded as creator in cruid.
        xmlManager.ValNum("cruid") = usrId
        xmlManager.ValNum("parid") = parId
        xmlManager.ValNum("id") = sgtId


        xmlManager.ValStr("txt") = txt
        xmlManager.ValStr("dsc") = dsc
        xmlManager.ValStr("cmt") = cmt

        ' Both timestamps use local Date.Now, read in two separate calls, so they can differ
        ' slightly.
        xmlManager.ValDate("lmodtme") = Date.Now
        xmlManager.ValDate("crtme") = Date.Now
        xmlManager.ValBool("isMemberBased") = isMemberBased

        Return xmlManager.Source


    End Function
    Private Function CreateDelSegmentXML(ByVal usrId As Long, _
                                         ByVal sgtId As Long) As String

        ' The info row carries the user and the segment to delete; only usrid and sgtid receive
        ' values.
        Dim xmlManager As New Manager

        xmlManager.AddTable("info")
        xmlManager.AddField("usrid")
        xmlManager.AddField("pw")
        xmlManager.AddField("sgtid")

        xmlManager.AddNew()
        xmlManager.ValNum("usrid") = usrId
        xmlManager.ValNum("sgtid") = sgtId

        Return xmlManager.Source

    End Function
    Private Function CreateDelMembasedSegmentXML(ByVal usrId As Long, _
                                                 ByVal sgtId As Long) As String

        ' Has the same info shape as the member-based requests in SipServerTreeAssign, with action
        ' 3 where those use 1 for assign and 2 for de-assign.
        Dim xmlManager As New Manager

        xmlManager.AddTable("info")
        xmlManager.AddField("usrid")
        xmlManager.AddField("targetId")
        xmlManager.AddField("action")

        xmlManager.AddNew()
        xmlManager.ValNum("usrid") = usrId
        xmlManager.ValNum("targetId") = sgtId
        xmlManager.ValNum("action") = 3

        Return xmlManager.Source

    End Function
    Public Function SetSegmentDetails(ByVal sgtId As Long, _
                                      ByVal usrId As Long, _
                                      ByVal userChanged As Boolean, _
                                      ByVal titleCmtDscChanged As Boolean, _
                                      ByVal filterChanged As Boolean, _
                                      ByVal searchChanged As Boolean, _
                                      ByVal famObs As Boolean, _
                                      ByVal mailFlag As Boolean, _
                                      ByVal title As String, _
                                      ByVal cmt As String, _
                                      ByVal dsc As String, _
                                      ByVal filterId As Long, _
                                      ByVal searchId As Long, _
                                      ByVal objUsr As Long, _
                                      Optional ByRef errMsg As String = "") As Boolean


        ' Sends one request with three tables (info, sgt and sgtsel) under InSgtDetail. Returns
        ' True only when the call succeeds and the reply's result row says ok.
        Dim xmlManager As New Manager
        Dim outVal As String = ""
        Dim retVal As Boolean = False

        xmlManager.AddTable("info")
        xmlManager.AddField("usrid")
        xmlManager.AddField("pw")
        xmlManager.AddField("sgtid")
        xmlManager.AddField("procid")

        xmlManager.AddNew()
        xmlManager.ValNum("usrid") = usrId
        xmlManager.ValStr("pw") = ""
        xmlManager.ValNum("sgtid") = sgtId
        ' procid is fixed at 2, and pw is sent empty.
        xmlManager.ValNum("procid") = 2

        xmlManager.AddTable("sgt")
        xmlManager.AddField("dtlchg")
        xmlManager.AddField("usrchg")
        xmlManager.AddField("sgtid")
        xmlManager.AddField("title")
        xmlManager.AddField("cmt")
        xmlManager.AddField("dsc")
        xmlManager.AddField("stdfltchg")
        xmlManager.AddField("stdfltid")
        xmlManager.AddField("srchchg")
        xmlManager.AddField("srchid")

        xmlManager.AddNew()
        ' Observation forces the user, detail and filter change flags to 1 whatever the caller
        ' passed; srchchg always follows searchChanged.
        If famObs Then
            xmlManager.ValNum("usrchg") = 1
            xmlManager.ValNum("dtlchg") = 1
            xmlManager.ValNum("stdfltchg") = 1
        Else
            xmlManager.ValNum("usrchg") = BoolToNum(userChanged)
            xmlManager.ValNum("dtlchg") = BoolToNum(titleCmtDscChanged)
            xmlManager.ValNum("stdfltchg") = BoolToNum(filterChanged)

        End If
        xmlManager.ValNum("srchchg") = BoolToNum(searchChanged)


        ' Title, texts and ids are always written, even when their change flag is 0.
        xmlManager.ValStr("title") = title
        xmlManager.ValStr("cmt") = cmt
        xmlManager.ValStr("dsc") = dsc
        xmlManager.ValNum("sgtid") = sgtId
        xmlManager.ValNum("srchid") = searchId
        xmlManager.ValNum("stdfltid") = filterId

        xmlManager.AddTable("sgtsel")
        xmlManager.AddField("chg")
        xmlManager.AddField("issel")
        xmlManager.AddField("usrid")
        xmlManager.AddField("emailflag")
        xmlManager.AddField("fltid")

        xmlManager.AddNew()
        ' With famObs the sgtsel row selects objUsr with the caller's mail flag and filterId.
        ' Otherwise the row is still marked changed, but deselected, with emailflag 0 and fltid
        ' -1.
        If famObs Then
            xmlManager.ValNum("chg") = 1
            xmlManager.ValNum("issel") = 1
            xmlManager.ValNum("usrid") = objUsr
            xmlManager.ValNum("emailflag") = BoolToNum(mailFlag)
            xmlManager.ValNum("fltid") = filterId
        Else
            xmlManager.ValNum("chg") = 1
            xmlManager.ValNum("issel") = 0
            xmlManager.ValNum("usrid") = objUsr
            xmlManager.ValNum("emailflag") = 0
            xmlManager.ValNum("fltid") = -1
        End If

        If meSimpleItf.ExecuteProcess(ServerObject.Type.InSgtDetail, xmlManager.Source, outVal) Then

            Dim xmlMngr As New Manager(outVal)

            If xmlMngr.IsValid Then
                If xmlMngr.SetTable("result") Then
                    If Not xmlMngr.EOF Then
                        ' The comparison trims and lowercases, so a return value of " OK " counts
                        ' as success; any other text, or a reply with no result row, leaves retVal
                        ' False.
                        If xmlMngr.ValStr("return").Trim.ToLower.Equals("ok") Then
                            retVal = True
                        Else
                            retVal = False
                        End If
                    End If
                End If
            End If
        Else
            ' errMsg is filled only when ExecuteProcess fails; a successful call whose result is
            ' not ok leaves it unchanged.
            errMsg = outVal
        End If

        Return retVal

    End Function

    Private Function CreateSetNotifyXML(ByVal usrId As Long, _
                                        ByVal sgtId As Long, _
                                        ByVal isEnabled As Boolean, _
                                        ByVal interval As NotifyInterval) As String

        Dim xmlManager As New Manager

        xmlManager.AddTable("info")
        xmlManager.AddField("usrid")
        xmlManager.AddField("sgtid")
        xmlManager.AddField("ntfyproc")
        xmlManager.AddField("ntfy")
        xmlManager.AddField("prd")

        xmlManager.AddNew()
        xmlManager.ValNum("usrid") = usrId
        xmlManager.ValNum("sgtid") = sgtId
        xmlManager.ValStr("ntfyproc") = "set"
        xmlManager.ValBool("ntfy") = isEnabled
        ' The enum's integer value is sent; GetSegmentNotify casts the same number back.
        xmlManager.ValNum("prd") = Convert.ToInt32(interval)

        Return xmlManager.Source

    End Function

    Private Function CreateGetNotifyXML(ByVal usrId As Long, _
                                        ByVal sgtId As Long) As String

        Dim xmlManager As New Manager

        xmlManager.AddTable("info")
        xmlManager.AddField("usrid")
        xmlManager.AddField("sgtid")
        xmlManager.AddField("ntfyproc")

        xmlManager.AddNew()
        xmlManager.ValNum("usrid") = usrId
        xmlManager.ValNum("sgtid") = sgtId
        xmlManager.ValStr("ntfyproc") = "get"

        Return xmlManager.Source

    End Function

    Private Function BoolToNum(ByVal inVal As Boolean) As Long

        ' IIf returns Object, which is converted back to Long on return: True gives 1 and False
        ' gives 0.
        Return IIf(inVal, 1L, 0L)

    End Function

    Private Function CreateCopySegmentXML(ByVal usrId As Long, _
                                          ByVal sourceSgtId As Long, _
                                          ByVal targetSgtId As Long, _
                                          ByVal onlyStruct As Boolean) As String

        ' Starts with a par table rather than the info table the other requests use.
        Dim xmlManager As New Manager
        xmlManager.AddTable("par")
        xmlManager.AddField("usrId")
        xmlManager.AddField("sourceId")
        xmlManager.AddField("targetId")
        xmlManager.AddField("onlyStruct")


        xmlManager.AddNew()
        xmlManager.ValNum("usrId") = usrId
        xmlManager.ValNum("sourceId") = sourceSgtId
        xmlManager.ValNum("targetId") = targetSgtId
        xmlManager.ValBool("onlyStruct") = onlyStruct


        Return xmlManager.Source

    End Function

End Class
