' Requests per-document data from a server process in one XML round trip and spreads the reply
' into each Document's Values dictionary, keyed by DownloadParameter. Download builds the request
' with XmlCreator and runs the C_DATADOWNLOAD process, then hands the reply to
' ParseDownloadResult. ParseDownloadResult walks the parameters one flag bit at a time, selects
' the matching reply table and sends it to a parser for that parameter. The parsers use GetDocLst
' to pick the documents that match a row's document id and requested that parameter, then store
' values through SetDownloadValue or by updating them in place. Steps that attach data to family
' members only reach members already stored by ParseFamily, and some steps query a web service
' instead of the reply when the internal proxy is enabled for their server object.
Imports IxsaLix.Types
Imports SipServerComm
Imports IxsaLix.Data.XML
Imports IxsaLix.Diagnostics
Imports System.Drawing
Imports IxsaLix.Imaging
Imports IxsaLix.Data
Imports System.Text

''' <summary>
''' All members are shared and the class keeps no state; every call works only on the Document array
''' passed in.
''' </summary>
Public Class DataDownloader
    ''' <summary>
    ''' Downloads the given information for the document list
    ''' </summary>
    ''' <param name="dd">Document list.</param>
    ''' <param name="inUsr">User object</param>
    ''' <param name="inLng">Ui language of the user.</param>
    ''' <returns>TRUE for success.</returns>
    Public Shared Function Download(ByVal dd As Document(), ByVal inUsr As User, ByVal inLng As String) As Boolean
        ' The reply XML is thrown away; this overload only reports success.
        Dim tmp As String = ""
        Return Download(dd, inUsr, inLng, tmp)
    End Function

    ''' <summary>
    ''' Returns False when the server call fails; otherwise it returns what ParseDownloadResult
    ''' returns, which is False only for reply XML that Manager marks invalid. outXML gets the raw
    ''' reply on both paths, so a caller can inspect a failed response.
    ''' </summary>
    Public Shared Function Download(ByVal dd As Document(), ByVal inUsr As User, ByVal inLng As String, ByRef outXML As String) As Boolean
        Dim ok As Boolean = False
        Dim dbgStr As String
        Dim hr As Boolean
        Dim xml As String
        Dim inXML As String
        Dim outCnt As Long
        Dim startTime As DateTime
        Dim tsDownload As TimeSpan
        Dim tsParse As TimeSpan

        inXML = XmlCreator.Create(dd, inUsr, inLng)

        xml = ""
        ' xml starts empty so that xml.Length in the summary below always has a string to measure.
        outCnt = -1
        startTime = DateTime.Now
        hr = SipServerComm.SimpleInterface.ExecuteProcess(SipServerComm.ServerObject.Type.C_DATADOWNLOAD, inXML, xml, outCnt)
        If hr Then
            ' Transfer time and parse time are measured separately; on a failed call both
            ' TimeSpans keep their zero default.
            tsDownload = DateTime.Now - startTime
            startTime = DateTime.Now
            ' Parsing writes straight into the Document objects held by dd, so the caller sees the
            ' results through its own array.
            ok = DataDownloader.ParseDownloadResult(xml, dd, inUsr.Id)
            tsParse = DateTime.Now - startTime
            outXML = xml
        Else
            outXML = xml
            ok = False
        End If

        ' Length and both timings are formatted with group separators; for example, a reply of
        ' 1234567 characters shows as 1,234,567.
        dbgStr = "Length: " & String.Format("{0:0,0}", xml.Length) & "; Download: " & String.Format("{0:0,0}", tsDownload.TotalMilliseconds) & "; Parse: " & String.Format("{0:0,0}", tsParse.TotalMilliseconds) & Environment.NewLine

        ' Dropping the references to the request and reply strings before the forced collection
        ' lets large payloads be reclaimed.
        xml = Nothing
        inXML = Nothing

        GC.Collect(1000, GCCollectionMode.Forced)

        Return ok
    End Function

    ''' <summary>
    ''' Public entry for comment and status XML obtained elsewhere, using the same ParseDocCmt as a
    ''' download. Returns False for XML that Manager marks invalid, or when ParseDocCmt throws, in
    ''' which case the exception is reported first.
    ''' </summary>
    Public Shared Function ParseDocCmtResult(ByVal inXml As String, ByVal dd As Document(), ByVal inUsrId As Long) As Boolean
        Dim ck As Manager = New Manager(inXml)
        Dim ok As Boolean = False

        If Not ck.IsValid Then Return False

        Try
            ParseDocCmt(dd, ck, inUsrId)
            ok = True
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            ok = False
        End Try

        ' Runs on both paths because the Try catches every exception.
        ck.Clear()
        ck = Nothing

        Return ok
    End Function

    ''' <summary>
    ''' Visits every flag bit from Image upward, whether or not any document asked for it; documents
    ''' that did not request a parameter are filtered out later by GetDocLst. An exception stops the
    ''' walk and is reported, then swallowed, so any valid reply returns True even if parsing
    ''' stopped partway.
    ''' </summary>
    Private Shared Function ParseDownloadResult(ByRef inXml As String, ByRef dd As Document(), ByVal inUsrId As Long) As Boolean
        Dim x As Manager = New Manager(inXml)
        Dim tables As String()
        Dim tbl As String
        Dim param As DownloadParameter = DownloadParameter.Image
        Dim validResult As Boolean
        Dim tryWebservice As Boolean

        If Not x.IsValid Then Return False

        Try
            ' param doubles on each pass, so it always holds a single bit, which is what the exact
            ' Case matches in GetTabls and ParseResult rely on.
            While param < 131073
                ' A parameter that GetTabls does not list gets an empty array, so the loop below
                ' does nothing for it and SetEmptyValues never runs.
                tables = GetTabls(param)

                For Each tbl In tables
                    ' A missing table, and a table with no rows, both end in SetEmptyValues, so
                    ' requesting documents still get placeholder values where SetEmptyValues
                    ' provides them.
                    If x.SetTable(tbl) Then
                        validResult = False
                        tryWebservice = False
                        ' Through the arbitration proxy, comments come from the comment service
                        ' instead of the reply rows, but only when the reply has a Comment table
                        ' at all, because this sits inside the SetTable branch.
                        If param = DownloadParameter.Comment AndAlso SipServerComm.SimpleInterface.UseInternProxy(SipServerComm.ServerObject.Type.S_DOCUMENTARBITRATION) Then
                            tryWebservice = True
                        End If

                        ' One Family table drives three steps: first the members are built, then
                        ' additional fields and document comments are attached to those members,
                        ' which need the FamilyValue to exist. validResult stays False here, so
                        ' SetEmptyValues(Family) runs afterwards, which leaves values unchanged
                        ' unless Family lies in the FullText mask.
                        If param = DownloadParameter.Family Then
                            'Family added

                            ParseFamily(dd, x)

                            ParseAddFld(dd, x, inUsrId)

                            'Comments and Status
                            ParseDocCmt(dd, x, inUsrId)
                        ElseIf param = DownloadParameter.Comment And tryWebservice Then
                            LoadCommentIntern(dd, inUsrId)
                            validResult = True
                        ElseIf param = DownloadParameter.Translation Then
                            'TransStatus will be loaded
                            ParseTransStatus(dd, x)

                            ' ParseTransStatus has moved the manager to TranslationStatus, so
                            ' ParseTransText selects TranslationText again itself before it reads.
                            ParseTransText(dd, x)

                            ' Translation counts as valid even when neither table has rows, so it
                            ' never receives empty values.
                            validResult = True
                        Else
                            ' All other parameters are read row by row; validResult becomes True
                            ' only when at least one row exists.
                            While Not x.EOF()
                                validResult = True
                                ParseResult(dd, x, param)
                                x.MoveNext()
                            End While
                        End If

                        If Not validResult Then SetEmptyValues(dd, param)
                    Else
                        'no results
                        SetEmptyValues(dd, param)

                    End If
                Next

                ' Doubling moves to the next bit; for example, 2 becomes 4.
                param = CType(param * 2, DownloadParameter)
            End While
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try

        ' Placed after the Try, so it also runs when parsing stopped on an exception.
        x.Clear()
        x = Nothing

        Return True
    End Function

    Private Shared Sub SetEmptyValues(ByVal dd As Document(), ByVal p As DownloadParameter)
        ' FullText = 2 + 4 + 8 + 16, so only a parameter whose bits all lie in that mask gets an
        ' empty full-text value. Comment gets an empty comment. Every other parameter is left
        ' unset.
        If (DownloadParameter.FullText And p) = p Then
            ParseFullText(dd, Nothing, p, True)
        ElseIf p = DownloadParameter.Comment Then
            ParseComment(dd, Nothing, True)
        End If
    End Sub

    ''' <summary>
    ''' Sends one row of the current table to its parser. A parameter without a Case here is still
    ''' read row by row but stores nothing.
    ''' </summary>
    Private Shared Sub ParseResult(ByVal dd As Document(), ByVal x As Manager, ByVal p As DownloadParameter)
        Select Case p
            Case DownloadParameter.Image
                ParseImage(dd, x)
            Case DownloadParameter.Title
                ParseFullText(dd, x, p, False)
            Case DownloadParameter.Abstract
                ParseFullText(dd, x, p, False)
            Case DownloadParameter.Claims
                ParseFullText(dd, x, p, False)
            Case DownloadParameter.Description
                ParseFullText(dd, x, p, False)
            Case DownloadParameter.Applicant
                ParseAppInv(dd, x, p)
            Case DownloadParameter.Inventor
                ParseAppInv(dd, x, p)
            Case DownloadParameter.IPC
                ParseIPC(dd, x)
            Case DownloadParameter.Biblio
                ParseBiblio(dd, x)
            Case DownloadParameter.Comment
                ParseComment(dd, x, False)
            Case DownloadParameter.Segment
                ParseSegment(dd, x, DownloadParameter.Segment)
            ' Segment and SegmentAssignment both read the Segment table (see GetTabls); they
            ' differ only in the key the SegmentValue is stored under.
            Case DownloadParameter.SegmentAssignment
                ParseSegment(dd, x, DownloadParameter.SegmentAssignment)
            Case DownloadParameter.FullTextLG
                ParseFullTextLG(dd, x, p)
            Case DownloadParameter.DocumentLink
                ParseDocumentLink(dd, x)
        End Select
    End Sub

    ''' <summary>
    ''' Runs once per DocumentLink row. In each document holding a family, the member whose DocId
    ''' equals the row's docid is flagged; a docid that belongs to no stored family changes nothing.
    ''' </summary>
    Private Shared Sub ParseDocumentLink(ByVal dd As Document(), ByVal x As Manager)
        Dim d As Document

        For Each d In dd
            If d.Values.ContainsKey(DownloadParameter.Family) Then
                Dim fam As FamilyValue = d.Values(DownloadParameter.Family)
                Dim docId As Long = x.ValNum("docid")

                If fam.List.ContainsKey(docId) Then
                    fam.List(docId).HasDocLinks = True
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Attaches additional-field definitions and per-document data to every family member of the
    ''' documents that requested AddFldVal. Through the web service the data is fetched for all
    ''' documents in dd, with addFldList handed to the call; otherwise both the data and the field
    ''' list are built from the reply manager.
    ''' </summary>
    Private Shared Sub ParseAddFld(ByVal dd As Document(), ByVal x As Manager, ByVal inUsrId As Long)
        Dim origDocs As Document()
        Dim serAddFld As InAdditionalField = New InAdditionalField
        Dim addFldList As AdditionalFieldList = New AdditionalFieldList
        Dim addFldDataList As AdditionalFieldDataList = Nothing

        If SimpleInterface.UseInternProxy(ServerObject.Type.C_ADDITIONALFIELD) Then
            'use Webservice
            Dim docIdLst As List(Of Long) = New List(Of Long)

            For Each d As Document In dd
                docIdLst.Add(d.DocId)
            Next

            addFldDataList = serAddFld.GetFieldData(inUsrId, docIdLst.ToArray, 0, addFldList)
        Else
            'use direct db access
            addFldDataList = serAddFld.CreateFiledDataList(x)
            addFldList = InAdditionalField.CreateFieldList(x)
        End If

        ' docId -1 selects every document that requested AddFldVal, whatever its id.
        origDocs = GetDocLst(dd, -1, DownloadParameter.AddFldVal)

        For Each d As Document In origDocs
            If d.Values.ContainsKey(DownloadParameter.Family) Then
                Dim fam As FamilyValue = d.Values(DownloadParameter.Family)

                ' All members share one field-list object, while each member gets only the data
                ' rows whose DocId matches its own; rows are appended, not replaced.
                For Each m As SipPatentMember In fam.List.Values
                    m.AddFldList = addFldList
                    For Each afd As AdditionalFieldData In addFldDataList
                        If m.DocId = afd.DocId Then
                            m.AddFldData.Add(afd)
                        End If
                    Next
                Next
            End If
        Next

    End Sub

    ''' <summary>
    ''' Follows the same pattern as ParseAddFld for comments and statuses. With the C_DOCCOMMENTS
    ''' proxy the data is fetched for all documents and wrapped in a new Manager; otherwise the
    ''' reply manager x is read directly. Both lists are built from whichever manager was chosen.
    ''' </summary>
    Private Shared Sub ParseDocCmt(ByVal dd As Document(), ByVal x As Manager, ByVal inUsrId As Long)
        Dim origDocs As Document()
        Dim serDocCmt As ServerDocComment
        Dim cmtStatList As DocCmtStatusList
        Dim cmtList As DocCommentList
        Dim cmtXml As Manager = Nothing

        If SimpleInterface.UseInternProxy(ServerObject.Type.C_DOCCOMMENTS) Then
            'use Webservice
            Dim docIdLst As List(Of Long) = New List(Of Long)
            Dim docCmtStr As String = ""

            For Each d As Document In dd
                docIdLst.Add(d.DocId)
            Next

            docCmtStr = ServerDocComment.GetCmtStatForPatentView(docIdLst.ToArray, inUsrId)
            cmtXml = New Manager(docCmtStr)
        Else
            'use direct db access
            cmtXml = x
        End If

        cmtStatList = ServerDocComment.CreateCmtStatusListFromXML(cmtXml)
        cmtList = ServerDocComment.CreateCommentListFromXML(cmtXml)
        origDocs = GetDocLst(dd, -1, DownloadParameter.DocCmtStat)

        For Each d As Document In origDocs
            If d.Values.ContainsKey(DownloadParameter.Family) Then
                Dim fam As FamilyValue = d.Values(DownloadParameter.Family)

                For Each m As SipPatentMember In fam.List.Values
                    ' Every member shares one status-list object. Comments are matched by DocId
                    ' and added once per CmtId, so when a CmtId is already present in a member's
                    ' list, the existing comment is kept and the new one skipped.
                    m.DocCmtStatList = cmtStatList
                    For Each ck As DocumentComment In cmtList.Values
                        If m.DocId = ck.DocId Then
                            If Not m.DocCmtCmtList.ContainsKey(ck.CmtId) Then
                                m.DocCmtCmtList.Add(ck.CmtId, ck)
                            End If

                        End If
                    Next
                Next
            End If
        Next

    End Sub


    ''' <summary>
    ''' Called once per Segment-table row. Each row adds one segment id, with its text and path, to
    ''' the SegmentValue under key p, which is created on first use.
    ''' </summary>
    Private Shared Sub ParseSegment(ByVal dd As Document(), ByVal x As Manager, ByVal p As DownloadParameter)
        Dim origDocs As Document() = GetDocLst(dd, x.ValNum("docId"), p)
        Dim seg As SegmentValue

        For Each d As Document In origDocs
            If Not d.Values.ContainsKey(p) Then d.Values.Add(p, New SegmentValue)
            seg = d.Values(p)
            seg.Add(x.ValNum("sgtId"))
            seg.AddSgtInfo(x.ValNum("sgtId"), x.ValStr("sgtTxt"), x.ValStr("sgtPath"))
        Next

    End Sub

    ''' <summary>
    ''' With setEmpty, one CommentValue holding an empty comment is stored on every document that
    ''' requested Comment. Otherwise the row's comment goes only to documents with a matching DocId.
    ''' SetDownloadValue replaces the stored value, so when several rows share a docId, the last row
    ''' read wins.
    ''' </summary>
    Private Shared Sub ParseComment(ByVal dd As Document(), ByVal x As Manager, ByVal setEmpty As Boolean)
        Dim cmt As CommentValue = New CommentValue

        If setEmpty Then
            cmt.Comment = ""

            SetDownloadValue(GetDocLst(dd, -1, DownloadParameter.Comment), cmt)
        Else
            cmt.DocId = x.ValNum("docId")
            cmt.MemId = x.ValNum("memId")
            cmt.FamId = x.ValNum("famId")
            cmt.Comment = x.ValStr("cmt")
            cmt.UsrId = x.ValNum("usrId")
            cmt.UsrName = x.ValStr("usrnme")
            cmt.EMail = x.ValStr("email")
            cmt.LMod = x.ValDate("lmod")

            SetDownloadValue(GetDocLst(dd, cmt.DocId, DownloadParameter.Comment), cmt)
        End If
    End Sub

    Private Shared Sub ParseBiblio(ByVal dd As Document(), ByVal x As Manager)
        ' Built from the current row; it replaces any earlier biblio value on the matching
        ' documents.
        Dim bib As BiblioValue = New BiblioValue(x.ValDate("pubDat"), x.ValDate("filed"), x.ValNum("rs"), x.ValStr("priocc"), x.ValStr("priono"), x.ValStr("priokd"), x.ValDate("priofiled"))
        Dim origDocs As Document()
        Dim mem As SipPatentMember

        SetDownloadValue(GetDocLst(dd, x.ValNum("docId"), DownloadParameter.Biblio), bib)

        ' The row's priority data is also merged into the member with the row's docId in every
        ' document that requested and holds a family, whatever that document's own id.
        origDocs = GetDocLst(dd, -1, DownloadParameter.Family)

        For Each d As Document In origDocs
            If d.Values.ContainsKey(DownloadParameter.Family) Then
                Dim fam As FamilyValue = d.Values(DownloadParameter.Family)
                If fam.List.ContainsKey(x.ValNum("docId")) Then
                    mem = fam.List(x.ValNum("docId"))
                    ' An unset (default) date gives 0 from ToOADate and counts as empty, as does
                    ' the 1899-01-01 that ValDate gives for an empty field. Otherwise a member
                    ' takes a row's priority data only if that row has a date that is older than
                    ' the one it holds, or it holds an empty one.
                    If mem.PrioFiled.ToOADate = 0 Or (x.ValDate("priofiled") <> #1/1/1899# And (mem.PrioFiled = #1/1/1899# Or DateTime.Compare(mem.PrioFiled, x.ValDate("priofiled")) > 0)) Then
                        'assign to the priodate the oldest date which is not empty
                        mem.PrioFiled = x.ValDate("priofiled")
                        ' Country, number and kind code are taken from the same row as the date,
                        ' so the four priority fields stay consistent with one another. For
                        ' example, a member holding 2005-03-01 takes a row dated 2004-07-15, but
                        ' keeps its data when the row shows 2006-01-01.
                        mem.PrioCC = x.ValStr("Priocc")
                        mem.PrioAppNo = x.ValStr("Priono")
                        mem.PrioKD = x.ValStr("priokd")
                    End If
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Groups all Family rows by famId, then gives each document that requested Family every member
    ''' of the families it appears in. Within a family the first row for a docId wins, and later
    ''' duplicates are dropped.
    ''' </summary>
    Private Shared Sub ParseFamily(ByVal dd As Document(), ByVal x As Manager)
        Dim famDic As Dictionary(Of Integer, Dictionary(Of Long, SipPatentMember)) = New Dictionary(Of Integer, Dictionary(Of Long, SipPatentMember))
        Dim mem As SipPatentMember
        Dim origDocs As Document()

        ' Reads its table to EOF itself, because ParseDownloadResult does not loop over rows for
        ' Family.
        While Not x.EOF
            mem = New SipPatentMember(x.ValNum("memId"), x.ValNum("docId"), x.ValStr("cc"), x.ValStr("docNo"), x.ValStr("kd"))
            mem.FamId = x.ValNum("famId")
            mem.Filed = x.ValDate("filed")
            mem.Published = x.ValDate("pubDat")
            mem.LegalStatus = x.ValNum("rs")
            mem.AppCC = x.ValStr("appcc")
            mem.AppNo = x.ValStr("appno")
            mem.AppKD = x.ValStr("appkd")
            mem.Status = x.ValNum("memStat")

            If Not famDic.ContainsKey(mem.FamId) Then
                famDic.Add(mem.FamId, New Dictionary(Of Long, SipPatentMember))
            End If

            If Not famDic(mem.FamId).ContainsKey(mem.DocId) Then
                famDic(mem.FamId).Add(mem.DocId, mem)
            End If

            x.MoveNext()
        End While

        origDocs = GetDocLst(dd, -1, DownloadParameter.Family)


        ' A document is linked to a family when its own DocId is among that family's members. For
        ' example, document 42 found in family 7 with members 42, 43 and 44 receives all three,
        ' itself included; a document found in several families collects all their members in one
        ' FamilyValue.
        For Each famMemLst As Dictionary(Of Long, SipPatentMember) In famDic.Values
            For Each d As Document In origDocs
                If famMemLst.ContainsKey(d.DocId) Then
                    If Not d.Values.ContainsKey(DownloadParameter.Family) Then
                        d.Values.Add(DownloadParameter.Family, New FamilyValue)
                    End If
                    Dim fam As FamilyValue = d.Values(DownloadParameter.Family)
                    For Each mem In famMemLst.Values
                        fam.Add(mem.DocId, mem)
                    Next
                End If
            Next
        Next

    End Sub


    ''' <summary>
    ''' Rows from both the IPC and CPC tables land here (see GetTabls), so their ids collect in the
    ''' same IPCValue.
    ''' </summary>
    Private Shared Sub ParseIPC(ByVal dd As Document(), ByVal x As Manager)
        Dim origDocs As Document() = GetDocLst(dd, x.ValNum("docId"), DownloadParameter.IPC)
        Dim ipc As IPCValue

        For Each d As Document In origDocs
            If Not d.Values.ContainsKey(DownloadParameter.IPC) Then d.Values.Add(DownloadParameter.IPC, New IPCValue)

            ipc = d.Values(DownloadParameter.IPC)

            ipc.Add(x.ValNum("itId"))
        Next

    End Sub

    ''' <summary>
    ''' Applicant rows use the auId and ass columns; every other parameter uses the inventor columns
    ''' iuId and inv. Each row adds one id and name pair to the document's AppInvValue.
    ''' </summary>
    Private Shared Sub ParseAppInv(ByVal dd As Document(), ByVal x As Manager, ByVal p As DownloadParameter)
        Dim origDocs As Document()
        Dim idName As String = ""
        Dim valName As String = ""

        If p = DownloadParameter.Applicant Then
            idName = "auId"
            valName = "ass"
        Else
            idName = "iuId"
            valName = "inv"
        End If

        origDocs = GetDocLst(dd, x.ValNum("docId"), p)

        For Each d As Document In origDocs
            If Not d.Values.ContainsKey(p) Then d.Values.Add(p, New AppInvValue(p))

            Dim appInv As AppInvValue = d.Values(p)

            appInv.Add(x.ValNum(idName), x.ValStr(valName))
        Next

    End Sub

    ''' <summary>
    ''' With setEmpty, one empty FullTextValue is stored on every document that requested p.
    ''' Otherwise the row's text is cleaned up and stored, together with its origin fields, on the
    ''' documents with the row's docId.
    ''' </summary>
    Private Shared Sub ParseFullText(ByVal dd As Document(), ByVal x As Manager, ByVal p As DownloadParameter, ByVal setEmpty As Boolean)
        Dim ft As FullTextValue
        Dim valName As String = ""

        If setEmpty Then
            ft = New FullTextValue("", p)

            SetDownloadValue(GetDocLst(dd, -1, p), ft)
        Else
            ' valName is set only for the four text parameters, which are the only ones
            ' ParseResult passes in.
            Select Case p
                Case DownloadParameter.Title
                    valName = "title"
                Case DownloadParameter.Abstract
                    valName = "abst"
                Case DownloadParameter.Claims
                    valName = "clm"
                Case DownloadParameter.Description
                    valName = "dsc"
            End Select
            Dim fullTxt As String = x.Value(valName).Trim
            fullTxt = EntityConverter.Convert(fullTxt, True)
            ' <b> markers become line breaks before the remaining tags are removed, so those
            ' breaks survive the tag removal.
            fullTxt = fullTxt.Replace("<b>", Environment.NewLine)
            fullTxt = EntityConverter.RemoveXMLTags(fullTxt)

            ft = New FullTextValue(fullTxt, p)
            ft.OrgCC = x.ValStr("orgCC")
            ft.OrgDocNO = x.ValStr("orgDocNo")
            ft.OrgKD = x.ValStr("orgKd")
            ft.OrgLg = x.ValStr("orgLg")

            SetDownloadValue(GetDocLst(dd, x.ValNum("docId"), p), ft)
        End If

    End Sub

    ''' <summary>
    ''' Merges availability flags per language. The first row for a language creates the entry;
    ''' later rows for that language can only switch flags on, never off, and IsLight is taken from
    ''' the first row only. Every row also sets its language for all four text types, so the last
    ''' row read for a document decides it.
    ''' </summary>
    Private Shared Sub ParseTransStatus(ByVal dd As Document(), ByVal x As Manager)
        Dim origDocs As Document()

        If x.SetTable("TranslationStatus") Then
            While Not x.EOF
                origDocs = GetDocLst(dd, x.ValNum("docId"), DownloadParameter.Translation)
                For Each d As Document In origDocs
                    Dim lgSel As FullTextLGValue
                    Dim trans As TranslationValue
                    Dim lng As String
                    Dim avlTransStatus As TranslationValue.AvailableTranslationStatus
                    ' Both values are created on demand, so a document gets them even when no
                    ' FullTextLG row exists.
                    If Not d.Values.ContainsKey(DownloadParameter.FullTextLG) Then d.Values.Add(DownloadParameter.FullTextLG, New FullTextLGValue)
                    If Not d.Values.ContainsKey(DownloadParameter.Translation) Then d.Values.Add(DownloadParameter.Translation, New TranslationValue)

                    trans = d.Values(DownloadParameter.Translation)
                    lng = x.ValStr("lng")
                    If trans.AvailTransStatus.ContainsKey(lng) Then
                        avlTransStatus = trans.AvailTransStatus(lng)
                        If x.ValBool("title") And Not avlTransStatus.Title Then avlTransStatus.Title = True
                        If x.ValBool("abst") And Not avlTransStatus.Abst Then avlTransStatus.Abst = True
                        If x.ValBool("clm") And Not avlTransStatus.Clm Then avlTransStatus.Clm = True
                        If x.ValBool("dsc") And Not avlTransStatus.Dsc Then avlTransStatus.Dsc = True
                    Else
                        avlTransStatus = New TranslationValue.AvailableTranslationStatus
                        avlTransStatus.Lng = x.ValStr("lng")
                        avlTransStatus.Title = x.ValBool("title")
                        avlTransStatus.Abst = x.ValBool("abst")
                        avlTransStatus.Clm = x.ValBool("clm")
                        avlTransStatus.Dsc = x.ValBool("dsc")
                        avlTransStatus.IsLight = x.ValBool("light")
                        trans.AvailTransStatus.Add(avlTransStatus.Lng, avlTransStatus)
                    End If

                    lgSel = d.Values(DownloadParameter.FullTextLG)
                    lgSel.SetLg(TextType.Abstract, lng)
                    lgSel.SetLg(TextType.Claims, lng)
                    lgSel.SetLg(TextType.Title, lng)
                    lgSel.SetLg(TextType.Description, lng)
                Next

                x.MoveNext()
            End While
        End If
    End Sub


    ''' <summary>
    ''' Each TranslationText row appends one text set to every matching document. Nothing is merged
    ''' here, unlike the status rows, so two rows for the same language both stay in AvailTransText.
    ''' </summary>
    Private Shared Sub ParseTransText(ByVal dd As Document(), ByVal x As Manager)
        Dim param As DownloadParameter = DownloadParameter.Translation
        Dim origDocs As Document()

        If x.SetTable("TranslationText") Then
            While Not x.EOF
                origDocs = GetDocLst(dd, x.ValNum("docId"), param)
                For Each d As Document In origDocs
                    Dim trans As TranslationValue
                    Dim transText As TranslationValue.AvailableTranslationTexts
                    If Not d.Values.ContainsKey(DownloadParameter.FullTextLG) Then d.Values.Add(DownloadParameter.FullTextLG, New FullTextLGValue)
                    If Not d.Values.ContainsKey(DownloadParameter.Translation) Then d.Values.Add(DownloadParameter.Translation, New TranslationValue)

                    trans = d.Values(DownloadParameter.Translation)
                    transText = New TranslationValue.AvailableTranslationTexts
                    transText.Lng = x.ValStr("lng")
                    transText.Title = x.ValStr("title")
                    transText.Abst = x.ValStr("abst")
                    transText.Clm = x.ValStr("clm")
                    transText.Dsc = x.ValStr("dsc")
                    transText.IsLight = x.ValBool("light")
                    trans.AvailTransText.Add(transText)
                Next

                x.MoveNext()
            End While
        End If
    End Sub

    ''' <summary>
    ''' Records the language of one text type per row. The FullTextValue for that type is tagged as
    ''' well, but only if it has already been stored on the document.
    ''' </summary>
    Private Shared Sub ParseFullTextLG(ByVal dd As Document(), ByVal x As Manager, ByVal p As DownloadParameter)
        Dim origDocs As Document() = GetDocLst(dd, x.ValNum("docId"), p)
        Dim fltLG As FullTextLGValue
        Dim t As TextType
        Dim par As DownloadParameter
        Dim ft As FullTextValue

        For Each d As Document In origDocs
            If Not d.Values.ContainsKey(DownloadParameter.FullTextLG) Then d.Values.Add(DownloadParameter.FullTextLG, New FullTextLGValue)

            fltLG = d.Values(DownloadParameter.FullTextLG)

            ' The numeric t column is converted to TextType implicitly.
            t = x.ValNum("t")
            fltLG.SetLg(t, x.ValStr("lg"))

            par = GetParFromTextType(t)

            If d.Values.ContainsKey(par) Then
                ft = d.Values(par)
                ft.SetLg(x.ValStr("lg"))
            End If

        Next

    End Sub

    ''' <summary>
    ''' Decodes the base64 image column and stores the picture as the Image value of the documents
    ''' with the row's docId, replacing any earlier one.
    ''' </summary>
    Private Shared Sub ParseImage(ByVal dd As Document(), ByVal x As Manager)
        Dim i As Image = IxsaLix.Imaging.Graphics.ImageFromBase64(x.ValStr("image"))
        Dim imgV As ImageValue = New ImageValue(i)

        SetDownloadValue(GetDocLst(dd, x.ValNum("docId"), DownloadParameter.Image), imgV)
    End Sub

    ''' <summary>
    ''' Fetches the user's comments for every document in dd from the comment service, then passes
    ''' each row of its Comment table to ParseComment, which filters by docId and by the Comment
    ''' request flag. A reply without a Comment table leaves comments unchanged.
    ''' </summary>
    Private Shared Sub LoadCommentIntern(ByVal dd As Document(), ByVal usrId As Long)
        Dim lst As List(Of Long) = New List(Of Long)
        Dim cmtXml As String
        Dim cmt As ServerFamComment = New ServerFamComment
        Dim x As Manager

        For Each d As Document In dd
            lst.Add(d.DocId)
        Next

        cmtXml = cmt.GetCommentList(usrId, lst.ToArray)
        x = New Manager(cmtXml)

        If x.SetTable("Comment") Then
            While Not x.EOF
                ParseComment(dd, x, False)

                x.MoveNext()
            End While
        End If

    End Sub

    ''' <summary>
    ''' Stores val under its own Parameter key on each document, replacing any earlier value; all
    ''' the documents passed in share the same instance.
    ''' </summary>
    Private Shared Sub SetDownloadValue(ByVal dd As Document(), ByVal val As DownloadValue)
        For Each d As Document In dd
            If d.Values.ContainsKey(val.Parameter) Then
                d.Values(val.Parameter) = val
            Else
                d.Values.Add(val.Parameter, val)
            End If
        Next
    End Sub

    ''' <summary>
    ''' docId -1 means any id. A document qualifies only when every bit of p is set in its Parameter
    ''' flags; for example, Parameter 6 matches p 2 or 4 but not 8.
    ''' </summary>
    Private Shared Function GetDocLst(ByVal dd As Document(), ByVal docId As Long, ByVal p As DownloadParameter) As Document()
        Dim lst As List(Of Document) = New List(Of Document)

        For Each d As Document In dd
            If docId = -1 Or d.DocId = docId Then
                If (d.Parameter And p) = p Then
                    lst.Add(d)
                End If
            End If
        Next

        Return lst.ToArray
    End Function

    Private Shared Function GetParFromTextType(ByVal t As TextType) As DownloadParameter
        If t = TextType.Title Then
            Return DownloadParameter.Title
        ElseIf t = TextType.Abstract Then
            Return DownloadParameter.Abstract
        ElseIf t = TextType.Claims Then
            Return DownloadParameter.Claims
        ElseIf t = TextType.Description Then
            Return DownloadParameter.Description
        Else
            ' Any other TextType gives Nothing, which is the enum's zero value.
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Maps a single flag to the reply tables read for it; a flag that is not listed gets an empty
    ''' array.
    ''' </summary>
    Private Shared Function GetTabls(ByVal p As DownloadParameter) As String()
        Dim tbls As String() = New String() {}

        Select Case p
            Case DownloadParameter.Image
                tbls = New String() {"Image"}
            Case DownloadParameter.Title
                tbls = New String() {"Title"}
            Case DownloadParameter.Abstract
                tbls = New String() {"Abstract"}
            Case DownloadParameter.Claims
                tbls = New String() {"Claims"}
            Case DownloadParameter.Description
                tbls = New String() {"Description"}
            Case DownloadParameter.Applicant
                tbls = New String() {"Applicant"}
            Case DownloadParameter.Inventor
                tbls = New String() {"Inventor"}
            Case DownloadParameter.IPC
                tbls = New String() {"IPC", "CPC"}
            Case DownloadParameter.Family
                tbls = New String() {"Family"}
            Case DownloadParameter.Biblio
                tbls = New String() {"Biblio"}
            Case DownloadParameter.Comment
                tbls = New String() {"Comment"}
            Case DownloadParameter.Segment
                tbls = New String() {"Segment"}
            Case DownloadParameter.SegmentAssignment
                tbls = New String() {"Segment"}
            Case DownloadParameter.DocCmtStat
                tbls = New String() {"DocCmtStat"}
            Case DownloadParameter.AddFldVal
                tbls = New String() {"AddFldVal"}
            Case DownloadParameter.FullTextLG
                tbls = New String() {"FullTextLG"}
            Case DownloadParameter.DocumentLink
                tbls = New String() {"DocumentLink"}
            Case DownloadParameter.Translation
                ' The outer check for Translation uses TranslationText; the status table is
                ' selected inside ParseTransStatus.
                tbls = New String() {"TranslationText"}
        End Select

        Return tbls
    End Function

End Class
