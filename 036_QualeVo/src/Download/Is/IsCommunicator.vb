' Talks to the image server for a set of download items and turns its reply into item status, page
' data and download events. The three public request methods differ only in the mode number
' written into each document node. sendPatents builds one request holding every item through
' addDocument, plus createPageRequestDetails when pages are fetched, sends it synchronously and
' hands the reply to readResponse. readResponse picks the timeout, error or normal path, and the
' normal path parses documents and pages while events are held back in the DownloadEventManager.
' Events are raised only once downloadEvents has been read, since reading it creates the manager.
Imports QualeVo.common.SipClientCommunicator
Imports IxsaLix.utils.XMLUTILS
Imports QualeVo.Common

Namespace Download.Is

Friend Class IsCommunicator
  Inherits common.SipClientCommunicator.ClientCommunicator
  Implements DownloadEventRaiser

  Private m_oEvents As DownloadEventManager
  Private Const RQID_ERROR As Integer = -1
  Private Const RQID_IMAGESERVER As Integer = 4

  Private Const DRM_GETINIT As Integer = 6
  Private Const DRM_QUERYALL As Integer = 103
  Private Const DRM_GETSOME As Integer = 106


  Private Shared _Instance As IsCommunicator

  ''' <summary>
  ''' Wraps a document status word from the server; the enum holds two masks, DS_SRV over the low
  ''' byte and DS_ERR over bits 24 to 30, each followed by the values that can appear inside it.
  ''' </summary>
  Private Class DocumentStatus
    Inherits common.FlagField

    Public Sub New(ByVal lFlags As Integer)
      setFlag(lFlags)
    End Sub

    Public Function isError() As Boolean
      Return Me.isPartlySet(eDocumentStatus.DS_ERR)

    End Function

    Public Enum eDocumentStatus As Integer
      DS_SRV = &HFF
        DS_SRV_NA = 0
        DS_SRV_QUERIED = 8
        DS_SRV_INITIALIZED = 16
      DS_ERR = &H7F000000
        DS_ERR_NOTFOUND_SIP = &H1000000
        DS_ERR_NOTFOUND_PUBEP = &H2000000
        DS_ERR_NOTFOUND_PUBDE = &H4000000
    End Enum

    Public Function getError() As eDocumentStatus
      Return Me.getSet(eDocumentStatus.DS_ERR)
    End Function
    Public Function getServer() As eDocumentStatus
      Return Me.getSet(eDocumentStatus.DS_SRV)

    End Function

  End Class

  ''' <summary>
  ''' Same scheme for a page status word: PS_SRV covers the low byte and PS_TYP covers bits 16 to
  ''' 23, where the five section types take the values 1 to 5.
  ''' </summary>
  Private Class PageStatus
    Inherits common.FlagField
    Public Enum ePageStatus As Integer
      PS_SRV = &HFF
        PS_SRV_UNKNOWN = 0
        PS_SRV_AVAILABLE = 2
        PS_SRV_WORKING = 4
        PS_SRV_QUERIED = 8
      PS_TYP = &HFF0000
        PS_TYP_BIB = &H10000
        PS_TYP_DSC = &H20000
        PS_TYP_CLM = &H30000
        PS_TYP_FIG = &H40000
        PS_TYP_REP = &H50000
    End Enum

    Public Sub New(ByVal lFlags As Integer)
      setFlag(lFlags)
    End Sub

    Public Function getTyp() As ePageStatus
      Return Me.getSet(ePageStatus.PS_TYP)

    End Function
    Public Function getServer() As ePageStatus
      Return Me.getSet(ePageStatus.PS_SRV)

    End Function
  End Class

  ''' <summary>
  ''' Until the first read, m_oEvents stays Nothing and every raise in this class is skipped. Close
  ''' drops the manager, so a later read creates a new one without the earlier handlers or block
  ''' count.
  ''' </summary>
  Public ReadOnly Property downloadEvents() As DownloadEventManager Implements DownloadEventRaiser.downloadEvents
    Get
      If m_oEvents Is Nothing Then
        m_oEvents = New DownloadEventManager
      End If
      Return m_oEvents
    End Get
  End Property

  Public Sub New()
    MyBase.New(New common.SipClientCommunicator.Info("DorviRen IS Module", "2.0.0", True), 3)
  End Sub

  Public Overrides Sub Close()
    m_oEvents = Nothing
    MyBase.Close()
  End Sub

  ''' <summary>
  ''' All three entry points send the same item table with a different mode (DRM_GETINIT,
  ''' DRM_QUERYALL or DRM_GETSOME); only DRM_GETSOME adds page lists to the request.
  ''' </summary>
  Public Sub getIsStatus(ByVal oPats As Hashtable, _
   ByRef oEx As IsException)
    sendPatents(oPats, DRM_GETINIT, oEx)

  End Sub

  Public Sub queryOnServer(ByVal oPats As Hashtable, _
   ByRef oEx As IsException)
    sendPatents(oPats, DRM_QUERYALL, oEx)

  End Sub

  Public Sub downloadFromServer(ByVal oPats As Hashtable, _
   ByRef oEx As IsException)
    sendPatents(oPats, DRM_GETSOME, oEx)

  End Sub

  ''' <summary>
  ''' oPats must be keyed by cc, docno and kd joined with no separator, because readIsResponse looks
  ''' up reply documents by that exact key. oEx starts as ERR_NONE, and an empty table returns here
  ''' with no request and no events.
  ''' </summary>
  Private Sub sendPatents(ByVal oPats As Hashtable, _
       ByVal lMethod As Integer, _
       ByRef oEx As IsException)
    Dim oPat As IsLoadItem
    Dim oExSingle As IsException
    Dim oReq As Request = createRequest()

    oEx = New IsException(IsException.ERR_NONE)

    If oPats.Count = 0 Then
      Exit Sub
    End If

    For Each oPat In oPats.Values
      addDocument(oReq, oPat, lMethod)
    Next

    Dim oRes As Response = sendSync(oReq)

    readResponse(oRes, oPats, lMethod, oEx)
    ' Completion is reported once per item after the whole reply is processed. Items marked
    ' unavailable get their own not-found exception. Every other item gets the same shared oEx,
    ' whose pat is rewritten on each pass and ends on the last item enumerated.
    If Not m_oEvents Is Nothing Then
      For Each oPat In oPats.Values
        oEx.pat = oPat
        If oPat.imgSrvStat = IsLoadItem.eImgSrvStat.IS_NOTAVAILABLE Then
          oExSingle = New IsException(IsException.ERR_REQUESTEDDOCNOTFOUND, oPat)
        Else
          oExSingle = oEx
        End If

        m_oEvents.RaisePatRequestDone(oPat, oExSingle)
      Next
    End If
  End Sub

  Private Shadows Function sendSync(ByVal oReq As Request) As Response

    Return MyBase.sendSync(oReq)


  End Function
  Private Shadows Function sendASync(ByVal oReq As Request) As Boolean

    Return MyBase.sendASync(oReq)


  End Function

  Private Function createRequest() As Request
    Dim oReq As New Request(RQID_IMAGESERVER)


    Return oReq
  End Function

  ''' <summary>
  ''' A Nothing reply counts as a timeout and marks every item server-down. A resTyp other than the
  ''' error or image-server id is ignored, which leaves oEx at ERR_NONE and item status untouched.
  ''' </summary>
  Private Sub readResponse(ByVal oRes As Response, _
                           ByVal oPats As Hashtable, _
                           ByVal lMethod As Integer, _
                           ByRef oEx As IsException)

    If oRes Is Nothing Then
      oEx = New IsException(IsException.IS_TIMEOUT)
      For Each oPat As IsLoadItem In oPats.Values
        oPat.imgSrvStat = IsLoadItem.eImgSrvStat.IS_SERVERDOWN
      Next
      Exit Sub
    End If
    Select Case oRes.resTyp

      Case RQID_ERROR
        readErrorResponse(oRes, oPats, lMethod, oEx)

      Case RQID_IMAGESERVER
        readIsResponse(oRes, oPats, lMethod, oEx)

    End Select

  End Sub

  Private Sub readErrorResponse(ByVal oRes As Response, _
                           ByVal oPats As Hashtable, _
                           ByVal lMethod As Integer, _
                           ByRef oEx As IsException)

    Static bShown As Boolean = False
    ' Static, so iLastNo keeps the last error number across calls and a box shows only when the number
    ' changes. A number of 0, also used when it is missing or not numeric, shows no box unless the
    ' last shown number was different.
    Static iLastNo As Integer = 0

    Dim iNo As Integer = 0
    Dim sTxt As String = ""

    ' With no error node, the number stays 0 and a plain offline exception is used. Otherwise the
    ' server's number and message are read, and the message is carried in param.
    If oRes.moveTo("error") Is Nothing Then
      oEx = New IsException(IsException.IS_OFFLINE)
    Else
      Integer.TryParse(oRes.getSubNodeValue("number"), iNo)
      sTxt = oRes.getSubNodeValue("message")
      oEx = New IsException(IsException.IS_OFFLINEMESSAGE)
      oEx.param = sTxt
    End If

    If iNo <> iLastNo Then
      iLastNo = iNo
        MBox(oEx.Message, MessageBox.SipmboxStyle.vbInformation, "", "", 0, 0)
    End If

    ' Whatever the error, every item in the request is marked server-down.
    For Each oPat As IsLoadItem In oPats.Values

      oPat.imgSrvStat = IsLoadItem.eImgSrvStat.IS_SERVERDOWN
    Next

  End Sub


  Private Sub readIsResponse(ByVal oRes As Response, _
                           ByVal oPats As Hashtable, _
                           ByVal lMethod As Integer, _
                           ByRef oEx As IsException)
    Dim iDocsDone As Integer = 0
    Dim lT1 As Integer
    Dim lT2 As Integer
    Dim lT3 As Integer


    lT1 = System.Environment.TickCount

    ' Holds blockable events while the reply is parsed, so listeners see ResponseStart first and
    ' then all document and page events in one burst when block is cleared below.
    If Not m_oEvents Is Nothing Then
      m_oEvents.block = True
    End If

    If Not oRes.moveTo("documents\document") Is Nothing Then

      While Not oRes.EOF
        Dim sCc As String = oRes.getSubNodeValue("cc")
        Dim sDocno As String = oRes.getSubNodeValue("docno")
        Dim sKd As String = oRes.getSubNodeValue("kd")
        Dim oDocNode As System.Xml.XmlNode = oRes.location
        Dim oPat As IsLoadItem

        ' A reply document whose joined cc, docno and kd key is not in the table is skipped
        ' without touching anything.
        If oPats.Contains(sCc & sDocno & sKd) Then
          oPat = DirectCast(oPats(sCc & sDocno & sKd), IsLoadItem)
          ' Any parse failure inside this block marks the item unavailable and restores the cursor
          ' to its document node. That way the moveNext below still steps to the next document,
          ' whatever depth the failure left the cursor at.
          Try

            Dim oDocumentStatus As New IsCommunicator.DocumentStatus(Integer.Parse(oRes.getSubNodeValue("status")))
            Dim oNewStat As IsLoadItem.eImgSrvStat

            ' QUERIED is tested first, so a status that passes both tests gives IS_LOADING, and
            ' one that passes neither gives IS_NOTAVAILABLE.
            If oDocumentStatus.isSet(IsCommunicator.DocumentStatus.eDocumentStatus.DS_SRV_QUERIED) Then
              oNewStat = IsLoadItem.eImgSrvStat.IS_LOADING

            ElseIf oDocumentStatus.isSet(IsCommunicator.DocumentStatus.eDocumentStatus.DS_SRV_INITIALIZED) Then

              oNewStat = IsLoadItem.eImgSrvStat.IS_COMPLETE
            Else
              oNewStat = IsLoadItem.eImgSrvStat.IS_NOTAVAILABLE
            End If

            If oPat.imgSrvStat <> oNewStat Then
              oPat.imgSrvStat = oNewStat
            End If
            If Not oRes.move("pages") Is Nothing Then
              oPat.pgCnt = Integer.Parse(oRes.attribValue("pagecount"))

              oPat.bibPos = Integer.Parse(oRes.attribValue("startbib"))
              oPat.dscPos = Integer.Parse(oRes.attribValue("startdsc"))
              oPat.clmPos = Integer.Parse(oRes.attribValue("startclm"))
              oPat.figPos = Integer.Parse(oRes.attribValue("startfig"))
              oPat.repPos = Integer.Parse(oRes.attribValue("startrep"))


              ' Document info is announced only for unsaved items with at least one page, and
              ' inqDone is set only when that event was actually raised.
              If oPat.Saved = False And oPat.pgCnt > 0 Then
                If Not m_oEvents Is Nothing Then
                  m_oEvents.RaiseGotDocInfo(oPat)
                  oPat.inqDone = True
                End If
              End If

              If Not oRes.move("page") Is Nothing Then


                While Not oRes.EOF
                  Dim iPgNo As Integer = Integer.Parse(oRes.getSubNodeValue("no"))
                  Dim oPageStatus As IsCommunicator.PageStatus = New IsCommunicator.PageStatus(Integer.Parse(oRes.getSubNodeValue("status")))
                  ' A page numbered past pagecount raises pgCnt; for example, pagecount 10 with a
                  ' page numbered 12 leaves pgCnt at 12.
                  If iPgNo > oPat.pgCnt Then
                    oPat.pgCnt = iPgNo

                  End If

                  Dim oPage As IsLoadItemPage = DirectCast(oPat(iPgNo), IsLoadItemPage)
                  oPage.isStatus = oPageStatus.getServer

                  If Not oRes.move("data") Is Nothing Then
                    ' Data of a page already marked Done is not replaced. bRaise always comes back
                    ' True, so page data is always announced after the status change, with -1 for
                    ' rotation and zoom.
                    If Not oPage.Done Then
                      Dim bRaise As Boolean = True
                      oPage.Data = oRes.getNodeValueB
                      If Not m_oEvents Is Nothing Then
                        m_oEvents.RaisePageStatusChanged(oPat, iPgNo, IsDefs.IStatusCode.PG_AVAILABLE, oPat.pgTyp(iPgNo), bRaise)
                        If bRaise Then
                          m_oEvents.RaiseGotPageData(oPat, iPgNo, DirectCast(oPage, LoadItemPage).Data, -1, -1)
                        End If
                      End If
                    End If
                    ' Each moveUp undoes one downward move (into data, then the page list, then
                    ' pages), so the cursor is back on the document node when the outer loop calls
                    ' moveNext.
                    oRes.moveUp()
                  End If

                  oRes.moveNext()

                End While
                oRes.moveUp()
              End If
              oRes.moveUp()
            End If

          Catch ex As Exception
            oPat.imgSrvStat = IsLoadItem.eImgSrvStat.IS_NOTAVAILABLE
            oRes.location = oDocNode
          End Try
        End If

        oRes.moveNext()
      End While
      oRes.moveUp()

      ' Items the reply never mentioned, still checking or unknown, become unavailable. This runs
      ' only when the reply had at least one document node.
      For Each oPat As IsLoadItem In oPats.Values

        If oPat.imgSrvStat = IsLoadItem.eImgSrvStat.IS_CHECKING Or oPat.imgSrvStat = IsLoadItem.eImgSrvStat.IS_UNKNOWN Then
          oPat.imgSrvStat = IsLoadItem.eImgSrvStat.IS_NOTAVAILABLE

        End If
      Next

    End If
    lT2 = System.Environment.TickCount - lT1

    lT1 = System.Environment.TickCount
    ' ResponseStart cannot be blocked, so it fires before the queued events. Clearing block then
    ' drains those events once the count reaches zero, and ResponseEnd follows.
    If Not m_oEvents Is Nothing Then
      m_oEvents.RaiseResponseStart()
    End If

    If Not m_oEvents Is Nothing Then
      m_oEvents.block = False
    End If
    If Not m_oEvents Is Nothing Then
      m_oEvents.RaiseResponseEnd()
    End If
    lT3 = System.Environment.TickCount - lT1

  End Sub

  Private Function convertToLocalPgStatus(ByVal lStat As IsLoadItemPage.ePageStatus) As Integer
    Select Case lStat

      Case IsLoadItemPage.ePageStatus.PS_SRV_AVAILABLE
        Return IsDefs.IStatusCode.PG_AVAILABLE

      Case IsLoadItemPage.ePageStatus.PS_SRV_QUERIED
        Return IsDefs.IStatusCode.PG_REQUESTED

      Case IsLoadItemPage.ePageStatus.PS_SRV_UNKNOWN
        Return IsDefs.IStatusCode.OS_UNKNOWN

      Case IsLoadItemPage.ePageStatus.PS_SRV_WORKING
        Return IsDefs.IStatusCode.PG_REQUESTED

      Case Else
        Return IsDefs.IStatusCode.OS_UNKNOWN

    End Select

  End Function

  Private Sub addDocument(ByVal oReq As Request, _
                          ByVal oPat As IsLoadItem, _
                          ByVal lMethod As Integer)

    ' The documents node is created on the first call only. Nodes added with True become the
    ' current position, which is why the id node is closed with moveUp. The document node is left
    ' open, and the next call's moveTo repositions before adding a sibling.
    If oReq.moveTo("documents") Is Nothing Then
      oReq.addNode("documents", "", True)

    End If
    oReq.addNode("document", "", True)

    oReq.addAttrib("mode", lMethod.ToString)

    oReq.addNode("id", "", True)

    oReq.addNode("cc", oPat.sCc, False)
    oReq.addNode("docno", oPat.sDocNo, False)
    oReq.addNode("kd", oPat.sKd, False)

    oReq.moveUp()

    If lMethod = DRM_GETSOME Then

      Dim oPageDirects As ArrayList = Nothing
      Dim oPageExcludes As ArrayList = Nothing
      Dim oPageBoost As ArrayList = Nothing

      createPageRequestDetails(oPat, oPageDirects, oPageExcludes, oPageBoost)

      If Not oPageExcludes Is Nothing Then
        Dim s As String = ""
        For Each oPage As IsLoadItemPage In oPageDirects
          If s.Length > 0 Then
            s &= ","
          End If
          s = oPage.pgNo.ToString
        Next
        oReq.addNode("exclude", s, False)
      ElseIf Not oPageDirects Is Nothing Then
        oReq.addNode("pages", "", True)
        ' Each listed page gets a push flag that is true only for the one or two highest-boost
        ' pages chosen by createPageRequestDetails.
        For Each oPage As IsLoadItemPage In oPageDirects
          oReq.addNode("page", "", True)
          oReq.addNode("no", oPage.pgNo.ToString, False)
          oReq.addNode("push", IIf(oPageBoost.Contains(oPage.pgNo), "true", "false"), False)
          oReq.moveUp()
        Next
        oReq.moveUp()
      End If
    End If

  End Sub

  ''' <summary>
  ''' Collects pages that are requested, marked load-now and not yet done in the related document;
  ''' pages already done there are marked Saved and Done here instead. While scanning, it keeps the
  ''' two highest boosts, and a tie keeps the earlier page. Example: for boosts 3, 7, 5 in page
  ''' order, 3 becomes first, 7 pushes 3 to second, and then 5 beats 3 for second, so 7 and 5 are
  ''' pushed.
  ''' </summary>
  Private Sub createPageRequestDetails(ByVal oPat As IsLoadItem, _
      ByRef oPageDirects As ArrayList, _
      ByRef oPageExcludes As ArrayList, _
      ByRef oPageBoost As ArrayList)
    Dim oPage As LoadItemPage
    Dim oPage2nd As LoadItemPage = Nothing
    Dim oPage1st As LoadItemPage = Nothing

    oPageExcludes = Nothing

    oPageDirects = New ArrayList(oPat.pgCnt)

    For iPgNo As Integer = 1 To oPat.pgCnt
      If oPat.pgRequested(iPgNo) Then
        oPage = oPat(iPgNo)
        If oPage.loadNow Then
          If oPat.relatedDoc.pgDone(iPgNo) Then
            oPage.Saved = True
            oPage.Done = True
          Else
            oPageDirects.Add(oPage)
            If oPage1st Is Nothing Then
              oPage1st = oPage

            ElseIf oPage2nd Is Nothing Then
              If oPage.boost > oPage1st.boost Then
                oPage2nd = oPage1st
                oPage1st = oPage
              Else
                oPage2nd = oPage
              End If

            ElseIf oPage.boost > oPage1st.boost Then
              oPage2nd = oPage1st
              oPage1st = oPage
            ElseIf oPage.boost > oPage2nd.boost Then
              oPage2nd = oPage

            End If
          End If
        End If
      End If

    Next

    oPageBoost = New ArrayList


    If Not oPage1st Is Nothing Then
      oPageBoost.Add(oPage1st.pgNo)
    End If
    If Not oPage2nd Is Nothing Then
      oPageBoost.Add(oPage2nd.pgNo)
    End If
    ' An empty list becomes Nothing, so addDocument sends no pages node.
    If oPageDirects.Count = 0 Then
      oPageDirects = Nothing
    End If
  End Sub

End Class
End Namespace
