' Holds the per-document and per-page state for loading documents from this source, and parses the
' HTML and PDF responses that update that state. DeLoadItem normalizes the country code, document
' number and kind code lazily through convertNumbers and joins them into depDocId.
' readSearchResponse fills the page count and section positions on the item and gives every page a
' link and an id. readMenuResponse and readMenuForwardResponse refine per-page ids and links from
' navigation anchors, and readPdfResponse stores the image bytes of one page. Each reader reports
' its outcome as a DeException whose num is ERR_NONE on success, instead of throwing.
Namespace Download.De
  Friend Class DeLoadItem
    Inherits LoadItemSep

    ''' <summary>
    ''' Shared by all instances, so one kind-code lookup table serves every document.
    ''' </summary>
    Private Shared m_oConcLst As New DeConcordance

    ''' <summary>
    ''' Only stored and returned through deSession; nothing in this class reads it.
    ''' </summary>
    Private m_oDeSession As DeHttpSession
    Private m_sDepCC As String
    Private m_sDepDocNo As String
    Private m_sDepKd As String
    ''' <summary>
    ''' Inquiry stage of the whole document; the loader builds a search request while it is
    ''' DP_SEARCH and moves it to DP_END once a good search response has been handled.
    ''' </summary>
    Private m_lDepProcess As eDepInqProcess
    Private m_sPdfLink As String


    Public Sub New(ByVal oRelatedDoc As DownloadDocument)
      MyBase.new(oRelatedDoc)
    End Sub


    Public Overrides ReadOnly Property loaderId() As Integer
      Get
        Return DeDownload.iGlobalId
      End Get
    End Property

    Public Property deSession() As DeHttpSession
      Get
        Return m_oDeSession
      End Get
      Set(ByVal Value As DeHttpSession)
        m_oDeSession = Value
      End Set
    End Property

    ''' <summary>
    ''' Each dep* getter calls convertNumbers first, so the parsed values are ready whichever
    ''' property is read first; convertNumbers returns at once while m_bConverted is set.
    ''' </summary>
    Public ReadOnly Property depCc() As String
      Get
        convertNumbers()
        Return m_sDepCC
      End Get
    End Property
    Public ReadOnly Property depDocNo() As String
      Get
        convertNumbers()
        Return m_sDepDocNo
      End Get
    End Property
    Public ReadOnly Property depKd() As String
      Get
        convertNumbers()
        Return m_sDepKd
      End Get
    End Property
    ''' <summary>
    ''' The three parsed parts are concatenated, e.g. country DE, number 123 and a looked-up kind A1
    ''' give DE000000000123A1, because the number is padded to 12 characters.
    ''' </summary>
    Public ReadOnly Property depDocId() As String
      Get
        convertNumbers()
        Return m_sDepCC & m_sDepDocNo & m_sDepKd
      End Get
    End Property
    Public Property depProcess() As eDepInqProcess
      Get
        Return m_lDepProcess
      End Get
      Set(ByVal Value As eDepInqProcess)
        m_lDepProcess = Value
      End Set
    End Property

    Public Enum eDepInqProcess
      DP_SEARCH
      DP_MENUFIRST
      DP_END
    End Enum

    ''' <summary>
    ''' Skips the work once converted; otherwise the base class fills sCc, sDocNo and sKd first, and
    ''' the padded number and the looked-up kind are derived from those.
    ''' </summary>
    Protected Overrides Sub convertNumbers()
      If m_bConverted Then Exit Sub
      MyBase.convertNumbers()
      m_sDepCC = sCc
      m_sDepDocNo = parseDocNo(sCc, sDocNo, sKd)
      m_sDepKd = parseKd(sCc, sDocNo, sKd)
    End Sub
    Private Function parseDocNo(ByVal sCc As String, ByVal sDocNo As String, ByVal sKd As String) As String
      ' Left-pads with zeros to 12 characters, e.g. 4711 becomes 000000004711; a value of 12 or
      ' more characters comes back unchanged.
      sDocNo = sDocNo.PadLeft(12, "0"c)
      Return sDocNo
    End Function
    ''' <summary>
    ''' Returns an empty kind in the cases below and otherwise the concordance's mapping of country
    ''' and kind; a non-numeric number skips every check and goes straight to the lookup.
    ''' </summary>
    Private Function parseKd(ByVal sCc As String, ByVal sDocNo As String, ByVal sKd As String) As String
      Dim lNo As Long

      If Not IsNumeric(sDocNo) Then
        Return m_oConcLst.getKd(sCc, sKd)
      End If

      ' A numeric value that fails Long parsing (too large, or with a decimal point) is tried
      ' again without its first two characters; a value of two characters or fewer then yields an
      ' empty kind.
      If Long.TryParse(sDocNo, lNo) Then
      ElseIf sDocNo.Length > 2 Then
        If Not Long.TryParse(sDocNo.Substring(2), lNo) Then
          Return ""
        End If
      Else
        Return ""
      End If

      ' For US, a parsed number above 2000000 yields an empty kind, e.g. 2500000 returns "" while
      ' 1999999 goes on to the lookup.
      If sCc = "US" And lNo > 2000000 Then Return ""

      Return m_oConcLst.getKd(sCc, sKd)

    End Function

    ''' <summary>
    ''' Makes the base class create a DeLoadItemPage for every page, which is what lets depg return
    ''' base pages as DeLoadItemPage.
    ''' </summary>
    Protected Overrides Function createPage() As LoadItemPage
      Return New DeLoadItemPage(relatedDoc)
    End Function
    ''' <summary>
    ''' Default indexer, so oPat(n) returns page n from the base pg collection typed as
    ''' DeLoadItemPage.
    ''' </summary>
    Default Public Overloads ReadOnly Property depg(ByVal pgno As Integer) As DeLoadItemPage
      Get
        Return MyBase.pg(pgno)
      End Get
    End Property

    Public Structure PatInfo
      Dim iDescFr As Short
      Dim iClmFr As Short
      Dim iImgFr As Short
    End Structure
  End Class

  ''' <summary>
  ''' Per-page state: the id and link found for the page and the stage of its retrieval, which
  ''' starts at DP_PDF.
  ''' </summary>
  Friend Class DeLoadItemPage
    Inherits LoadItemPage

    Private m_sDepId As String = ""
    Private m_sPdfLink As String = ""
    Private m_lDepProcess As eDepRetProcess = eDepRetProcess.DP_PDF

    Public Sub New(ByVal oDoc As DownloadDocument)
      MyBase.New(oDoc)
    End Sub

    Public Property depId() As String
      Get
        Return m_sDepId
      End Get
      Set(ByVal Value As String)
        m_sDepId = Value
      End Set
    End Property
    Public Property pdfLink() As String
      Get
        Return m_sPdfLink
      End Get
      Set(ByVal Value As String)
        m_sPdfLink = Value
      End Set
    End Property
    ''' <summary>
    ''' A page counts as loadable only when the base conditions hold and a depId has been assigned,
    ''' which the search and menu readers do.
    ''' </summary>
    Public Overrides ReadOnly Property canBeLoaded() As Boolean
      Get
        If MyBase.canBeLoaded And m_sDepId.Length > 0 Then Return True
        Return False
      End Get
    End Property
    Public Property depProcess() As eDepRetProcess
      Get
        Return m_lDepProcess
      End Get
      Set(ByVal Value As eDepRetProcess)
        m_lDepProcess = Value
      End Set
    End Property

    ''' <summary>
    ''' DP_PDF fetches the page, DP_MENUFORWARD follows the next-page link to learn the id of a
    ''' later page, and DP_END marks the page done.
    ''' </summary>
    Public Enum eDepRetProcess
      DP_PDF
      DP_MENUFORWARD
      DP_END
    End Enum
  End Class

  ''' <summary>
  ''' Holds no state; every method takes a completed request and writes into the item and pages that
  ''' the request references.
  ''' </summary>
  Friend Class DeReader

    ''' <summary>
    ''' Marker strings are matched literally against the raw HTML, so they keep the entity encoding
    ''' used in the markup.
    ''' </summary>
    Private Const SEARCH_MENU As String = "title=""N&auml;chste Seite des aktuellen Dokuments"""
    Private Const SEARCH_NEXTPAGE As String = "N&auml;chste Seite des aktuellen Dokuments"
    Private Const SEARCH_PDFLINK As String = "javascript:loadPagePDF('"
    Private Const SEARCH_NOHITS As String = "Kein PDF vorhanden"
    Private Const strBeginnMenuUrlumstell As String = "&Cl="

    ''' <summary>
    ''' Link titles that readMenuResponse maps to section positions; TYP_FP and TYP_ABST are not
    ''' compared there.
    ''' </summary>
    Private Const TYP_BIB As String = "Bibliographische Daten"
    Private Const TYP_FP As String = "1. Seite"
    Private Const TYP_ABST As String = "Abstract"
    Private Const TYP_DSC As String = "Beschreibung"
    Private Const TYP_CLM As String = "Anspr&uuml;che"
    Private Const TYP_FIG As String = "Zeichnung"
    Private Const TYP_REP As String = "Search Report"


    Private Const SEARCH_PDFURL As String = "/DepatisNet/jsp2"

    ''' <summary>
    ''' Finds the next-page marker and walks back to the nearest preceding href to get the quoted
    ''' URL; if its pdfpage parameter is numeric, that page gets the URL's docid and the URL itself
    ''' as its link. A missing marker or closing quote still returns ERR_NONE and changes no page.
    ''' </summary>
    Public Function readMenuForwardResponse(ByVal oReq As DeHttpRequest) As DeException
      Try
        Dim iFr, iTo As Integer
        Dim oT As IsTools

        If Not oReq.wasSuccessful Then Return New DeException(DeException.ERR_REQUESTFAILED, oReq.pat, oReq.pgno)

        Dim sData As String
        Dim oEx As DeException = New DeException(DeException.ERR_NONE, oReq.pat, oReq.pgno)
        Dim oPg As DeLoadItemPage
        iFr = 0
        iTo = 0

        sData = oReq.recvDataString
        oPg = oReq.pat(oReq.pgno)

        iFr = sData.IndexOf(SEARCH_NEXTPAGE)

        If iFr < 0 Then Return oEx

        ' LastIndexOf searches backwards from the marker, so the href found is the last one before
        ' the marker text; adding the attribute length makes iFr point at the first URL character.
        iFr = sData.LastIndexOf("href=""", iFr) + "href=""".Length
        iTo = sData.IndexOf("""", iFr)

        If iTo < 0 Then Return oEx
        oT = New IsTools

        Dim sUrl, sPgNo, sDocid As String

        sUrl = makeCleanUrl(sData.Substring(iFr, iTo - iFr))

        sPgNo = oT.GetUrlParamValue(sUrl, "pdfpage")
        If IsNumeric(sPgNo) Then

          Dim iPgNo As Integer = Integer.Parse(sPgNo)

          sDocid = oT.GetUrlParamValue(sUrl, "docid")

          oReq.pat.depg(iPgNo).depId = sDocid
          oReq.pat.depg(iPgNo).pdfLink = sUrl

        End If

        Return oEx
      Catch
        Return New DeException(DeException.ERR_REQUESTFAILED, oReq.pat, oReq.pgno)
      End Try
    End Function


    ''' <summary>
    ''' An empty body is reported as page not found; otherwise the body is parsed as a PDF document
    ''' and its image extracted.
    ''' </summary>
    Public Function readPdfResponse(ByVal oReq As DeHttpRequest) As DeException
      Try
        If Not oReq.wasSuccessful Then Return New DeException(DeException.ERR_REQUESTFAILED, oReq.pat, oReq.pgno)
        If oReq.recvDataBinary Is Nothing Then Return New DeException(DeException.ERR_REQUESTEDPAGENOTFOUND, oReq.pat, oReq.pgno)

        Dim oEx As DeException = New DeException(DeException.ERR_NONE, oReq.pat, oReq.pgno)
        Dim oPat As DeLoadItem = oReq.pat
        Dim oPg As DeLoadItemPage = oPat(oReq.pgno)
        Dim oD As IxsaLix.Data.PDF.Document

        oD = New IxsaLix.Data.PDF.Document(oReq.recvDataBinary)

        Dim abStream() As Byte = Nothing
        ' Up to three attempts are made because ExtractImage may throw; the loop ends after the
        ' first call that returns, even if it returns Nothing.
        Dim lRt As Long = 3
        Dim bOk As Boolean = False

        Do While lRt > 0 And Not bOk
          lRt -= 1
          Try
            abStream = oD.ExtractImage()
            bOk = True
          Catch
          End Try
        Loop

        oD = Nothing

        ' If all attempts threw, the result is request failed; a Nothing result gives page not
        ' found; otherwise the bytes become the page data.
        If Not bOk Then
          oEx.num = DeException.ERR_REQUESTFAILED
        ElseIf abStream Is Nothing Then
          oEx.num = DeException.ERR_REQUESTEDPAGENOTFOUND
        Else
          oPg.Data = abStream
        End If

        Return oEx

      Catch
        Return New DeException(DeException.ERR_REQUESTFAILED, oReq.pat, oReq.pgno)
      End Try
    End Function

    ''' <summary>
    ''' Scans the anchors between the funktionsNav list start and the next closing ul tag; each
    ''' anchor's pdfpage picks the page it describes, and its title picks which section position
    ''' that page marks. Any anchor without a numeric pdfpage ends the scan with document not found.
    ''' </summary>
    Public Function readMenuResponse(ByVal oReq As DeHttpRequest) As DeException
      Try
        If Not oReq.wasSuccessful Then Return New DeException(DeException.ERR_REQUESTFAILED, oReq.pat)

        Dim sData As String
        Dim iBeg, iEnd, iUrlBeg, iUrlEnd, iTypBeg, iTypEnd, iHref As Integer
        Dim oEx As DeException = New DeException(DeException.ERR_NONE, oReq.pat)
        Dim oPat As DeLoadItem = oReq.pat
        Dim sTyp As String
        Dim oT As New IsTools
        Dim iPgNo As Integer


        sData = oReq.recvDataString


        iBeg = 0
        iEnd = 0
        iUrlBeg = 0


        oEx.num = DeException.ERR_NONE


        iBeg = sData.IndexOf("<ul id=""funktionsNav"">")
        If iBeg < 0 Then
          oEx.num = DeException.ERR_REQUESTEDDOCNOTFOUND
          Return oEx
        End If
        iEnd = sData.IndexOf("</ul>", iBeg)

        iHref = sData.IndexOf("<a href=""", iBeg)

        If iHref <= 0 Then
          oEx.num = DeException.ERR_REQUESTEDDOCNOTFOUND
          Return oEx
        End If

        ' If no closing ul follows, iEnd is -1 and the loop body does not run.
        Do While iHref > 0 And iHref < iEnd
          iUrlBeg = iHref + "<a href=""".Length
          iUrlEnd = sData.IndexOf("""", iUrlBeg)

          Dim sUrl As String = makeCleanUrl(sData.Substring(iUrlBeg, iUrlEnd - iUrlBeg))

          Dim sPgNo As String = oT.GetUrlParamValue(sUrl, "pdfpage")

          If Not IsNumeric(sPgNo) Then
            oEx.num = DeException.ERR_REQUESTEDDOCNOTFOUND
            Return oEx
          End If

          iPgNo = Integer.Parse(sPgNo)
          Dim sDocid As String = oT.GetUrlParamValue(sUrl, "docid")

          ' Keeps the longest docid seen for a page, so an empty or shorter id from a later anchor
          ' does not replace a longer one.
          If sDocid.Length > oPat.depg(iPgNo).depId.Length Then
            oPat.depg(iPgNo).depId = sDocid
            oPat.depg(iPgNo).pdfLink = sUrl
          End If

          ' The title comes from the first title attribute at or after the anchor start.
          iTypBeg = sData.IndexOf("title=""", iHref) + "title=""".Length
          iTypEnd = sData.IndexOf("""", iTypBeg)

          sTyp = sData.Substring(iTypBeg, iTypEnd - iTypBeg)

          If sTyp = TYP_BIB Then
            oPat.bibPos = iPgNo
          End If
          If sTyp = TYP_DSC Then
            oPat.dscPos = iPgNo
          End If
          If sTyp = TYP_CLM Then
            oPat.clmPos = iPgNo
          End If
          If sTyp = TYP_FIG Then
            oPat.figPos = iPgNo
          End If
          If sTyp = TYP_REP Then
            oPat.repPos = iPgNo
          End If

          iHref = sData.IndexOf("<a href=""", iHref + 1)

        Loop

        ' Defaults the bibliographic position to page 1 when no anchor set it; the inquiry is
        ' marked done only when a page count is already known.
        If oPat.bibPos < 0 Then
          oPat.bibPos = 1
        End If

        If oPat.pgCnt > 0 Then
          oPat.inqDone = True
        End If


        Return oEx
      Catch
        Return New DeException(DeException.ERR_REQUESTFAILED, oReq.pat)
      End Try
    End Function


    ''' <summary>
    ''' Bodies shorter than 5000 characters count as no hit. The first URL starting with the PDF
    ''' path, up to the next single quote, is read for the parameters NrFaxPages, Bi, AB, Cl, De, Sr
    ''' and Dr, with 1 or the item's current value passed as the third argument.
    ''' </summary>
    Public Function readSearchResponse(ByVal oReq As DeHttpRequest) As DeException
      Try
        If Not oReq.wasSuccessful Then Return New DeException(DeException.ERR_REQUESTFAILED, oReq.pat)

        Dim sData As String
        Dim iBeg, iEnd, iSearchStart As Integer
        Dim oEx As DeException = New DeException(DeException.ERR_NONE, oReq.pat)
        Dim oPat As DeLoadItem = oReq.pat
        Dim oT As New IsTools


        sData = oReq.recvDataString


        iBeg = 0
        iEnd = 0
        iSearchStart = 0


        If sData.Length < 5000 Then
          oEx.num = DeException.ERR_REQUESTEDDOCNOTFOUND
          Return oEx
        End If


        iBeg = sData.IndexOf(SEARCH_PDFURL)
        Dim sBegUrl As String
        If iBeg >= 0 Then
          iEnd = sData.IndexOf("'", iBeg)
          sBegUrl = makeCleanUrl(sData.Substring(iBeg, iEnd - iBeg))
        Else
          oEx.num = DeException.ERR_REQUESTEDDOCNOTFOUND
          Return oEx
        End If


        oPat.pgCnt = oT.GetUrlParamValueLng(sBegUrl, "NrFaxPages", 1)
        oPat.bibPos = oT.GetUrlParamValueLng(sBegUrl, "Bi", oPat.bibPos)
        oPat.abstPos = oT.GetUrlParamValueLng(sBegUrl, "AB", oPat.abstPos)
        oPat.clmPos = oT.GetUrlParamValueLng(sBegUrl, "Cl", oPat.clmPos)
        oPat.dscPos = oT.GetUrlParamValueLng(sBegUrl, "De", oPat.dscPos)
        oPat.repPos = oT.GetUrlParamValueLng(sBegUrl, "Sr", oPat.repPos)
        oPat.figPos = oT.GetUrlParamValueLng(sBegUrl, "Dr", oPat.figPos)

        If oPat.pgCnt > 0 Then
          oPat.inqDone = True

          Dim iPgNo As Integer

          Dim oPg As DeLoadItemPage

          ' Every page from 1 to pgCnt gets the same fixed link and the document id, which gives
          ' each page the depId that canBeLoaded requires.
          For iPgNo = 1 To oPat.pgCnt

            oPg = oPat.depg(iPgNo)
            oPg.pdfLink = "http://depatisnet.dpma.de:80/DepatisNet/depatisnet/TARDOCUMENT_null.pdf?window=1&space=menu&content=pdf&action=showpdf&docid=&so=desc&sf=vn&firstdoc=0&struct=&Pts=&Pa=&We=&Sr=1&Eam=&Cor=&pdfpage=1&origin=pdf_window&pdfres=300"
            oPg.depId = oPat.depDocId

          Next

        End If


        Return oEx
      Catch
        Return New DeException(DeException.ERR_REQUESTFAILED, oReq.pat)
      End Try
    End Function

    ''' <summary>
    ''' Undoes HTML escaping of ampersands so the URL parameters can be read; other entities are
    ''' left as they are.
    ''' </summary>
    Private Function makeCleanUrl(ByVal sUrl As String) As String
      Return sUrl.Replace("&amp;", "&")
    End Function

  End Class

End Namespace
