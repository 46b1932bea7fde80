' Drives one patent document view. Start stores the document, its family dictionary and the
' full-text container, then THREAD_Start runs on a new thread: it clears the view, shows the
' values already in the ViewParameter, asks DataDownload for the rest and starts the figure
' download. Results come back through the DataDownload, ImageDownload and Translation event
' handlers, which update meFamily and meFullText and pass changes on. Every change for the view,
' and every read of a control's text, goes out through DoRaiseEvent as a ViewEvent naming the
' target control. Start must run before SwitchPatent, the public Load methods or DownloadPDF, and
' after Cancel no further events are raised.
Imports SipServerComm
Imports SipImageDownload
Imports IxsaLix.Threading
Imports IxsaLix.Diagnostics
Imports SipPatentView.FullTextInfo
Imports DocDataDownload

''' <summary>
''' Each instance carries an integer ID given at construction, which SwitchPatent can replace.
''' </summary>
Public Class ViewHandler
    ''' <summary>
    ''' The single outlet to the host: v holds the data and the control name, and t says how to read
    ''' it. For EventType.GetText the handler writes its answer back into v.
    ''' </summary>
    Public Event ViewEvent(sender As Object, v As EventValue, t As EventType)

    ''' <summary>
    ''' Created once and reused for every document; its results arrive through the meDataDownload_
    ''' handlers below.
    ''' </summary>
    Private WithEvents meDataDownload As New DataDownload
    ''' <summary>
    ''' Both ImageDownload fields stay Nothing until the first Start, which is why Cancel checks
    ''' them before use. Start replaces them for each document, and WithEvents rewires the handlers
    ''' to the new objects.
    ''' </summary>
    Private WithEvents meImageDownload As ImageDownload = Nothing
    Private WithEvents mePDFDownload As ImageDownload = Nothing

    ''' <summary>
    ''' Read when the family table is rebuilt after a download; this class never changes them, so
    ''' the host sets them, for example after a column header click.
    ''' </summary>
    Public LastSortCol As Column = Column.Doc
    Public LastSortDirection As SortOrder = SortOrder.Ascending

    ''' <summary>
    ''' Counts pages received since the last Start and is used as the page index sent to the view,
    ''' in place of the page number the download reports.
    ''' </summary>
    Private meImageCount As Integer = 0
    ''' <summary>
    ''' Keyed by DocId. It is the caller's dictionary object, so the Clear and Add calls here also
    ''' change the caller's copy.
    ''' </summary>
    Private meFamily As Dictionary(Of Long, SipPatentMember) = Nothing
    Private meDocId As Int64 = 0

    ''' <summary>
    ''' THREAD_Start only loads when MayHandle(500) on this handler returns True.
    ''' </summary>
    Private meClickHandler As IxsaLix.Threading.MultipleCallHandler = Nothing

    Private meViewParameter As SipPatentView.ViewParameter = Nothing
    Private meFullText As SipPatentView.FullTextInfo = Nothing
    ''' <summary>
    ''' Set to True only by Cancel and never reset, so a cancelled instance raises no more events.
    ''' </summary>
    Private meIsCancelled As Boolean = False
    Private WithEvents meTranslation As New Translation()
    Private meID As Integer = 0

    Public Sub New(inID As Integer)
        meID = inID
    End Sub

    Public ReadOnly Property ID() As Integer
        Get
            Return meID
        End Get
    End Property

    ''' <summary>
    ''' Shows another member of the loaded family with the stored view parameter, full text, family
    ''' and click handler. The translation is cancelled and replaced, and WithEvents moves
    ''' GotTranslation to the new object. If inDocId is not in meFamily, only the ID and the
    ''' translation change. Start must have run first, or meFamily is Nothing.
    ''' </summary>
    Public Sub SwitchPatent(inDocId As Long, ByRef inMemId As Long, newID As Integer)
        meID = newID
        meTranslation.Cancel()
        meTranslation = New Translation()
        If meFamily.ContainsKey(inDocId) Then
            meDocId = inDocId
            ' vp and meViewParameter are now the same object, so Start always sees the same FamId,
            ' rebuilds the family table for the new meDocId and keeps the family text.
            meViewParameter.Patent = meFamily(meDocId)
            Start(meViewParameter, meFullText, meFamily, meClickHandler, inMemId, False)
        End If
    End Sub

    'the method receives the data that has to be viewed from the ViewParameters
    Public Sub Start(vp As ViewParameter, inFullText As FullTextInfo, inFamily As Dictionary(Of Long, SipPatentMember), inClickHandler As MultipleCallHandler, ByRef inMemId As Long, bClearFam As Boolean)
        Dim sameFam As Boolean = False
        'if it is the same family
        If meViewParameter Is Nothing = False And vp Is Nothing = False Then
            If vp.Patent.FamId = meViewParameter.Patent.FamId Then
                'when switching in the same family, the FamilyRTFTable is rebuilt, but the description, claim, assigne and classification informations are already correct 
                Dim famTab As New FamilyRTFTable()
                ' meDocId, meFamily and meFullText still hold the previous values here. Only
                ' SwitchPatent has already set meDocId to the new document. The table is sorted by
                ' document, ascending, not by LastSortCol.
                meFullText.SetText(famTab.CreateRTF(meDocId, meFamily, Column.Doc, SortOrder.Ascending), FullTextType.Family)
                sameFam = True
            End If
        End If

        meImageCount = 0
        ' The figure and PDF downloads are separate objects built from the same CC, DocNo and KD,
        ' so cancelling or replacing one does not touch the other.
        meImageDownload = New ImageDownload(vp.Patent.CC, vp.Patent.DocNo, vp.Patent.KD)
        mePDFDownload = New ImageDownload(vp.Patent.CC, vp.Patent.DocNo, vp.Patent.KD)
        meClickHandler = inClickHandler
        meViewParameter = vp
        meViewParameter.IsSameFam = sameFam
        meFullText = inFullText
        meDocId = vp.Patent.DocId
        ' Returned through the ByRef parameter so the caller learns the member id of the displayed
        ' patent.
        inMemId = vp.Patent.MemId 'memid is returned

        'link the family table and the info wich is read by the ViewParameters
        meFamily = inFamily
        ' Clearing also empties the caller's dictionary. Only the current member is then added
        ' back, and FamilyReady refills the rest.
        If bClearFam = True Then meFamily.Clear()
        ' The current member must be in meFamily, because BiblioReady, FullTextReady and
        ' UpdateFamilyTable look it up by meDocId.
        If meFamily.ContainsKey(meDocId) = False Then
            meFamily.Add(meDocId, vp.Patent)
        End If

        ' The loading runs off the calling thread, with vp passed as the thread's state object.
        ' Events raised from there and from the download handlers reach the host on non-UI
        ' threads.
        Dim t As New Threading.Thread(AddressOf THREAD_Start)
        t.Name = "ViewhandlerStart"
        t.Start(vp)
    End Sub

    Private Sub THREAD_Start(vp As ViewParameter)
        Try
            ' This exits before anything is cleared, so a refused call leaves the view as it was.
            If meClickHandler.MayHandle(500) = False Then Exit Sub
            ' The order matters. Clearing first keeps stale controls from the previous patent from
            ' showing, the cached values are shown before the slower server requests, and the
            ' figures load last.
            Clear(vp.IsSameFam)
            InitAvailableValues(vp)
            LoadInfoFromServer(vp) 'load the missing informations from the server
            LoadImages(vp.Patent)
            LoadDocCmtStatus()
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try
    End Sub

    'DocDataDownload of the translation
    Public Sub DownloadTranslation(targetLng As String, getTitle As Boolean, getAbst As Boolean, getClm As Boolean, getDsc As Boolean, doc As String)
        ' Always uses the current patent's DocId. The texts arrive later in
        ' meTranslation_GotTranslation with the same get flags.
        meTranslation.StartDownloadTranslation(meViewParameter.Patent.DocId, targetLng, getTitle, getAbst, getClm, getDsc, doc)
    End Sub

    Private Sub meTranslation_GotTranslation(docTrans As DocumentTranslation, getTitle As Boolean, getAbst As Boolean, getClm As Boolean, getDsc As Boolean) Handles meTranslation.GotTranslation
        ' On failure the full text is left untouched, but the status event below is still raised
        ' with the error message.
        If docTrans.Status = True Then
            ' The machine-translation label text takes the place of a source document number for
            ' each translated part.
            Dim translatedLG As String = LngSelect.ExtendedInterface.MachineTranslation

            'Replace the \n newline characters with the \r ASCII character. The word wrap of our full text control allocates new paragraph on this position. 
            docTrans.Title = docTrans.Title.Replace(vbLf, vbCr)
            docTrans.Abstract = docTrans.Abstract.Replace(vbLf, vbCr)
            docTrans.Claims = docTrans.Claims.Replace(vbLf, vbCr)
            docTrans.Description = docTrans.Description.Replace(vbLf, vbCr)

            'only texts that came back from the server replace the current ones
            If getTitle = True AndAlso docTrans.Title.Length > 0 Then
                meFullText.SetText(docTrans.Title, translatedLG, FullTextType.Title)
            End If
            If getAbst = True AndAlso docTrans.Abstract.Length > 0 Then
                meFullText.SetText(docTrans.Abstract, translatedLG, FullTextType.Abstract)
            End If
            If getClm = True AndAlso docTrans.Claims.Length > 0 Then
                meFullText.SetText(docTrans.Claims, translatedLG, FullTextType.Claims)
            End If
            If getDsc = True AndAlso docTrans.Description.Length > 0 Then
                meFullText.SetText(docTrans.Description, translatedLG, FullTextType.Description)
            End If
            ' The view is updated once, after all requested parts are set.
            SetFullText(meFullText)
        End If
        DoRaiseEvent(New SetTransStatusValue(docTrans.Status, docTrans.ErrMsg, docTrans.Doc), EventType.SetTransStatus)
    End Sub

    Private Sub LoadImages(pat As SipPatentMember)
        meImageDownload.StartDownloadFigures()
    End Sub

    Private Sub LoadInfoFromServer(vp As ViewParameter)
        ' The final argument asks for the image only when the ViewParameter has none, so a preview
        ' already passed in is not downloaded again.
        meDataDownload.DownloadComplete(vp.Patent.DocId, vp.Patent.MemId, INavOptions.ExtendedInterface.Default.ViewerLanguage, vp.IsImageVailable = False)
    End Sub

    ''' <summary>
    ''' These public reloads use meDocId and meViewParameter from the last Start, so Start must have
    ''' run.
    ''' </summary>
    Public Sub LoadFamilyFromServer()
        meDataDownload.DownloadFamDocCmtAddFld(meDocId, meViewParameter.Patent.MemId)
    End Sub

    Public Sub LoadCommentFromServer()
        meDataDownload.DownloadComment(meDocId, meViewParameter.Patent.MemId)
    End Sub

    Public Sub LoadFullTextFromServer(ftLg As String, loadAvailableLG As Boolean)
        meDataDownload.DownloadFullText(meDocId, meViewParameter.Patent.MemId, ftLg, loadAvailableLG)
    End Sub

    'Load the infos that where put directly into the DocInfo with the url
    Private Sub InitAvailableValues(vp As ViewParameter)
        ' Everything here comes from the ViewParameter, and no server call has been made yet.
        InitFullText(vp)
        SetFullText(meFullText)

        If vp.Image Is Nothing = False Then
            ' Page 0 with page count -1 marks the single preview image; meDataDownload_ImageReady
            ' uses the same values.
            SetImage(IxsaLix.Imaging.Graphics.ImageToByte(vp.Image), 0, -1)
        End If

        SetMemStat(vp.Patent)
        SetDocNo("txtDocNo", vp.Patent)
        ' Inventor and applicant arrive here as single strings, so each list gets one entry with
        ' key -1 until AppInvIpcReady sends the full lists.
        SetListControl("lstInventor", vp.Patent.Inventor)
        SetListControl("lstApplicant", vp.Patent.Applicant)

        SetControlDateText("txtFiled", vp.Patent.Filed)
    End Sub

    ''' <summary>
    ''' Title and abstract come from the ViewParameter. The other parts show a placeholder until
    ''' FullTextReady, CommentReady or FamilyReady replaces it.
    ''' </summary>
    Private Sub InitFullText(vp As ViewParameter)
        meFullText.SetText(vp.Title, FullTextType.Title)
        meFullText.SetText(vp.Abstract, FullTextType.Abstract)

        meFullText.SetText("Loading . . .", FullTextType.Claims)
        meFullText.SetText("Loading . . .", FullTextType.Description)
        meFullText.SetText("Loading . . .", FullTextType.Comment)
        ' In the same family, the family table was already rebuilt in Start and is kept.
        If vp.IsSameFam = False Then meFullText.SetText("Loading . . .", FullTextType.Family)
    End Sub

    ''' <summary>
    ''' Each listed control gets "-", except btnFTLG, which gets "N/A", and txtPatentInfo, which
    ''' gets an empty text.
    ''' </summary>
    Public Sub Clear(excludeFamText As Boolean)
        meFullText.ClearFullText(excludeFamText)

        ' SetPDFEnabled uses three states here: 1 on clear, 2 when the document is available and 3
        ' when it is not.
        SetPDFEnabled(1)

        ClearControl("pnlDocNoIco")
        ClearControl("txtDocNo")
        ClearControl("N/A", "btnFTLG")
        ClearControl("txtFiled")
        ClearControl("txtPublished")
        ClearControl("txtOpposition")
        ClearControl("", "txtPatentInfo")

        ClearControl("lstIpc")
        ClearControl("lstCpc")
        ClearControl("lstApplicant")
        ClearControl("lstInventor")

        ClearControl("picImage")
        ClearControl("picMosaic")
        ClearControl("prgImg")
    End Sub

    Private Sub SetMemStat(p As SipPatentMember)
        Dim v As New MemStatValue
        v.IsRead = p.IsRead
        v.IsNotRel = p.IsNotRel
        DoRaiseEvent(v, EventType.MemStat)
    End Sub

    ''' <summary>
    ''' The PDF path is the temp image directory plus CC, DocNo and KD. For example, "EP", "1234567"
    ''' and "A1" give "...\EP1234567A1.pdf".
    ''' </summary>
    Public Sub DownloadPDF(startPDF As Boolean)
        Dim tmpDir As New INavOptions.TempDirectory
        mePDFDownload.StartDownloadPDF(tmpDir.ImageDirectory & "\" + meViewParameter.Patent.CC + meViewParameter.Patent.DocNo + meViewParameter.Patent.KD + ".pdf", startPDF)
    End Sub

    ''' <summary>
    ''' An unavailable document also resets the progress with the failed flag set, next to PDF state
    ''' 3.
    ''' </summary>
    Private Sub ImgDwnlad_DocumentAvailable(isAvailable As Boolean) Handles meImageDownload.DocumentAvailable
        If isAvailable = True Then
            SetPDFEnabled(2)
        Else
            SetProg(0, 0, True)
            SetPDFEnabled(3)
        End If
    End Sub


    ''' <summary>
    ''' A cancel resets the progress with the flag False, and any other abort resets it with the
    ''' flag True.
    ''' </summary>
    Private Sub ImgDwnlad_DocumentAbort(isCancel As Boolean) Handles meImageDownload.DocumentAbort
        If isCancel = True Then
            SetProg(0, 0, False)
        Else
            SetProg(0, 0, True)
        End If
    End Sub

    Private Sub ImgDwnlad_PageLoaded(page As Integer, img() As Byte) Handles meImageDownload.PageLoaded
        ' The flag is checked again before each step, because Cancel can run on another thread
        ' while this handler is working.
        If meIsCancelled = True Then Exit Sub
        meImageCount += 1

        SetProg(meImageCount, meImageDownload.GetFigureCount(), False)

        If meIsCancelled = True Then Exit Sub
        ' Every fifth page (5, 10, 15, ...) pauses this event thread for 200 ms before the image
        ' is passed on.
        If meImageCount Mod 5 = 0 Then System.Threading.Thread.Sleep(200)

        If meIsCancelled = True Then Exit Sub
        ' The image goes out on its own thread, so pages can reach the view in a different order
        ' than meImageCount suggests.
        SetImageAsync(img, meImageCount, meImageDownload.GetFigureCount)
    End Sub


    'the download was complete
    Private Sub meDataDownload_CompleteDownloadReady() Handles meDataDownload.CompleteDownloadReady
        ' force True shows the family table even if the family section is collapsed.
        UpdateFamilyTable(CInt(LastSortCol), LastSortDirection, True)
    End Sub

    ''' <summary>
    ''' Merges the language lists of all text types into one numbered list for btnFTLG and
    ''' preselects the viewer language.
    ''' </summary>
    Private Sub meDataDownload_FullTextLGReady(lgList As Dictionary(Of TextType, List(Of String))) Handles meDataDownload.FullTextLGReady
        If meIsCancelled Then Exit Sub
        Try
            Dim lgStrList As New List(Of String)
            Dim lgTable As New Dictionary(Of Long, String)
            Dim selLgText As Long = 1, iLG As Integer = 0

            'Get a List Of available LG from all full text classes
            'Each class maintains it's own language list
            For Each lgArr As List(Of String) In lgList.Values
                For Each lng As String In lgArr
                    ' Languages are upper-cased and kept in first-seen order without duplicates.
                    ' For example, {"en","de"} and {"DE","fr"} give EN=1, DE=2 and FR=3.
                    If lgStrList.Contains(lng.ToUpper) = False Then
                        lgStrList.Add(lng.ToUpper)
                    End If
                Next
            Next

            Dim sel As String = INavOptions.ExtendedInterface.Default.ViewerLanguage

            For Each lg As String In lgStrList
                iLG += 1

                ' The match is exact against the upper-cased entries. With ViewerLanguage "DE" the
                ' example above selects 2, and with no match the selection stays 1.
                If lg.Equals(sel) Then
                    selLgText = iLG
                End If

                lgTable.Add(iLG, lg)
            Next

            ' When no language came back, lgTable is empty, the next call raises nothing, and the
            ' button keeps "N/A".
            ClearControl("N/A", "btnFTLG")
            SetListControl("btnFTLG", lgTable, selLgText)
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try

    End Sub

    'Download of the family data is ready
    Private Sub meDataDownload_FamilyReady(patLst As Generic.Dictionary(Of Long, SipPatentMember), updateRtf As Boolean) Handles meDataDownload.FamilyReady
        If meIsCancelled = True Then Exit Sub
        Try
            Dim maxStatVal As Long = -1
            Dim bHasDocLinks As Boolean = False
            ' Keeps the current document's legal status from before the refresh, or -1 if it was
            ' not in the family.
            If meFamily.ContainsKey(meDocId) Then maxStatVal = meFamily(meDocId).LegalStatus

            ' The shared dictionary is emptied and rebuilt from patLst, which also replaces the
            ' entry Start added.
            meFamily.Clear()
            For Each p As SipPatentMember In patLst.Values
                'maybe one of the family members has more documents which are linked (if this member has links, the link button is enabled)
                If p.HasDocLinks Then bHasDocLinks = True
                'is the member in the same family as the displayed document?
                If p.DocId = meDocId Then
                    SetMemStat(p)
                End If
                'the legal status of the current document could be lost in the family table -> restore of the original state
                If p.DocId = meDocId And maxStatVal > -1 Then
                    p.LegalStatus = CType(maxStatVal, LSType)
                End If
                ' If two values share a DocId, Add throws, and the catch reports it with meFamily
                ' only partly filled.
                meFamily.Add(p.DocId, p)
            Next

            ' The link button is enabled if any one member has document links.
            DoRaiseEvent(New SetHasLinkVal(bHasDocLinks), EventType.SetHasLink)

            SetDocNoIco()
            If updateRtf = True Then UpdateFamilyTable(CInt(LastSortCol), LastSortDirection)
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try
    End Sub

    'determine the "highest" status (the higher number, the higher the priority => rejected is more important than granted)
    Private Sub GetMaxDocCmtVal(patLst As Generic.Dictionary(Of Long, SipPatentMember), ByRef outMaxVal As Long, ByRef outIco As Image, ByRef outText As String)
        Try
            Dim maxVal As Long = Long.MinValue
            Dim ico As Image = Nothing, txt As String = ""
            For Each mem As SipPatentMember In patLst.Values
                For Each cmt As DocumentComment In mem.DocCmtCmtList.Values
                    If mem.DocCmtStatList.ContainsKey(cmt.StatId) Then
                        Dim docStat As DocCmtStatus = mem.DocCmtStatList.Item(cmt.StatId)
                        If docStat.Value > maxVal Then
                            maxVal = docStat.Value
                            ico = docStat.Icon
                            txt = docStat.Text
                        End If
                    End If
                Next
            Next

            outMaxVal = maxVal
            outText = txt
            If ico IsNot Nothing = True Then
                ' The icon is cloned so the caller owns its own copy; SetDocNoIco disposes it
                ' after use.
                outIco = CType(ico.Clone, Image)
            Else
                outIco = ico
            End If
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try

    End Sub

    ''' <summary>
    ''' These overloads default to ascending order and no forced display.
    ''' </summary>
    Public Sub UpdateFamilyTable(sortId As Integer)
        UpdateFamilyTable(sortId, SortOrder.Ascending)
    End Sub


    'when clicking on the column headers
    Public Sub UpdateFamilyTable(sortId As Integer, order As System.Windows.Forms.SortOrder)
        UpdateFamilyTable(sortId, order, False)
    End Sub

    Public Sub UpdateFamilyTable(sortId As Integer, order As System.Windows.Forms.SortOrder, force As Boolean)
        Try
            Dim famTab As New FamilyRTFTable()
            ' meFullText always gets the new table, but the view is only refreshed when the family
            ' section is expanded or force is True.
            meFullText.SetText(famTab.CreateRTF(meDocId, meFamily, sortId, order), FullTextType.Family)
            If meFullText.GetExpanded(FullTextType.Family) = True Or force = True Then
                SetFullText(meFullText)
            End If
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' A server image replaces the preview as page 0.
    ''' </summary>
    Private Sub meDataDownload_ImageReady(img As Image) Handles meDataDownload.ImageReady
        If meIsCancelled = True Then Exit Sub
        SetImage(IxsaLix.Imaging.Graphics.ImageToByte(img), 0, -1)
    End Sub

    Private Sub meDataDownload_AppInvIpcReady(appLst As Generic.Dictionary(Of Long, String), invLst As Generic.Dictionary(Of Long, String), ipcLst As Generic.List(Of Long)) Handles meDataDownload.AppInvIpcReady
        If meIsCancelled = True Then Exit Sub
        Try
            ' lstCpc is not cleared here because SetIPCCPCList always sets both lstIpc and lstCpc.
            ClearControl("lstIpc")
            ClearControl("lstApplicant")
            ClearControl("lstInventor")

            SetListControl("lstApplicant", appLst)
            SetListControl("lstInventor", invLst)
            SetIPCCPCList(ipcLst)
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try
    End Sub

    'if the biblio data was sucessfully loaded from the server, set the informations in the view 
    Private Sub meDataDownload_BiblioReady(c As DocDataDownload.BiblioValue) Handles meDataDownload.BiblioReady
        If meIsCancelled = True Then Exit Sub
        Try
            ' The member object is shared with meFamily, so the new dates and status also show in
            ' the next family table build. If the document is missing, nothing is updated.
            If meFamily.ContainsKey(meDocId) Then
                With meFamily.Item(meDocId)
                    .Filed = c.Filed
                    .Published = c.Published
                    .LegalStatus = CType(c.LegalState, LSType)
                    SetDocNo("txtDocNo", meFamily.Item(meDocId))
                    SetControlDateText("txtFiled", .Filed)
                    SetControlDateText("txtPublished", .Published)

                    SetOpposition(.Opposition)
                End With
            End If
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try
    End Sub

    Private Sub meDataDownload_CommentReady(c As DocDataDownload.CommentValue, updateRtf As Boolean) Handles meDataDownload.CommentReady
        If meIsCancelled = True Then Exit Sub
        Try
            meFullText.SetText(c.Comment, FullTextType.Comment)
            If updateRtf = True AndAlso meFullText.GetExpanded(FullTextType.Comment) = True Then SetFullText(meFullText)
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try
    End Sub

    Private Sub meDataDownload_FullTextReady(t As String, a As String, c As String, d As String, tLg As String, aLg As String, cLg As String, dLg As String, orgDocNoA As String, orgDocNoC As String, orgDocNoD As String, availableTrans As System.Collections.Generic.Dictionary(Of String, DocDataDownload.TranslationValue.AvailableTranslationStatus), availTransText As System.Collections.Generic.List(Of TranslationValue.AvailableTranslationTexts), requestedLng As String, updateRtf As Boolean) Handles meDataDownload.FullTextReady
        If meIsCancelled = True Then Exit Sub
        Try
            'When the document numbers the document constists of equals the original document number, clear the number. 
            Dim FTA As String = CStr(IIf(meFamily(meDocId).FullName.Equals(orgDocNoA), "", orgDocNoA))
            Dim FTC As String = CStr(IIf(meFamily(meDocId).FullName.Equals(orgDocNoC), "", orgDocNoC))
            Dim FTD As String = CStr(IIf(meFamily(meDocId).FullName.Equals(orgDocNoD), "", orgDocNoD))

            'the translations
            If availTransText.Count > 0 Then
                Dim bTranslationAvailable As Boolean = False
                For Each atr As DocDataDownload.TranslationValue.AvailableTranslationTexts In availTransText
                    If atr.Lng.ToUpper = requestedLng.ToUpper Then bTranslationAvailable = True
                Next

                'title
                If tLg.ToUpper <> requestedLng.ToUpper And bTranslationAvailable = True Then
                    For Each atr As DocDataDownload.TranslationValue.AvailableTranslationTexts In availTransText
                        If atr.Lng.ToUpper = requestedLng.ToUpper Then
                            'only copy translation, if available
                            If String.IsNullOrEmpty(atr.Title) = False Then
                                t = atr.Title
                            End If
                        End If
                    Next
                End If

                'abstract
                If bTranslationAvailable = True And Not String.IsNullOrEmpty(FTA) Then
                    aLg = ""
                End If
                If aLg.ToUpper <> requestedLng.ToUpper And bTranslationAvailable = True Then
                    For Each atr As DocDataDownload.TranslationValue.AvailableTranslationTexts In availTransText
                        If atr.Lng.ToUpper = requestedLng.ToUpper Then
                            'only copy translation, if available
                            If String.IsNullOrEmpty(atr.Abst) = False Then
                                a = atr.Abst
                                FTA = LngSelect.ExtendedInterface.MachineTranslation
                            End If
                        End If
                    Next
                End If

                'Claims
                If bTranslationAvailable = True And Not String.IsNullOrEmpty(FTC) Then
                    cLg = ""
                End If
                If cLg.ToUpper <> requestedLng.ToUpper And bTranslationAvailable = True Then
                    For Each atr As DocDataDownload.TranslationValue.AvailableTranslationTexts In availTransText
                        If atr.Lng.ToUpper = requestedLng.ToUpper Then
                            'only copy translation, if available
                            If String.IsNullOrEmpty(atr.Clm) = False Then
                                c = atr.Clm
                                FTC = LngSelect.ExtendedInterface.MachineTranslation
                            End If
                        End If
                    Next
                End If

                'Description
                If bTranslationAvailable = True And Not String.IsNullOrEmpty(FTD) Then
                    dLg = ""
                End If
                If dLg.ToUpper <> requestedLng.ToUpper And bTranslationAvailable = True Then
                    For Each atr As DocDataDownload.TranslationValue.AvailableTranslationTexts In availTransText
                        If atr.Lng.ToUpper = requestedLng.ToUpper Then
                            'only copy translation, if available
                            If String.IsNullOrEmpty(atr.Dsc) = False Then
                                d = atr.Dsc
                                FTD = LngSelect.ExtendedInterface.MachineTranslation
                            End If
                        End If
                    Next
                End If
            End If

            'copy the informations (title, abstract, description, ...) into the full text class
            meFullText.SetText(t, FullTextType.Title)
            meFullText.SetText(a, FTA, FullTextType.Abstract)
            meFullText.SetText(c, FTC, FullTextType.Claims)
            meFullText.SetText(d, FTD, FullTextType.Description)

            ' The languages, which may have been emptied above, are stored before the "EN"
            ' defaults below, so only KeyWords sees "EN".
            meFullText.SetLG(tLg, FullTextType.Title)
            meFullText.SetLG(aLg, FullTextType.Abstract)
            meFullText.SetLG(cLg, FullTextType.Claims)
            meFullText.SetLG(dLg, FullTextType.Description)

            If tLg.Length = 0 Then tLg = "EN"
            If aLg.Length = 0 Then aLg = "EN"
            If cLg.Length = 0 Then cLg = "EN"
            If dLg.Length = 0 Then dLg = "EN"

            KeyWords.Itf.SetText(tLg, t, aLg, a, cLg, c, dLg, d)

            ' The translation button state is sent even when updateRtf is False and the view is
            ' not refreshed.
            DoRaiseEvent(New SetTransButtonValue(availableTrans), EventType.SetTransButton)
            If updateRtf = True Then SetFullText(meFullText)
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try

    End Sub

    Public Sub LoadDocCmtStatus()
    End Sub

    'set the icon and the text of the document comment status of the highest priority
    Private Sub SetDocNoIco()
        Dim maxStatVal As Long = -1, ico As Image = Nothing, txt As String = ""
        Try
            GetMaxDocCmtVal(meFamily, maxStatVal, ico, txt)
            ' With no icon, the raw value and text are sent: Long.MinValue when no comment
            ' matched, or -1 if GetMaxDocCmtVal failed.
            If ico Is Nothing Then
                DoRaiseEvent(New DocNoIcoValue(maxStatVal, ico, txt), EventType.DocNoIco)
            Else
                ' CreateBmp draws the icon into a new bitmap, so the viewer gets its own image
                ' and the one returned by GetMaxDocCmtVal is not handed on.
                DoRaiseEvent(New DocNoIcoValue(maxStatVal, GlobMain.Glob.CreateBmp(ico), txt), EventType.DocNoIco)
                ' The clone from GetMaxDocCmtVal is disposed once the bitmap has been made from
                ' it.
                ico.Dispose()
            End If
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try

    End Sub

    'the doc is available on the server
    Private Sub SetPDFEnabled(act As Integer)
        ' act is 1, 2 or 3 as set by Clear and ImgDwnlad_DocumentAvailable.
        DoRaiseEvent(New SetPDFValue(act), EventType.SetPDFEnabled)
    End Sub

    Private Sub SetActImage(pos As Integer)
        DoRaiseEvent(New ImageChangeValue(pos), EventType.ActImage)
    End Sub

    Private Sub SetProg(val As Integer, max As Integer, isFailedOrCancelled As Boolean)
        DoRaiseEvent(New ProgressValue(val, max, isFailedOrCancelled), EventType.Progress)
    End Sub

    Private Sub SetImages(pgFrom As Integer, pgTo As Integer, img As Byte()())
        DoRaiseEvent(New PagesLoadedValue(pgFrom, pgTo, img), EventType.PagesLoaded)
    End Sub

    Private Sub SetImageAsync(img As Byte(), page As Long, pageCount As Long)
        ' Thread.Start takes one object, so the image, page and page count are packed into an
        ' array that TH_SetImageAsync unpacks in the same order.
        Dim tSetImg As New System.Threading.Thread(AddressOf TH_SetImageAsync)
        tSetImg.Start(New Object() {img, page, pageCount})
    End Sub

    Private Sub TH_SetImageAsync(par As Object())
        SetImage(CType(par(0), Byte()), CLng(par(1)), CLng(par(2)))
    End Sub

    Private Sub SetImage(img As Byte(), page As Long, pageCount As Long)
        DoRaiseEvent(New ImageChangeValue(img, page, pageCount), EventType.SetImage)
    End Sub


    Private Sub SetOpposition(oppDate As DateTime)
        Try

            ' A DateTime whose OLE value is 0 or negative, including the default value, shows "-".
            ' A date in the past shows the elapsed text, and a future one shows the date in red.
            If oppDate.ToOADate > 0 Then
                If oppDate < Date.Now Then
                    SetControlText("txtOpposition", LngSelect.ExtendedInterface.Elapsed)
                Else
                    SetControlDateText("txtOpposition", oppDate, Color.Red)
                End If
            Else
                SetControlText("txtOpposition", "-")
            End If
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try
    End Sub

    Private Sub SetFullText(inFullText As FullTextInfo)
        DoRaiseEvent(New FullTextChangeValue(inFullText), EventType.FullText)
    End Sub

    Private Sub SetDocNo(inControl As String, inPat As SipPatentMember)
        Dim lsText As String = inPat.LegalStatusName
        ' LSType.NotSet shows no status name, but the color and value are still passed.
        If inPat.LegalStatus = LSType.NotSet Then lsText = ""
        ' The full name, colour, status value and DocId are passed on whatever the status is.
        DoRaiseEvent(New DocNoValue(inControl, inPat.FullName, lsText, inPat.LegalStatusColor, inPat.LegalStatus, inPat.DocId), EventType.DocNo)
    End Sub

    Private Sub SetIPCCPCList(lst As List(Of Long))
        Try
            Dim ipcList As New List(Of IPCSelect.IPCItem)
            Dim cpcList As New List(Of IPCSelect.IPCItem)

            For Each l As Long In lst
                ' CInt throws for ids outside Integer range, which ends the loop in the catch. Ids
                ' the IPC lookup does not know are skipped.
                Dim ipcObj As IPCSelect.IPCItem = GlobMain.Glob.IPC.GetItemById(CInt(l))

                If ipcObj Is Nothing = False Then
                    ' Items of type Classification go to the CPC list and all others to the IPC
                    ' list.
                    If ipcObj.Type = IPCSelect.IPCItemType.Classification Then
                        cpcList.Add(ipcObj)
                    Else
                        ipcList.Add(ipcObj)
                    End If
                End If
            Next

            SetIPCCPCItems(ipcList.ToArray(), "lstIpc")
            SetIPCCPCItems(cpcList.ToArray(), "lstCpc")
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try
    End Sub

    Private Sub SetIPCCPCItems(itms As IPCSelect.IPCItem(), ctrlName As String)
        ' An empty list shows "-" in place of a list.
        If itms.Length = 0 Then
            SetControlText(ctrlName, "-")
        Else
            Dim itmList As New Dictionary(Of Long, String)
            Dim sorter As New IPCSelect.IPCItemSorter()
            Dim firstVal As Long = 0
            ' The items are sorted in place, so the first sorted item becomes the preselected one.
            ' If its Id is 0, the next non-zero Id is taken.
            sorter.SortIPCList(itms)

            For Each itm As IPCSelect.IPCItem In itms
                itmList.Add(CLng(itm.Id), itm.GetShortName)
                If firstVal = 0 Then firstVal = itm.Id
            Next

            ' This stops before updating the control if Cancel ran while the list was being built.
            If meIsCancelled = True Then Exit Sub
            SetListControl(ctrlName, itmList, firstVal)
        End If
    End Sub

    'set the inventor/applicant list
    Private Sub SetListControl(inControl As String, lst As Dictionary(Of Long, String))
        Try
            Dim iSelText As Long = -1
            Dim sel As String = GetControlText(inControl)

            For Each keyVal As KeyValuePair(Of Long, String) In lst
                If iSelText = -1 Then iSelText = keyVal.Key
                If sel.Length > 0 Then
                    If sel.Equals(keyVal.Value) Then
                        iSelText = keyVal.Key
                        Exit For
                    End If
                Else
                    Exit For
                End If
            Next

            SetListControl(inControl, lst, iSelText)
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try
    End Sub

    Private Sub SetListControl(inControl As String, lst As Dictionary(Of Long, String), selItm As Long)
        ' Nothing is raised for an empty list, so the control keeps what it showed before.
        If lst.Count > 0 Then
            DoRaiseEvent(New ListAddValue(inControl, lst, selItm), EventType.List)
        End If
    End Sub

    Private Sub SetListControl(inControl As String, inText As String)
        Dim text As New ListAddValue(inControl)
        ' The key -1 marks a single entry that did not come from the server.
        text.Add(-1, inText)
        DoRaiseEvent(text, EventType.List)
    End Sub

    ''' <summary>
    ''' The reply depends on a handler writing into the value while the event is raised. With no
    ''' handler, or after Cancel, the empty text the value was created with comes back.
    ''' </summary>
    Private Function GetControlText(inControl As String) As String
        Dim text As New TextChangeValue("", inControl)
        DoRaiseEvent(text, EventType.GetText)
        Return text.Text
    End Function

    Private Sub SetControlDateText(inControl As String, inDate As DateTime)
        SetControlDateText(inControl, inDate, Color.Black)
    End Sub

    Private Sub SetControlDateText(inControl As String, inDate As DateTime, inColor As System.Drawing.Color)
        ' Dates are shown as year-month-day, for example 2000-01-31, and in black unless a colour
        ' is given.
        SetControlText(inControl, inDate.ToString("yyyy-MM-dd"), inColor)
    End Sub

    Private Sub SetControlText(inControl As String, inText As String)
        SetControlText(inControl, inText, Color.Black)
    End Sub

    Private Sub SetControlText(inControl As String, inText As String, inColor As System.Drawing.Color)
        DoRaiseEvent(New TextChangeValue(inText, inControl, inColor), EventType.TextChange)
    End Sub

    Private Sub ClearControl(inControl As String)
        ' Cleared controls show "-" by default.
        ClearControl("-", inControl)
    End Sub

    Private Sub ClearControl(inText As String, inControl As String)
        DoRaiseEvent(New TextChangeValue(inText, inControl), EventType.Clear)
    End Sub

    Public Sub CancelAsync()
        ' Cancel runs on its own thread, so the caller does not wait for the downloads to stop.
        Dim t As New Threading.Thread(AddressOf Cancel)
        t.Start()
    End Sub

    Public Sub Cancel()
        ' The flag is set before the downloads are cancelled, so handlers that fire during
        ' cancellation already return early.
        meIsCancelled = True

        Try
            meTranslation.Cancel()

            If meImageDownload Is Nothing = False Then
                meImageDownload.Cancel()
            End If
            If mePDFDownload Is Nothing = False Then
                mePDFDownload.Cancel()
            End If
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try

    End Sub

    Private Sub DoRaiseEvent(v As EventValue, t As EventType)
        Try
            ' Exceptions thrown by host handlers are caught and reported here, so they do not
            ' reach the download or worker threads that raised them.
            If meIsCancelled = False Then
                RaiseEvent ViewEvent(Me, v, t)
            End If
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try
    End Sub

End Class
