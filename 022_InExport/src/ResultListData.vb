' Builds an in-memory table of patent result-list data for export, downloading document details in
' bundles and then answering per-row lookups. Download starts a progress window on one thread and
' DownloadDocInfo on another, then blocks until the data thread ends. DownloadDocInfo creates the
' columns, requests documents twenty at a time and passes each bundle to AddRows. AddRows fills
' one row per document and caches titles, abstracts, images, patent members, and applicant,
' inventor and classification data. The public lookups map a row index back to its patent through
' the DocNo cell text, then read those caches by document id; only the classification lists are
' keyed by row index instead.
Imports DocDataDownload
Imports IPCSelect
Imports SipServerComm
Imports IxsaLix
Imports LngSelect
Imports LngSelect.ExtendedInterface

''' <summary>
''' All exported rows live in Tables(0) of this DataSet, which DownloadDocInfo creates and fills, so
''' every lookup method depends on Download having run first.
''' </summary>
Public Class ResultListData

    Inherits DataSet

    ''' <summary>
    ''' Created on the window thread by ShowWindow and then used from the download thread for text,
    ''' progress, the Cancelled flag and closing, so it must exist before DownloadDocInfo first
    ''' touches it.
    ''' </summary>
    Private mFormLoad As FormLoading = Nothing

    Protected m_userid As Integer

    Enum ExportType
        Excel = 1
        Word
    End Enum

    Private mType As ExportType = ExportType.Excel

    ''' <summary>
    ''' A private copy of the resource image; rows with no picture store this same instance in
    ''' mImageList, while GetImageFromIndex hands out clones of it.
    ''' </summary>
    Private noPic As Image = My.Resources.NoPicture.Clone

    ''' <summary>
    ''' Per document id, the final title and abstract strings as written into the row, including any
    ''' appended origin or machine-translation label; GetFullText reads them back.
    ''' </summary>
    Private mFullTextList As New Dictionary(Of Long, Dictionary(Of DownloadParameter, String))
    ''' <summary>
    ''' Applicant, inventor and classification counts per document id; AddRows seeds each with 0 and
    ''' adds one per value written, so a document processed twice keeps accumulating.
    ''' </summary>
    Private mAppCnt As New Dictionary(Of Long, Long)
    Private mInvCnt As New Dictionary(Of Long, Long)
    Private mIpcCnt As New Dictionary(Of Long, Long)
    ''' <summary>
    ''' Unlike the other caches, keyed by the row index the row receives (mRowCount before it is
    ''' incremented), so GetIpcCount and GetIpcItms take a row index, not a document id.
    ''' </summary>
    Private mIpcIdxList As New Dictionary(Of Long, List(Of IPCItem))
    ''' <summary>
    ''' The first SipPatentMember seen for each document id; later duplicates are not replaced, and
    ''' GetPatFromDocNo scans these values by full name.
    ''' </summary>
    Private mPatentList As New Dictionary(Of Long, SipPatentMember)
    Private mImageList As New Dictionary(Of Long, Image)
    ''' <summary>
    ''' Replaced in DownloadDocInfo by the user's field list before columns are built; each field
    ''' becomes one column whose key is the field Id.
    ''' </summary>
    Private mAddFldList As New AdditionalFieldList

    Public ReadOnly Property Cancelled As Boolean
        Get
            Return mCancelled
        End Get
    End Property

    Public ReadOnly Property RowCount As Long
        Get
            Return mRowCount
        End Get
    End Property

    Public ReadOnly Property Type As ExportType
        Get
            Return mType
        End Get
    End Property

    Public ReadOnly Property AddFldList As AdditionalFieldList
        Get
            Return mAddFldList
        End Get
    End Property

    Public ReadOnly Property ImageList As Dictionary(Of Long, Image)
        Get
            Return mImageList
        End Get
    End Property

    Public ReadOnly Property PatentList As Dictionary(Of Long, SipPatentMember)
        Get
            Return mPatentList
        End Get
    End Property

    ''' <summary>
    ''' Stored as a Boolean, so the setter accepts any string CBool can convert and throws
    ''' InvalidCastException otherwise; the getter returns the Boolean as text. AddRows reads it to
    ''' choose culture short dates over the fixed yyyy.MM.dd form.
    ''' </summary>
    Public Property UseLocalisedDateFormat As String
        Set(ByVal value As String)
            m_useLocalisedDateFormat = CBool(value)
        End Set
        Get
            Return CStr(m_useLocalisedDateFormat)
        End Get
    End Property

    Private mTHDownloadDocInfo As System.Threading.Thread = Nothing
    Private mTHDownloadImages As System.Threading.Thread = Nothing
    Private mTHShowWindow As System.Threading.Thread = Nothing

    Private m_useLocalisedDateFormat As Boolean

    ''' <summary>
    ''' Sets only the user id; the export type keeps its Excel default.
    ''' </summary>
    Public Sub New(ByVal userid As Integer)
        m_userid = userid
    End Sub

    ''' <summary>
    ''' Sets only the export type; m_userid stays 0.
    ''' </summary>
    Public Sub New(ByVal inType As ExportType)
        mType = inType
    End Sub

    Private mCancelled As Boolean = False
    Private mRowCount As Long = 0

    ''' <summary>
    ''' Does nothing for an empty id array. The Try only sees exceptions raised on the calling
    ''' thread, such as failures to start a thread; errors inside the two worker threads do not
    ''' reach it.
    ''' </summary>
    Public Sub Download(ByVal docIds As Integer(), ByVal usr As Types.User)
        Try
            If docIds.Length > 0 Then
                mTHShowWindow = New System.Threading.Thread(AddressOf ShowWindow)
                mTHDownloadDocInfo = New System.Threading.Thread(AddressOf DownloadDocInfo)
                mTHShowWindow.Start(docIds.Length)
                ' Gives the window thread a head start to create mFormLoad before DownloadDocInfo
                ' begins calling into it.
                System.Threading.Thread.Sleep(500)
                mTHDownloadDocInfo.Start(New Object() {docIds, usr})
                ' Blocks the caller until all bundles are downloaded and added or the user
                ' cancels, so RowCount and Cancelled are settled on return.
                mTHDownloadDocInfo.Join()
            End If
        Catch ex As Exception
            MsgBox("GetResultListData failed: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Runs on its own thread, taking the document count as its start argument, and shows the
    ''' progress form with a localised message built around that count.
    ''' </summary>
    Private Sub ShowWindow(ByVal docCnt As Integer)
        mFormLoad = New FormLoading
        mFormLoad.SetText(LocalisationDb.GetLng(7106) & " " & docCnt.ToString & " " & LocalisationDb.GetLng(7110))
        mFormLoad.ShowWindow()
    End Sub

    ''' <summary>
    ''' Fetches only family data for all ids in one call in the selected language, then keeps each
    ''' family member whose DocId is among the requested ids, skipping members that patLst.Contains
    ''' already reports present.
    ''' </summary>
    Private Function GetPatList(ByVal docIds As Integer(), ByVal usr As Types.User) As SipPatentMember()
        Dim docLst As New List(Of DocDataDownload.Document)
        Dim patLst As New List(Of SipPatentMember)
        For Each pdocId As Long In docIds
            docLst.Add(New Document(pdocId, DownloadParameter.FAMILY))
        Next
        DocDataDownload.DataDownloader.Download(docLst.ToArray, usr, LocalisationDb.SelectedLng)
        For Each dd As Document In docLst
            If dd.Values.ContainsKey(DownloadParameter.FAMILY) Then
                Dim fv As FamilyValue = dd.Values(DownloadParameter.FAMILY)
                For Each pm As SipPatentMember In fv.List.Values
                    If docIds.Contains(pm.DocId) Then
                        If Not patLst.Contains(pm) Then patLst.Add(pm)
                    End If
                Next
            End If
        Next
        Return patLst.ToArray
    End Function

    Private Sub DownloadDocInfo(ByVal par As Object())
        Dim docIds() As Integer = par(0)
        Dim usr As Types.User = par(1)
        ' Each requested part is added to dp once; FAMILY, AddFldVal and DocCmtStat are always
        ' requested because AddRows reads family data for the doc number, additional fields,
        ' comments and patent members regardless of visible columns.
        Dim dp As DownloadParameter = 0
        dp = dp + DownloadParameter.FAMILY
        dp = dp + DownloadParameter.AddFldVal
        dp = dp + DownloadParameter.DocCmtStat
        If ShowColumn.showCol.ImgCol Then dp = dp + DownloadParameter.IMAGE
        If ShowColumn.showCol.TitleCol Then dp = dp + DownloadParameter.TITLE
        If ShowColumn.showCol.AbstCol Then dp = dp + DownloadParameter.ABSTRACT
        ' Requested once even when both title and abstract are shown; AddRows reads it only in the
        ' abstract branch.
        If ShowColumn.showCol.TitleCol Or ShowColumn.showCol.AbstCol Then dp = dp + DownloadParameter.TRANSLATION
        If ShowColumn.showCol.PubCol Or
           ShowColumn.showCol.FiledCol Or
           ShowColumn.showCol.LegalStatCol Or
           ShowColumn.showCol.Prio Then dp = dp + DownloadParameter.BIBLIO
        If ShowColumn.showCol.AppCol Then dp = dp + DownloadParameter.APPLICANT
        If ShowColumn.showCol.InvCol Then dp = dp + DownloadParameter.INVENTOR
        If ShowColumn.showCol.IpcCol Or ShowColumn.showCol.CpcCol Then dp = dp + DownloadParameter.IPC
        If ShowColumn.showCol.CorpAbstCol Then dp = dp + DownloadParameter.COMMENT
        If ShowColumn.showCol.SgtCol Then dp = dp + DownloadParameter.SEGMENT
        Dim docLst As New List(Of Document)
        ' Bundle count is the ceiling of ids over bundle size: 45 ids give 45 \ 20 = 2 plus 1 for
        ' the remainder of 5, so three bundles, two sent inside the loop and the last after it.
        Dim docBundleCnt As Long = 20
        Dim bundleCnt As Long = docIds.Count \ docBundleCnt + IIf((docIds.Count Mod docBundleCnt) > 0, 1, 0)
        Dim bundleIdx As Long = 0
        ' The field list must be loaded before the columns are built, because one column is added
        ' per field between the fixed columns and the comment columns.
        mAddFldList = InAdditionalField.GetFieldList(CType(usr, Types.KeyNameType).Id)
        mRowCount = 0
        ' Tables(0) is the table created here; every column is keyed with ResultListDataColumn so
        ' GetColIdx can find it by key rather than by position.
        Tables.Add
        Tables(0).Columns.Add(New ResultListDataColumn(DataColumnType.DocNo, "DocNo"))
        Tables(0).Columns.Add(New ResultListDataColumn(DataColumnType.Image, "Images"))
        Tables(0).Columns.Add(New ResultListDataColumn(DataColumnType.Title, "Title"))
        Tables(0).Columns.Add(New ResultListDataColumn(DataColumnType.Abstract, "Abstract"))
        Tables(0).Columns.Add(New ResultListDataColumn(DataColumnType.Filed, "Filed"))
        Tables(0).Columns.Add(New ResultListDataColumn(DataColumnType.Published, "Published"))
        Tables(0).Columns.Add(New ResultListDataColumn(DataColumnType.Applicant, "Applicant"))
        Tables(0).Columns.Add(New ResultListDataColumn(DataColumnType.Inventor, "Inventor"))
        Tables(0).Columns.Add(New ResultListDataColumn(DataColumnType.LegalStatus, "Legal Status"))
        Tables(0).Columns.Add(New ResultListDataColumn(DataColumnType.IPC, "IPC"))
        Tables(0).Columns.Add(New ResultListDataColumn(DataColumnType.CPC, "CPC"))
        Tables(0).Columns.Add(New ResultListDataColumn(DataColumnType.Segment, "Segment"))
        Tables(0).Columns.Add(New ResultListDataColumn(DataColumnType.Priority, "Priority Doc."))
        Tables(0).Columns.Add(New ResultListDataColumn(DataColumnType.Citation, "Citation"))
        Tables(0).Columns.Add(New ResultListDataColumn(DataColumnType.PDFLink, "PDF-Link"))
        For Each f As AdditionalField In mAddFldList.Values
            Tables(0).Columns.Add(New ResultListDataColumn(f.Id, f.Name))
        Next
        Tables(0).Columns.Add(New ResultListDataColumn(DataColumnType.CorpAbstract, "corp. Abstract"))
        Tables(0).Columns.Add(New ResultListDataColumn(DataColumnType.CorpAbstractAuthor, "corp. Abstract Author"))
        Tables(0).Columns.Add(New ResultListDataColumn(DataColumnType.CorpAbstractDate, "corp. Abstract Date"))
        Tables(0).Columns.Add(New ResultListDataColumn(DataColumnType.LastDocCmt, "last Document Comment"))
        Tables(0).Columns.Add(New ResultListDataColumn(DataColumnType.LastDocCmtStat, "last Document Comment Status"))
        Tables(0).Columns.Add(New ResultListDataColumn(DataColumnType.DocCmtAuthor, "Document Comment Author"))
        Tables(0).Columns.Add(New ResultListDataColumn(DataColumnType.DocCmtDate, "Document Comment Date"))
        Tables(0).Columns.Add(New ResultListDataColumn(DataColumnType.LastFamCmt, "last Family Comment"))
        Tables(0).Columns.Add(New ResultListDataColumn(DataColumnType.LastFamCmtStat, "last Family Comment Status"))
        Tables(0).Columns.Add(New ResultListDataColumn(DataColumnType.FamCmtAuthor, "Family Comment Author"))
        Tables(0).Columns.Add(New ResultListDataColumn(DataColumnType.FamCmtDate, "Family Comment Date"))
        Tables(0).Columns.Add(New ResultListDataColumn(DataColumnType.HighValCmt, "highest value Comment"))
        Tables(0).Columns.Add(New ResultListDataColumn(DataColumnType.HighValCmtStat, "highest value Comment Status"))
        Tables(0).Columns.Add(New ResultListDataColumn(DataColumnType.ValCmtAuthor, "value Comment Author"))
        Tables(0).Columns.Add(New ResultListDataColumn(DataColumnType.ValCmtDate, "value Comment Date"))
        Tables(0).Columns.Add(New ResultListDataColumn(DataColumnType.FamId, "FamId"))
        Tables(0).Columns.Add(New ResultListDataColumn(DataColumnType.Fam, "Patent Family"))
        Tables(0).Columns.Add(New ResultListDataColumn(DataColumnType.LegalStatLink, "LegalStatLink"))
        Dim downloadTime As Integer = 0
        ' Documents are queued until a full bundle of docBundleCnt exists; then the bundle is
        ' downloaded, turned into rows and cleared for the next one.
        For Each docId As Long In docIds
            downloadTime = 0
            docLst.Add(New Document(docId, dp))
            If docLst.Count >= docBundleCnt Then
                bundleIdx += 1
                mFormLoad.SetText(LocalisationDb.GetLng(7106) & " " & docIds.Count.ToString & " " & LocalisationDb.GetLng(7107) & " " & bundleIdx.ToString & " " & LocalisationDb.GetLng(7108) & " " & bundleCnt.ToString & " " & LocalisationDb.GetLng(7109))
                ' Progress is the bundle position as a percentage: bundle 1 of 3 gives 1 / 3 * 100
                ' = 33.33, which CInt rounds to 33.
                mFormLoad.SetProgress(CInt(bundleIdx / bundleCnt * 100))
                ' Cancellation is polled before the download, after it and after the rows are
                ' added, so a cancelled bundle can stop with rows only partly added.
                If mFormLoad.Cancelled Then Exit For
                Dim startTime As Date = Date.Now
                DataDownloader.Download(docLst.ToArray, usr, "")
                If mFormLoad.Cancelled Then Exit For
                AddRows(docLst.ToArray)
                If mFormLoad.Cancelled Then Exit For
                downloadTime = CInt((Date.Now - startTime).TotalMilliseconds)
                docLst.Clear()
            End If
        Next
        ' Handles the trailing partial bundle, and also the documents left queued when the loop
        ' exited on cancel; in that case the text and progress still update but the Cancelled
        ' checks skip download and rows.
        If docLst.Count > 0 Then
            bundleIdx += 1
            mFormLoad.SetText(LocalisationDb.GetLng(7106) & " " & docIds.Count.ToString & " " & LocalisationDb.GetLng(7107) & " " & bundleIdx.ToString & " " & LocalisationDb.GetLng(7108) & " " & bundleCnt.ToString & " " & LocalisationDb.GetLng(7109))
            mFormLoad.SetProgress(CInt(bundleIdx / bundleCnt * 100))
            If Not mFormLoad.Cancelled Then DataDownloader.Download(docLst.ToArray, usr, "")
            If Not mFormLoad.Cancelled Then AddRows(docLst.ToArray)
        End If
        ' Copies the form's flag before closing so callers can read Cancelled after Download
        ' returns.
        mCancelled = mFormLoad.Cancelled
        mFormLoad.CloseWindow()
    End Sub

    ''' <summary>
    ''' Builds one DataRow per downloaded document and appends it to Tables(0), filling only the
    ''' parts whose columns are enabled and whose values the download returned; missing values leave
    ''' their cells empty.
    ''' </summary>
    Private Sub AddRows(ByVal dd As Document())
        Dim astrPatFamLst As List(Of String) = Nothing
        Dim maxPatCnt As Integer = ShowColumn.showCol.MaxPatFamCnt
        ' Server-side user options; the legal-status link template near the end of each row is
        ' read from it.
        Dim srvSet As New SipServerComm.ServerOptions(-1, ServerObject.Type.UserOption)
        For Each d As Document In dd
            ' Seeds the per-document caches so later lookups and increments find an entry even
            ' when a part is missing.
            If Not mFullTextList.ContainsKey(d.DocId) Then mFullTextList.Add(d.DocId, New Dictionary(Of DownloadParameter, String))
            If Not mAppCnt.ContainsKey(d.DocId) Then mAppCnt.Add(d.DocId, 0)
            If Not mInvCnt.ContainsKey(d.DocId) Then mInvCnt.Add(d.DocId, 0)
            If Not mIpcCnt.ContainsKey(d.DocId) Then mIpcCnt.Add(d.DocId, 0)
            Dim row As DataRow = Tables(0).NewRow
            row.Item(GetColIdx(DataColumnType.DocNo)) = GetDocNo(d)
            If ShowColumn.showCol.ImgCol Then
                ' A downloaded image replaces any earlier entry; otherwise the figure section is
                ' fetched separately through SipImageDownload.
                If d.Values.ContainsKey(DownloadParameter.IMAGE) Then
                    Dim iv As ImageValue = d.Values(DownloadParameter.IMAGE)
                    If mImageList.ContainsKey(d.DocId) Then mImageList.Remove(d.DocId)
                    mImageList.Add(d.DocId, iv.Image)
                Else
                    Dim sipImgDoc As New SipImageDownload.Document(d.CC, d.DocNo, d.KD)
                    Dim warning As String = ""
                    Dim noPicFound As Boolean = True
                    If sipImgDoc.CheckAvailable(warning) Then
                        If sipImgDoc.Figure > 0 Then
                            ' Walks every page of the figure section; only the first successful
                            ' download is stored, as a thumbnail created with the value 250,
                            ' because later ones find the key already present.
                            For f As Integer = sipImgDoc.Figure To sipImgDoc.GetEndOfSection(sipImgDoc.Figure)
                                Dim img As Image = Nothing
                                If sipImgDoc.DownloadImage(f, img) Then
                                    Dim thumb As Image = IxsaLix.Imaging.Graphics.CreateValidThumbnail(img, 250)
                                    If Not mImageList.ContainsKey(d.DocId) Then mImageList.Add(d.DocId, thumb)
                                    noPicFound = False
                                End If
                            Next
                        End If
                    End If
                    ' When no figure could be fetched, any older entry is dropped and the shared
                    ' placeholder image is stored so GetImageFromIndex finds a key.
                    If noPicFound Then
                        If mImageList.ContainsKey(d.DocId) Then mImageList.Remove(d.DocId)
                        mImageList.Add(d.DocId, noPic)
                    End If
                End If
            End If
            If ShowColumn.showCol.TitleCol Then
                If d.Values.ContainsKey(DownloadParameter.TITLE) Then
                    Dim ft As FullTextValue = d.Values(DownloadParameter.TITLE)
                    Dim title As String = ""
                    ' When the title came from another document, its CC, number and kind code are
                    ' appended in parentheses on a new line.
                    If ft.OrgDocNO <> "" Then
                        title = ft.Text & vbNewLine & "(" & ft.OrgCC & " " & ft.OrgDocNO & " " & ft.OrgKD & ")"
                    Else
                        title = ft.Text
                    End If
                    row.Item(GetColIdx(DataColumnType.Title)) = title
                    mFullTextList(d.DocId).Add(DownloadParameter.TITLE, title)
                End If
            End If
            If ShowColumn.showCol.AbstCol Then
                If d.Values.ContainsKey(DownloadParameter.ABSTRACT) Then
                    Dim ft As FullTextValue = d.Values(DownloadParameter.ABSTRACT)
                    Dim translation As TranslationValue = Nothing
                    If d.Values.ContainsKey(DownloadParameter.TRANSLATION) Then
                        translation = d.Values(DownloadParameter.TRANSLATION)
                    End If
                    Dim abst As String = ""
                    ' Three outcomes: if the abstract is empty or belongs to another document and
                    ' a translation exists, the first available translated abstract is used with a
                    ' MachineTranslation label, or the original text if none is available; else
                    ' text from another document gets its origin appended; else the text is used
                    ' as is.
                    If (String.IsNullOrEmpty(ft.Text) Or ft.OrgDocNO <> d.DocNo) And Not translation Is Nothing Then
                        If translation.AvailTransText.Count > 0 Then
                            abst = "(" & MachineTranslation & ")" & vbNewLine & translation.AvailTransText(0).Abst
                        Else
                            abst = ft.Text
                        End If
                    ElseIf ft.OrgDocNO <> d.DocNo And ft.OrgDocNO <> "" Then
                        abst = ft.Text & vbNewLine & "(" & ft.OrgCC & " " & ft.OrgDocNO & " " & ft.OrgKD & ")"
                    Else
                        abst = ft.Text
                    End If
                    row.Item(GetColIdx(DataColumnType.Abstract)) = abst
                    mFullTextList(d.DocId).Add(DownloadParameter.ABSTRACT, abst)
                End If
            End If

            ' Filed, published, priority and legal status all come from the one BIBLIO value, so
            ' any of these columns being shown fills all four cells.
            If ShowColumn.showCol.FiledCol Or ShowColumn.showCol.PubCol Or ShowColumn.showCol.LegalStatCol Or ShowColumn.showCol.Prio Then
                If d.Values.ContainsKey(DownloadParameter.BIBLIO) Then
                    Dim bv As BiblioValue = d.Values(DownloadParameter.BIBLIO)
                    If m_useLocalisedDateFormat Then
                        row.Item(GetColIdx(DataColumnType.Filed)) = bv.Filed.ToShortDateString
                        row.Item(GetColIdx(DataColumnType.Published)) = bv.Published.ToShortDateString
                    Else
                        row.Item(GetColIdx(DataColumnType.Filed)) = bv.Filed.ToString("yyyy.MM.dd")
                        row.Item(GetColIdx(DataColumnType.Published)) = bv.Published.ToString("yyyy.MM.dd")
                    End If
                    row(GetColIdx(DataColumnType.Priority)) = bv.PrioCC & " " & bv.PrioAppNo & " " & bv.PrioKD
                    Dim legalStat As LSType = bv.LegalState
                    row.Item(GetColIdx(DataColumnType.LegalStatus)) = legalStat.ToString
                End If
            End If
            If ShowColumn.showCol.AppCol Then
                If d.Values.ContainsKey(DownloadParameter.APPLICANT) Then
                    Dim ai As AppInvValue = d.Values(DownloadParameter.APPLICANT)
                    ' Values are joined with a comma and line break, and each one is counted:
                    ' applicants A, B and C give the text A, B, C on three lines and a count of 3.
                    For Each a As String In ai.List.Values
                        mAppCnt(d.DocId) += 1
                        If row.Item(GetColIdx(DataColumnType.Applicant)).ToString = "" Then
                            row.Item(GetColIdx(DataColumnType.Applicant)) = a
                        Else
                            row.Item(GetColIdx(DataColumnType.Applicant)) = row.Item(GetColIdx(DataColumnType.Applicant)).ToString & "," & Environment.NewLine & a
                        End If
                    Next
                End If
            End If
            If ShowColumn.showCol.InvCol Then
                If d.Values.ContainsKey(DownloadParameter.INVENTOR) Then
                    Dim ai As AppInvValue = d.Values(DownloadParameter.INVENTOR)
                    For Each a As String In ai.List.Values
                        mInvCnt(d.DocId) += 1
                        If row.Item(GetColIdx(DataColumnType.Inventor)).ToString = "" Then
                            row.Item(GetColIdx(DataColumnType.Inventor)) = a
                        Else
                            row.Item(GetColIdx(DataColumnType.Inventor)) = row.Item(GetColIdx(DataColumnType.Inventor)).ToString & "," & Environment.NewLine & a
                        End If
                    Next
                End If
            End If
            If ShowColumn.showCol.CpcCol Or ShowColumn.showCol.IpcCol Then
                If d.Values.ContainsKey(DownloadParameter.IPC) Then
                    Dim i As IPCValue = d.Values(DownloadParameter.IPC)
                    Dim ipcLib As New IPCSelect.Itf
                    ' Keyed by the current mRowCount, the index this row gets when it is added
                    ' below.
                    mIpcIdxList.Add(mRowCount, New List(Of IPCItem))
                    For idx As Integer = 0 To i.List.Count - 1
                        ' Ids the IPCSelect library cannot resolve are skipped and neither listed
                        ' nor counted.
                        Dim item As IPCItem = ipcLib.GetItemById(CInt(i.List(idx)))
                        If Not item Is Nothing Then
                            Dim ipctext As String = item.GetKey(True)
                            mIpcIdxList.Item(mRowCount).Add(item)
                            mIpcCnt(d.DocId) += 1
                            ' Each resolved item goes to the CPC column when its type is CPC and
                            ' to the IPC column otherwise, one key per line; both are counted
                            ' together in mIpcCnt.
                            If item.Type <> IPCItemType.CPC Then
                                If row.Item(GetColIdx(DataColumnType.IPC)).ToString = "" Then
                                    row.Item(GetColIdx(DataColumnType.IPC)) = ipctext
                                Else
                                    row.Item(GetColIdx(DataColumnType.IPC)) = row.Item(GetColIdx(DataColumnType.IPC)).ToString & Environment.NewLine & ipctext
                                End If
                            Else
                                If row.Item(GetColIdx(DataColumnType.CPC)).ToString = "" Then
                                    row.Item(GetColIdx(DataColumnType.CPC)) = ipctext
                                Else
                                    row.Item(GetColIdx(DataColumnType.CPC)) = row.Item(GetColIdx(DataColumnType.CPC)).ToString & Environment.NewLine & ipctext
                                End If
                            End If
                        End If
                    Next
                End If
            End If
            If ShowColumn.showCol.SgtCol Then
                If d.Values.ContainsKey(DownloadParameter.SEGMENT) Then
                    row.Item(GetColIdx(DataColumnType.Segment)) = GetSortetSgtNmes(d)
                End If
            End If
            ' Only the family member whose key equals this document's id supplies additional-field
            ' values, each written into the column whose key is the field id.
            If d.Values.ContainsKey(DownloadParameter.FAMILY) Then
                Dim fv As FamilyValue = d.Values(DownloadParameter.FAMILY)
                For idx As Integer = 0 To fv.List.Count - 1
                    If fv.List.Keys(idx) = d.DocId Then
                        Dim pm As SipPatentMember = fv.List(fv.List.Keys(idx))
                        For Each fld As AdditionalFieldData In pm.AddFldData
                            row.Item(GetColIdx(fld.FldId)) = fld.Value
                        Next
                    End If
                Next
            End If
            If ShowColumn.showCol.CorpAbstCol Then
                If d.Values.ContainsKey(DownloadParameter.COMMENT) Then
                    Dim cv As CommentValue = d.Values(DownloadParameter.COMMENT)
                    If cv.Comment <> "" Then
                        row.Item(GetColIdx(DataColumnType.CorpAbstract)) = cv.Comment
                        row.Item(GetColIdx(DataColumnType.CorpAbstractAuthor)) = cv.UsrName
                        row.Item(GetColIdx(DataColumnType.CorpAbstractDate)) = cv.LMod.ToString("yyyy.MM.dd")
                    End If
                End If
            End If

            If d.Values.ContainsKey(DownloadParameter.FAMILY) Then
                Dim fv As FamilyValue = d.Values(DownloadParameter.FAMILY)
                ' Placeholders with DocId -1 and a default date, so any real comment is newer; the
                ' DocId > -1 checks below tell whether a real comment replaced them.
                Dim docCmt As New DocumentComment(-1, -1, -1, -1, "", New Date, New Types.User(-99, ""), New Date, New Types.User(-99, ""))
                Dim docCmtStat As String = ""
                Dim lastFamCmt As New DocumentComment(-1, -1, -1, -1, "", New Date, New Types.User(-99, ""), New Date, New Types.User(-99, ""))
                Dim lastFamCmtStat As String = ""
                Dim highValCmt As New DocumentComment(-1, -1, -1, -1, "", New Date, New Types.User(-99, ""), New Date, New Types.User(-99, ""))

                Dim highValCmtStat As String = ""
                ' Starts at 0, so a comment wins on the first clause of the value test only when
                ' its status Value is above 0.
                Dim docCmtValueMax As Long = 0


                ' Comments are scanned over every family member: lastFamCmt ends as the newest
                ' in the family, highValCmt as the one whose status has the highest Value.
                For Each sm As SipPatentMember In fv.List.Values
                    For Each dc As DocumentComment In sm.DocCmtCmtList.Values
                        If lastFamCmt.CrDate < dc.CrDate Then
                            lastFamCmt = dc
                            lastFamCmtStat = sm.DocCmtStatList(dc.StatId).Text
                        End If
                        If docCmtValueMax < sm.DocCmtStatList(dc.StatId).Value Or
                            (docCmtValueMax = sm.DocCmtStatList(dc.StatId).Value And (lastFamCmt.CrDate < dc.CrDate)) Then
                            highValCmt = dc
                            highValCmtStat = sm.DocCmtStatList(dc.StatId).Text
                            docCmtValueMax = sm.DocCmtStatList(dc.StatId).Value
                        End If

                    Next
                    ' The member matching this document supplies the FamId cell and the newest
                    ' comment on that member alone.
                    If sm.DocId = d.DocId Then
                        row.Item(GetColIdx(DataColumnType.FamId)) = sm.FamId
                        For Each dc As DocumentComment In sm.DocCmtCmtList.Values
                            If docCmt.CrDate < dc.CrDate Then
                                docCmt = dc
                                docCmtStat = sm.DocCmtStatList(dc.StatId).Text
                            End If
                        Next
                    End If
                    ' Every family member, the document itself included, is listed as CC, number
                    ' and kind code, optionally followed by its legal status.
                    Dim strPatFam As String = sm.CC & " " & sm.DocNo & " " & sm.KD
                    If ShowColumn.showCol.FamLegalStatCol Then strPatFam &= " (" & sm.LegalStatus.ToString & ")"

                    If astrPatFamLst Is Nothing Then astrPatFamLst = New List(Of String)
                    astrPatFamLst.Add(strPatFam)
                Next
                If docCmt.DocId > -1 Then
                    row.Item(GetColIdx(DataColumnType.LastDocCmt)) = docCmt.Comment
                    row.Item(GetColIdx(DataColumnType.LastDocCmtStat)) = docCmtStat
                    row.Item(GetColIdx(DataColumnType.DocCmtAuthor)) = CType(docCmt.CrUsr, Types.KeyNameType).Name
                    row.Item(GetColIdx(DataColumnType.DocCmtDate)) = docCmt.CrDate.ToString("yyyy.MM.dd")
                End If
                If lastFamCmt.DocId > -1 Then
                    row.Item(GetColIdx(DataColumnType.LastFamCmt)) = lastFamCmt.Comment
                    row.Item(GetColIdx(DataColumnType.LastFamCmtStat)) = lastFamCmtStat
                    row.Item(GetColIdx(DataColumnType.FamCmtAuthor)) = CType(lastFamCmt.CrUsr, Types.KeyNameType).Name
                    row.Item(GetColIdx(DataColumnType.FamCmtDate)) = lastFamCmt.CrDate.ToString("yyyy.MM.dd")
                End If
                If highValCmt.DocId > -1 Then
                    row.Item(GetColIdx(DataColumnType.HighValCmt)) = highValCmt.Comment
                    row.Item(GetColIdx(DataColumnType.HighValCmtStat)) = highValCmtStat
                    row.Item(GetColIdx(DataColumnType.ValCmtAuthor)) = CType(highValCmt.CrUsr, Types.KeyNameType).Name
                    row.Item(GetColIdx(DataColumnType.ValCmtDate)) = highValCmt.CrDate.ToString("yyyy.MM.dd")
                End If
            End If
            ' The server option is a template whose {LG} and {memid} placeholders receive the
            ' selected language and the member id; GetMemId yields 0 when no family entry matches.
            Dim linkstr As String = srvSet.ValStr("G_Lnk_LegStatInfo").Replace("{LG}", LocalisationDb.SelectedLng).Replace("{memid}", CStr(GetMemId(d)))
            row.Item(GetColIdx(DataColumnType.LegalStatLink)) = linkstr
            ' The PDF link carries the document's CC, number and kind code as query parameters.
            Dim imgLnk As String = "http://imageserver.example/PDF.aspx?cc=" & d.CC & "&docno=" & d.DocNo & "&kd=" & d.KD
            row.Item(GetColIdx(DataColumnType.PDFLink)) = imgLnk
            If Not mPatentList.ContainsKey(d.DocId) Then mPatentList.Add(d.DocId, GetPatent(d))
            ' The family list is sorted alphabetically and cut to MaxPatFamCnt lines by
            ' GetSortedArrLst.
            If Not astrPatFamLst Is Nothing Then
                astrPatFamLst.Sort()
                row.Item(GetColIdx(DataColumnType.Fam)) = GetSortedArrLst(astrPatFamLst, maxPatCnt)
            End If
            Tables(0).Rows.Add(row)
            mRowCount += 1
            ' Reset so the next document's family list starts empty.
            astrPatFamLst = Nothing
        Next
    End Sub


    ''' <summary>
    ''' Returns the member's FullName or an empty string; this text is what GetPatFromDocNo later
    ''' matches to map a row back to its patent.
    ''' </summary>
    Private Function GetDocNo(ByVal d As Document) As String
        If d.Values.ContainsKey(DownloadParameter.FAMILY) Then
            Dim fv As FamilyValue = d.Values(DownloadParameter.FAMILY)
            If fv.List.ContainsKey(d.DocId) Then
                Return fv.List.Item(d.DocId).FullName
            End If
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Returning Nothing from a Long function yields 0.
    ''' </summary>
    Private Function GetMemId(ByVal d As Document) As Long
        If d.Values.ContainsKey(DownloadParameter.FAMILY) Then
            Dim fv As FamilyValue = d.Values(DownloadParameter.FAMILY)
            If fv.List.ContainsKey(d.DocId) Then
                Return fv.List.Item(d.DocId).MemId
            End If
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Falls back to a new empty SipPatentMember when the family has no entry for this document.
    ''' </summary>
    Private Function GetPatent(ByVal d As Document) As SipPatentMember
        If d.Values.ContainsKey(DownloadParameter.FAMILY) Then
            Dim fv As FamilyValue = d.Values(DownloadParameter.FAMILY)
            If fv.List.ContainsKey(d.DocId) Then
                Return fv.List(d.DocId)
            End If
        End If
        Return New SipPatentMember
    End Function

    ''' <summary>
    ''' Each of the first maxCnt entries is followed by a line break: five entries with maxCnt 3
    ''' give three lines. With maxCnt 0 or below the exit test never matches and every entry is
    ''' included.
    ''' </summary>
    Private Function GetSortedArrLst(ByVal arrLst As List(Of String), ByVal maxCnt As Integer) As String
        Dim retVal As String = ""
        For idx As Integer = 0 To arrLst.Count - 1
            retVal &= arrLst(idx) & Environment.NewLine
            If idx = maxCnt - 1 Then Exit For
        Next
        Return retVal
    End Function

    ''' <summary>
    ''' Builds each segment's path, drops every path that appears followed by a backslash inside a
    ''' longer path, so only the deepest paths remain, then sorts with SgtComparer.
    ''' </summary>
    Private Function GetSortetSgtNmes(ByVal d As Document) As String
        Dim sv As SegmentValue = d.Values(DownloadParameter.SEGMENT)
        Dim sortsegNames As New List(Of String)
        Dim segNameToRemove As New List(Of String)
        For idx As Integer = 0 To sv.SgtList.Count - 1
            sortsegNames.Add(sv.GetSgtPath(sv.SgtList(idx)))
        Next
        ' --- do sub removing
        Try
            For Each snm As String In sortsegNames
                For Each snmRemove As String In sortsegNames
                    ' With paths A and A\B, the second contains A\ and is longer, so A is marked
                    ' for removal and only A\B is kept.
                    If InStr(snm, snmRemove & "\") > 0 Then
                        If snm.Length > snmRemove.Length Then segNameToRemove.Add(snmRemove)
                    End If
                Next
            Next
            ' Removal runs in a separate pass because changing sortsegNames while iterating it
            ' with For Each would throw.
            For Each snmRemove As String In segNameToRemove
                If sortsegNames.Contains(snmRemove) Then sortsegNames.Remove(snmRemove)
            Next
        Catch ex As Exception

        End Try
        ' Any exception in the removal pass leaves the list as it stood and sorting still runs;
        ' passing SgtList.Count as the limit keeps every remaining path.
        sortsegNames.Sort(New SgtComparer)
        Return GetSortedArrLst(sortsegNames, sv.SgtList.Count)
    End Function

    ''' <summary>
    ''' Resolves the row to its patent through the DocNo cell, then reads the cached text; returns
    ''' an empty string when nothing was stored for that part.
    ''' </summary>
    Public Function GetFullTextFromIdx(ByVal idx As Long, ByVal t As DownloadParameter) As String
        Dim pm As SipPatentMember = GetPatFromIdx(idx)
        Return GetFullText(pm.DocId, t)
    End Function

    ''' <summary>
    ''' Only TITLE and ABSTRACT are ever stored, so other parameters return an empty string.
    ''' </summary>
    Public Function GetFullText(ByVal docId As Long, ByVal t As DownloadParameter) As String
        If mFullTextList.ContainsKey(docId) AndAlso mFullTextList(docId).ContainsKey(t) Then
            Return mFullTextList(docId).Item(t)
        End If
        Return ""
    End Function

    ''' <summary>
    ''' The row's DocNo cell text is the only link between a row index and its patent member.
    ''' </summary>
    Public Function GetPatFromIdx(ByVal idx As Integer) As SipPatentMember
        Dim patId As String = CStr(Tables(0).Rows(idx).Item(GetColIdx(DataColumnType.DocNo)))
        Return GetPatFromDocNo(patId)
    End Function

    ''' <summary>
    ''' Compares full names case-insensitively in a linear scan; returns a new empty SipPatentMember
    ''' when no name matches.
    ''' </summary>
    Public Function GetPatFromDocNo(ByVal docNo As String) As SipPatentMember
        For Each pm As SipPatentMember In Me.PatentList.Values
            If pm.FullName.ToLower.Equals(docNo.ToLower) Then Return pm
        Next
        Return New SipPatentMember
    End Function

    ''' <summary>
    ''' Linear search over the column keys; when no column has the key, 0 is returned, which is the
    ''' DocNo column.
    ''' </summary>
    Public Function GetColIdx(ByVal key As Integer) As Integer
        Dim colIdx As Integer = 0
        For idx As Integer = 0 To Tables(0).Columns.Count - 1
            Dim dc As ResultListDataColumn = Tables(0).Columns(idx)
            If dc.Key = key Then
                colIdx = idx
                Exit For
            End If
        Next
        Return colIdx
    End Function

    ''' <summary>
    ''' Rows whose patent resolves to DocId 0 or less get a fresh copy of the placeholder image.
    ''' </summary>
    Public Function GetImageFromIndex(ByVal idx As Integer) As Image
        Dim pm As SipPatentMember = GetPatFromIdx(idx)
        If pm.DocId > 0 Then
            Return ImageList(pm.DocId)
        End If
        Return noPic.Clone
    End Function

    ''' <summary>
    ''' Both counts go through the row's patent DocId, so they reflect everything counted for that
    ''' document.
    ''' </summary>
    Public Function GetAppCount(ByVal idx As Integer) As Integer
        Return mAppCnt(GetPatFromIdx(idx).DocId)
    End Function


    Public Function GetInvCount(ByVal idx As Integer) As Integer
        Return mInvCnt(GetPatFromIdx(idx).DocId)
    End Function

    ''' <summary>
    ''' Keyed by row index, so a row whose document had no IPC data returns 0 here.
    ''' </summary>
    Public Function GetIpcCount(ByVal idx As Integer) As Integer
        If mIpcIdxList.ContainsKey(idx) Then
            Return mIpcIdxList.Item(idx).Count
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Returns Nothing, not an empty array, for rows with no IPC data.
    ''' </summary>
    Public Function GetIpcItms(ByVal idx As Integer) As IPCItem()
        If mIpcIdxList.ContainsKey(idx) Then
            Return mIpcIdxList.Item(idx).ToArray
        End If
        Return Nothing
    End Function

End Class
