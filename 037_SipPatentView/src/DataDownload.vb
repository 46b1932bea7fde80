''' <summary>
''' Requests patent document data from an asynchronous download component and turns each reply into
''' typed events for the view. Every public Download method combines DownloadParameter flags, wraps
''' them with the document and member ids in a private DownloadDocument, and passes it to
''' DownloadAsync. When the component raises DownloadReady, only the first returned document is
''' parsed. A fixed chain of checks raises one event per section group, but only when that group was
''' both requested and returned. The CompleteDownload flag set by DownloadComplete comes back on the
''' document: handlers pass its negation as updateRtf, and CompleteDownloadReady is raised after all
''' section events.
''' </summary>
Public Class DataDownload

#Region "objects"

    ''' <summary>
    ''' Declared WithEvents so DownloadReady can be handled through a Handles clause; this single
    ''' instance carries every request the class makes.
    ''' </summary>
    Private WithEvents meDataDownoad As DocDataDownload.Itf

#End Region ' objects

#Region "constructor"

    Public Sub New()
        meDataDownoad = New DocDataDownload.Itf
        ' Init runs with the global user before any DownloadAsync call, so an instance is ready
        ' for requests as soon as it is constructed.
        meDataDownoad.Init(GlobMain.Glob.User)
    End Sub

#End Region ' constructor

#Region "data get"

    ''' <summary>
    ''' Requests the four text sections and Translation, adding FullTextLG only when withLG is True.
    ''' For example, withLG False gives Title Or Abstract Or Claims Or Description Or Translation.
    ''' inLng is passed to the component and returns as requestedLng in FullTextReady.
    ''' </summary>
    Public Sub DownloadFullText(docId As Long, memId As Long, inLng As String, withLG As Boolean)
        Dim par As DocDataDownload.DownloadParameter

        par = DocDataDownload.DownloadParameter.Title _
            Or DocDataDownload.DownloadParameter.[Abstract] _
            Or DocDataDownload.DownloadParameter.Claims _
            Or DocDataDownload.DownloadParameter.Description

        If withLG Then
            par = par Or DocDataDownload.DownloadParameter.FullTextLG
        End If

        ' Translation is always added, so CheckForFullText can fill the available-translation
        ' collections whenever text arrives.
        par = par Or DocDataDownload.DownloadParameter.Translation

        meDataDownoad.DownloadAsync(New DownloadDocument(docId, memId, par), inLng)
    End Sub

    ''' <summary>
    ''' Requests only the comment; CheckForComment raises CommentReady even when the reply holds no
    ''' comment value.
    ''' </summary>
    Public Sub DownloadComment(docId As Long, memId As Long)
        Dim par As DocDataDownload.DownloadParameter

        par = DocDataDownload.DownloadParameter.Comment

        meDataDownoad.DownloadAsync(New DownloadDocument(docId, memId, par))
    End Sub

    ''' <summary>
    ''' One request covering several sections; the single reply can raise AppInvIpcReady,
    ''' BiblioReady, ImageReady and CommentReady in that order.
    ''' </summary>
    Public Sub DownloadBibAppInvIPCImgCmt(docId As Long, memId As Long)
        Dim par As DocDataDownload.DownloadParameter

        par = DocDataDownload.DownloadParameter.Biblio _
            Or DocDataDownload.DownloadParameter.Applicant _
            Or DocDataDownload.DownloadParameter.Inventor _
            Or DocDataDownload.DownloadParameter.IPC _
            Or DocDataDownload.DownloadParameter.Image _
            Or DocDataDownload.DownloadParameter.Comment

        meDataDownoad.DownloadAsync(New DownloadDocument(docId, memId, par))
    End Sub

    ''' <summary>
    ''' Of these flags, only Family has a check in ParseDownload, so FamilyReady is the only section
    ''' event this request can produce here.
    ''' </summary>
    Public Sub DownloadFamDocCmtAddFld(docId As Long, memId As Long)
        Dim par As DocDataDownload.DownloadParameter

        par = DocDataDownload.DownloadParameter.Family _
            Or DocDataDownload.DownloadParameter.DocCmtStat _
            Or DocDataDownload.DownloadParameter.AddFldVal _
            Or DocDataDownload.DownloadParameter.DocCmtStat

        meDataDownoad.DownloadAsync(New DownloadDocument(docId, memId, par))
    End Sub

    ''' <summary>
    ''' Requests every non-text section except Image, FullTextLG and Translation; no language is
    ''' passed to DownloadAsync.
    ''' </summary>
    Public Sub DownloadRest(docId As Long, memId As Long)
        Dim par As DocDataDownload.DownloadParameter

        par = DocDataDownload.DownloadParameter.Biblio _
            Or DocDataDownload.DownloadParameter.Applicant _
            Or DocDataDownload.DownloadParameter.Inventor _
            Or DocDataDownload.DownloadParameter.IPC _
            Or DocDataDownload.DownloadParameter.AddFldVal _
            Or DocDataDownload.DownloadParameter.Family _
            Or DocDataDownload.DownloadParameter.Comment _
            Or DocDataDownload.DownloadParameter.DocCmtStat

        meDataDownoad.DownloadAsync(New DownloadDocument(docId, memId, par))
    End Sub

    Public Sub DownloadImage(docId As Long, memId As Long)
        meDataDownoad.DownloadAsync(New DownloadDocument(docId, memId, DocDataDownload.DownloadParameter.Image))
    End Sub

    ''' <summary>
    ''' Requests text, metadata, family, LG and translation together, plus Image when bWithImage is
    ''' True. The request is marked complete, so section handlers pass updateRtf False, and
    ''' CompleteDownloadReady follows them.
    ''' </summary>
    Public Sub DownloadComplete(docId As Long, memId As Long, inLng As String, bWithImage As Boolean)
        Dim par As DocDataDownload.DownloadParameter
        Dim isCompleteDownload As Boolean

        par = DocDataDownload.DownloadParameter.Title _
            Or DocDataDownload.DownloadParameter.[Abstract] _
            Or DocDataDownload.DownloadParameter.Claims _
            Or DocDataDownload.DownloadParameter.Comment _
            Or DocDataDownload.DownloadParameter.Applicant _
            Or DocDataDownload.DownloadParameter.Inventor _
            Or DocDataDownload.DownloadParameter.IPC _
            Or DocDataDownload.DownloadParameter.Family _
            Or DocDataDownload.DownloadParameter.Description _
            Or DocDataDownload.DownloadParameter.Biblio _
            Or DocDataDownload.DownloadParameter.DocCmtStat _
            Or DocDataDownload.DownloadParameter.AddFldVal _
            Or DocDataDownload.DownloadParameter.DocCmtStat _
            Or DocDataDownload.DownloadParameter.FullTextLG _
            Or DocDataDownload.DownloadParameter.Translation

        If bWithImage Then
            par = par Or DocDataDownload.DownloadParameter.Image
        End If

        ' Only this method uses the four-argument constructor; the other requests keep the default
        ' False.
        isCompleteDownload = True
        meDataDownoad.DownloadAsync(New DownloadDocument(docId, memId, par, isCompleteDownload), inLng)
    End Sub

    ''' <summary>
    ''' Document subclass that carries CompleteDownload through the round trip. ParseDownload takes
    ''' this type, so each document returned in DownloadReady must actually be a DownloadDocument,
    ''' or the conversion fails at run time.
    ''' </summary>
    Private Class DownloadDocument
        Inherits DocDataDownload.Document
        Public CompleteDownload As Boolean = False

        Public Sub New(inDocId As Long, inMemId As Long, inPar As DocDataDownload.DownloadParameter)
            MyBase.New(inDocId, inMemId, inPar)
        End Sub

        Public Sub New(inDocId As Long, inMemId As Long, inPar As DocDataDownload.DownloadParameter, isCompleteDownload As Boolean)
            MyBase.New(inDocId, inMemId, inPar)
            CompleteDownload = isCompleteDownload
        End Sub
    End Class

#End Region ' data get

#Region "result from server"

    ''' <summary>
    ''' Each request here sends exactly one document, so only dd(0) is parsed; an empty array raises
    ''' no events at all.
    ''' </summary>
    Private Sub meDataDownoad_DownloadReady(dd() As DocDataDownload.Document, requestedLng As String) Handles meDataDownoad.DownloadReady
        If dd.Length > 0 Then
            ParseDownload(dd(0), requestedLng)
        End If
    End Sub

    ''' <summary>
    ''' The order of the checks sets the order of the events, since each one is raised synchronously
    ''' within this call.
    ''' </summary>
    Private Sub ParseDownload(d As DownloadDocument, requestedLng As String)

        ' welche daten haben wir bekommen, für welches dokument

        CheckForFullText(d, requestedLng)
        CheckForComment(d)
        CheckForAppInvIpc(d)
        CheckForBiblio(d)
        CheckForImage(d)
        CheckForFamily(d)
        CheckForLG(d)

        ' Raised after every section check, so a subscriber can treat it as the end of all events
        ' for a complete download.
        If d.CompleteDownload Then
            RaiseEvent CompleteDownloadReady()
        End If
    End Sub

    Private Sub CheckForLG(doc As DownloadDocument)
        Dim par As DocDataDownload.DownloadParameter

        par = DocDataDownload.DownloadParameter.FullTextLG

        ' Every check uses this test: the bit must be set in the requested Parameter and the key
        ' must exist in Values. For example, with Parameter = Image Or Comment, Parameter And
        ' FullTextLG is 0, so the check is skipped.
        If (doc.Parameter And par) = par And doc.Values.ContainsKey(par) Then
            Dim lgv As DocDataDownload.FullTextLGValue = doc.Values(par)
            RaiseEvent FullTextLGReady(lgv.LgList)
        End If
    End Sub

    Private Sub CheckForFamily(doc As DownloadDocument)
        Dim par As DocDataDownload.DownloadParameter

        par = DocDataDownload.DownloadParameter.Family

        If (doc.Parameter And par) = par And doc.Values.ContainsKey(par) Then
            Dim famVal As DocDataDownload.FamilyValue = doc.Values(par)
            ' updateRtf is False during a complete download and True for any targeted request that
            ' includes Family.
            RaiseEvent FamilyReady(famVal.List, Not doc.CompleteDownload)
        End If
    End Sub

    Private Sub CheckForImage(doc As DownloadDocument)
        Dim par As DocDataDownload.DownloadParameter

        par = DocDataDownload.DownloadParameter.Image

        If (doc.Parameter And par) = par And doc.Values.ContainsKey(par) Then
            Dim imgVal As DocDataDownload.ImageValue = doc.Values(par)
            RaiseEvent ImageReady(imgVal.Image)
        End If
    End Sub

    Private Sub CheckForBiblio(doc As DownloadDocument)
        Dim par As DocDataDownload.DownloadParameter

        par = DocDataDownload.DownloadParameter.Biblio

        If (doc.Parameter And par) = par And doc.Values.ContainsKey(par) Then

            ' The raw value from Values is passed to an event typed as BiblioValue and is
            ' converted implicitly.
            RaiseEvent BiblioReady(doc.Values(par))

        End If
    End Sub


    ''' <summary>
    ''' Combines three sections into one event. A section that was not requested or not returned
    ''' keeps its empty default. For example, if only Applicant came back, the event still fires,
    ''' with empty inventor and IPC collections.
    ''' </summary>
    Private Sub CheckForAppInvIpc(doc As DownloadDocument)
        Dim par() As DocDataDownload.DownloadParameter
        Dim applst As Dictionary(Of Long, String), invlst As Dictionary(Of Long, String)
        Dim ipclst As List(Of Long)
        Dim doit As Boolean

        par = {DocDataDownload.DownloadParameter.Applicant,
               DocDataDownload.DownloadParameter.Inventor,
               DocDataDownload.DownloadParameter.IPC}

        applst = New Dictionary(Of Long, String)
        invlst = New Dictionary(Of Long, String)
        ipclst = New List(Of Long)
        doit = False

        For Each p In par

            ' doit turns True as soon as any one of the three sections is present; the event is
            ' raised once, after the loop.
            If (doc.Parameter And p) = p And doc.Values.ContainsKey(p) Then
                If p = DocDataDownload.DownloadParameter.Applicant Then
                    applst = CType(doc.Values(p), DocDataDownload.AppInvValue).List
                ElseIf p = DocDataDownload.DownloadParameter.Inventor Then
                    invlst = CType(doc.Values(p), DocDataDownload.AppInvValue).List
                ElseIf p = DocDataDownload.DownloadParameter.IPC Then
                    ipclst = CType(doc.Values(p), DocDataDownload.IPCValue).List
                End If

                doit = True
            End If
        Next

        If doit Then
            RaiseEvent AppInvIpcReady(applst, invlst, ipclst)
        End If

    End Sub

    Private Sub CheckForComment(doc As DownloadDocument)
        Dim par As DocDataDownload.DownloadParameter

        par = DocDataDownload.DownloadParameter.Comment

        ' Unlike the other checks, a requested but missing comment still raises CommentReady, with
        ' a new CommentValue holding the DocId and empty text.
        If (doc.Parameter And par) = par Then

            If doc.Values.ContainsKey(par) Then
                Debug.Print("comment found")

                RaiseEvent CommentReady(doc.Values(par), Not doc.CompleteDownload)
            Else

                Dim co As DocDataDownload.CommentValue

                Debug.Print("!!no comment found")

                co = New DocDataDownload.CommentValue
                co.DocId = doc.DocId
                co.Comment = ""

                RaiseEvent CommentReady(co, Not doc.CompleteDownload)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Collects title, abstract, claims and description into separate strings, plus their original
    ''' languages and source numbers. Sections that are absent stay empty strings, and the title has
    ''' no source number.
    ''' </summary>
    Private Sub CheckForFullText(doc As DownloadDocument, requestedLng As String)
        Dim par() As DocDataDownload.DownloadParameter
        Dim t As String, tLg As String
        Dim a As String, aLg As String
        Dim c As String, cLg As String
        Dim d As String, dLg As String
        Dim aOrgDocNo As String
        Dim cOrgDocNo As String, dOrgDocNo As String
        Dim doit As Boolean
        Dim availTrans As Dictionary(Of String, DocDataDownload.TranslationValue.AvailableTranslationStatus)
        Dim availTransText As List(Of DocDataDownload.TranslationValue.AvailableTranslationTexts)

        par = {DocDataDownload.DownloadParameter.Title,
               DocDataDownload.DownloadParameter.[Abstract],
               DocDataDownload.DownloadParameter.Claims,
               DocDataDownload.DownloadParameter.Description}
        doit = False

        availTrans = New Dictionary(Of String, DocDataDownload.TranslationValue.AvailableTranslationStatus)
        availTransText = New List(Of DocDataDownload.TranslationValue.AvailableTranslationTexts)

        t = ""
        a = ""
        c = ""
        d = ""
        tLg = ""
        aLg = ""
        cLg = ""
        dLg = ""
        aOrgDocNo = ""
        cOrgDocNo = ""
        dOrgDocNo = ""

        For Each p In par

            If (doc.Parameter And p) = p And doc.Values.ContainsKey(p) Then
                Dim ftv As DocDataDownload.FullTextValue, ft As String

                ftv = doc.Values(p)
                ' Builds the source number as "CC DOCNO KD", trimmed and uppercased; for example
                ' "ep", "1234567", "a1" gives "EP 1234567 A1". When all three parts are empty, the
                ' result is "".
                ft = (ftv.OrgCC & " " & ftv.OrgDocNO & " " & ftv.OrgKD).Trim.ToUpper

                If p = DocDataDownload.DownloadParameter.Title Then
                    t = ftv.Text
                    tLg = ftv.OrgLg
                End If

                If p = DocDataDownload.DownloadParameter.[Abstract] Then
                    a = ftv.Text
                    aLg = ftv.OrgLg
                    aOrgDocNo = ft
                End If

                If p = DocDataDownload.DownloadParameter.Claims Then
                    c = ftv.Text
                    cLg = ftv.OrgLg
                    cOrgDocNo = ft
                End If

                If p = DocDataDownload.DownloadParameter.Description Then
                    d = ftv.Text
                    dLg = ftv.OrgLg
                    dOrgDocNo = ft
                End If

                ' Translation data is read only inside the loop, so it is ignored unless at least
                ' one text section came back. It is re-read for each present section and yields
                ' the same value each time.
                If doc.Values.ContainsKey(DocDataDownload.DownloadParameter.Translation) Then
                    Dim trs As DocDataDownload.TranslationValue

                    trs = doc.Values(DocDataDownload.DownloadParameter.Translation)

                    availTrans = trs.AvailTransStatus
                    availTransText = trs.AvailTransText
                End If

                doit = True
            End If
        Next

        If doit Then
            ' Raised once, after all four sections are gathered; requestedLng echoes the inLng
            ' given to the download method.
            RaiseEvent FullTextReady(t, a, c, d, tLg, aLg, cLg, dLg, aOrgDocNo, cOrgDocNo, dOrgDocNo, availTrans, availTransText, requestedLng, Not doc.CompleteDownload)
        End If
    End Sub

#End Region ' result from server

#Region "Events"

    Event AppInvIpcReady(appLst As Dictionary(Of Long, String), invLst As Dictionary(Of Long, String), ipcLst As List(Of Long))
    ''' <summary>
    ''' Order of the arguments: four texts, their four languages, the source numbers for abstract,
    ''' claims and description, the translation data, the requested language, and updateRtf.
    ''' </summary>
    Event FullTextReady(t As String, a As String, c As String, d As String, tLg As String, aLg As String,
                   cLg As String, dLg As String, orgDocNoA As String, orgDocNoC As String, orgDocNoD As String,
                   availTrans As Dictionary(Of String, DocDataDownload.TranslationValue.AvailableTranslationStatus),
                   availTransText As List(Of DocDataDownload.TranslationValue.AvailableTranslationTexts),
                   requestedLng As String,
                   updateRtf As Boolean)
    Event CommentReady(c As DocDataDownload.CommentValue, updateRtf As Boolean)
    Event BiblioReady(b As DocDataDownload.BiblioValue)
    Event ImageReady(img As Image)
    Event FamilyReady(patLst As Dictionary(Of Long, SipServerComm.SipPatentMember), updateRtf As Boolean)
    ''' <summary>
    ''' Lists from FullTextLG are keyed by text type; this event is only raised when FullTextLG was
    ''' requested and returned.
    ''' </summary>
    Event FullTextLGReady(lgList As Dictionary(Of DocDataDownload.TextType, List(Of String)))
    Event CompleteDownloadReady()

#End Region ' Events

End Class
