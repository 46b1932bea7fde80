' Drives the per-document downloads for this source over a pool of three worker threads.
' LoadInquery builds a request from the item's inquiry stage and LoadRetrieval one from a page's
' retrieval stage, and each hands it to a free thread. Responses come back through the pool's
' gotResponse event and are queued with addRsp; handleResponse later routes them to DeReader, and
' setNextDepProcess advances the page stage. The pool is created lazily and torn down on cancel or
' close, so the next load creates a new one.
Namespace Download.De
  Friend Class DeLoader
    Inherits BaseMTSepLoader


    Private Const m_strHdr As String = "Accept: */*" & vbCrLf & _
                                        "Accept-Language: de" & vbCrLf & _
                                        "User-Agent: Mozilla/4.0 (compatible; MSIE 7.0; Windows NT 5.1) " & vbCrLf


    Private m_oDeDwnld As DeDownload
    Private WithEvents m_oThreadPool As DeDwnldThreadPool
    ''' <summary>
    ''' isLoading reports False until this flag is set.
    ''' </summary>
    Private m_bThreadsInitialized As Boolean = False

    Private m_sSessionId As String = ""


    Public Sub New(ByVal oDwnld As BaseDownload)
      MyBase.New(oDwnld)
      m_oDeDwnld = oDwnld
    End Sub

    Public Overrides Sub Close()
      m_oDeDwnld = Nothing
      CancelThreads()
      MyBase.Close()
    End Sub

    Protected Overrides Sub Notify_StartLoading()
      MyBase.Notify_StartLoading()
      InitThreads()
    End Sub


    Protected Overrides Sub Notify_Cancel()
      MyBase.Notify_Cancel()
      CancelThreads()
    End Sub


    Public Overrides ReadOnly Property isLoading() As Boolean
      Get
        If Not m_bThreadsInitialized Then Return False
        Return m_oThreadPool.isRunning
      End Get
    End Property

    ''' <summary>
    ''' The flag is tested before and after taking the Static mutex, so concurrent callers on the
    ''' same loader create only one pool.
    ''' </summary>
    Private Sub InitThreads()
      Static oMutex As New Threading.Mutex

      If m_bThreadsInitialized Then Exit Sub
      oMutex.WaitOne()
      Try
        If m_bThreadsInitialized Then Exit Sub
        m_oThreadPool = New DeDwnldThreadPool
        m_oThreadPool.initThreadPool(3)
        m_bThreadsInitialized = True
      Finally
        oMutex.ReleaseMutex()
      End Try
    End Sub

    ''' <summary>
    ''' Clearing the flag makes the next InitThreads build a new pool.
    ''' </summary>
    Private Sub CancelThreads()
      If m_oThreadPool IsNot Nothing Then m_oThreadPool.Close()
      m_oThreadPool = Nothing
      m_bThreadsInitialized = False
    End Sub


    ''' <summary>
    ''' Only DP_SEARCH sets a request type, and DP_END raises through iNavTools.
    ''' </summary>
    Private Function getRequestFor(ByVal oPat As DeLoadItem) As DeHttpRequest
      Dim oRet As New DeHttpRequest
      Dim oTools As iNavTools

      oRet.pat = oPat

      Select Case oPat.depProcess
        Case DeLoadItem.eDepInqProcess.DP_SEARCH
          oRet.reqTyp = DeHttpRequest.eDeReqTyp.RT_SEARCH
        Case DeLoadItem.eDepInqProcess.DP_MENUFIRST
        Case DeLoadItem.eDepInqProcess.DP_END
          oTools = New iNavTools()
          oTools.ThrowException("should never be here!")
      End Select

      Return oRet
    End Function

    ''' <summary>
    ''' A page still at DP_PDF whose document already has it, or that was never requested, is not
    ''' fetched: it is marked saved, advanced to its next stage, and the document is checked for
    ''' completion. Nothing is returned if that made the page done; otherwise a request for the
    ''' page's stage is built.
    ''' </summary>
    Private Function getRequestFor(ByVal oPat As DeLoadItem, ByVal iPgNo As Integer) As DeHttpRequest
      Dim oRet As New DeHttpRequest
      Dim oPg As DeLoadItemPage
      Dim oTools As iNavTools

      oPg = oPat(iPgNo)


      If oPg.depProcess = DeLoadItemPage.eDepRetProcess.DP_PDF AndAlso _
      (oPat.relatedDoc.pgDone(iPgNo) Or oPat.pgRequested(iPgNo) = False) Then
        oPat(iPgNo).Saved = True
        setNextDepProcess(oPat, iPgNo)
        m_oDwnld.checkAndFinalize(oPat)
        If oPg.Done Then Return Nothing
      End If


      oRet.pat = oPat
      oRet.pgno = iPgNo

      Select Case oPg.depProcess
        Case DeLoadItemPage.eDepRetProcess.DP_PDF
          oRet.reqTyp = DeHttpRequest.eDeReqTyp.RT_PDF
        Case DeLoadItemPage.eDepRetProcess.DP_END
          oTools = New iNavTools()
          oTools.ThrowException("should never be here!")
      End Select

      Return oRet
    End Function


    ''' <summary>
    ''' Only EP, DE, WO, GB and FR documents are fetched; others are finalized as failed and True is
    ''' returned. The result is False only when no thread is free.
    ''' </summary>
    Protected Overrides Function LoadInquery(ByVal oPat As LoadItem) As Boolean
      Dim oDePat As DeLoadItem = oPat
      Dim oDeT As DeDwnldThread
      Dim oRqt As DeHttpRequest


      If Not (oPat.sCc = "EP" Or oPat.sCc = "DE" Or oPat.sCc = "WO" Or oPat.sCc = "GB" Or oPat.sCc = "FR") Then
        m_oDwnld.finalizeDocument(oPat, DownloadManager.eLoadFinished.LF_FAILED)
        Return True
      End If


      InitThreads()

      oDeT = m_oThreadPool.getFreeThread()

      If oDeT IsNot Nothing Then
        oPat.Loading = True
        oRqt = getRequestFor(oDePat)
        ' After a failed send, the item's Loading flag and the thread lock are cleared again;
        ' boost is incremented only after a successful send.
        If Not oDeT.sendRequest(oRqt) Then
          oPat.Loading = False
          oDeT.isLocked = False
        Else
          oPat.boost += 1
        End If
        Return True
      Else
        Return False
      End If
    End Function


    ''' <summary>
    ''' Returns False only when no thread is free; a Nothing request means the page finished without
    ''' a fetch, so the thread is released at once.
    ''' </summary>
    Protected Overrides Function LoadRetrieval(ByVal oPat As LoadItem, ByVal iPgNo As Integer) As Boolean
      Dim oDePat As DeLoadItem = oPat
      Dim oDeT As DeDwnldThread
      Dim oRqt As DeHttpRequest


      InitThreads()
      oDeT = m_oThreadPool.getFreeThread()

      If oDeT IsNot Nothing Then
        oPat(iPgNo).Loading = True
        oRqt = getRequestFor(oDePat, iPgNo)
        If oRqt Is Nothing Then
          oPat(iPgNo).Loading = False
          oDeT.isLocked = False
          Return True
        End If

        If Not oDeT.sendRequest(oRqt) Then
          oPat(iPgNo).Loading = False
          oDeT.isLocked = False
        End If

        Return True
      Else
        Return False
      End If
    End Function


    ''' <summary>
    ''' Type-specific handling runs first, then the base class handles the same response.
    ''' </summary>
    Protected Overrides Function handleResponse(ByVal oRsp As BaseDwnldThreadResponse) As Boolean
      Dim oDeR As DeDwnldThreadResponse = oRsp

      Select Case oDeR.lTyp
        Case DeDwnldThreadResponse.eRspTyp.RT_INQ
          handleInqResponse(oDeR)
        Case DeDwnldThreadResponse.eRspTyp.RT_RTV
          handleRetResponse(oDeR)
      End Select

      Return MyBase.handleResponse(oRsp)
    End Function

    ''' <summary>
    ''' Only the search stage is read here; a good result saves the document and ends its inquiry
    ''' stage.
    ''' </summary>
    Protected Function handleInqResponse(ByVal oRsp As DeDwnldThreadResponse) As Boolean
      Dim oReq As DeHttpRequest = oRsp.oReq
      Dim oPat As DeLoadItem = oReq.pat
      Dim [oR] As New DeReader
      Dim oEx As DeException

      Select Case oPat.depProcess
        Case DeLoadItem.eDepInqProcess.DP_SEARCH
          oEx = [oR].readSearchResponse(oReq)
          If handleException(oEx) = eExHandleRet.GOOD Then
            saveDoc(CType(oPat, LoadItemSep))
            oPat.depProcess = DeLoadItem.eDepInqProcess.DP_END
          End If

        Case Else
          oEx = New DeException(DeException.DE_UNDEFINEDPROCESS)
          oEx.param = oPat.depProcess.ToString
      End Select

    End Function

    ''' <summary>
    ''' A fetched page gets its next stage from setNextDepProcess before savePage runs; a good
    ''' menu-forward result ends the page, and any page at DP_END is marked done.
    ''' </summary>
    Protected Function handleRetResponse(ByVal oRsp As DeDwnldThreadResponse) As Boolean
      Dim oReq As DeHttpRequest = oRsp.oReq
      Dim oPat As DeLoadItem = oReq.pat
      Dim oPg As DeLoadItemPage = oPat.depg(oReq.pgno)
      Dim [oR] As New DeReader
      Dim oEx As DeException


      Select Case oPg.depProcess
        Case DeLoadItemPage.eDepRetProcess.DP_PDF
          oEx = [oR].readPdfResponse(oReq)
          If handleException(oEx) = eExHandleRet.GOOD Then
            setNextDepProcess(oPat, oPg.pgNo)
            savePage(oPat, oPg.pgNo)
          End If


        Case DeLoadItemPage.eDepRetProcess.DP_MENUFORWARD
          oEx = [oR].readMenuForwardResponse(oReq)
          If handleException(oEx) = eExHandleRet.GOOD Then
            oPg.depProcess = DeLoadItemPage.eDepRetProcess.DP_END
          End If
      End Select

      If oPg.depProcess = DeLoadItemPage.eDepRetProcess.DP_END Then
        oPg.Done = True
      End If

    End Function


    ''' <summary>
    ''' A page leaving DP_PDF moves to DP_MENUFORWARD only while a later page still needs an id; any
    ''' other stage goes to DP_END, which also marks the page done.
    ''' </summary>
    Private Sub setNextDepProcess(ByVal oPat As DeLoadItem, ByVal iPgNo As Integer)
      Dim oPg As DeLoadItemPage = oPat(iPgNo)

      If oPg.depProcess = DeLoadItemPage.eDepRetProcess.DP_PDF Then
        If anyPgDependsOn(oPat, iPgNo) Then
          oPg.depProcess = DeLoadItemPage.eDepRetProcess.DP_MENUFORWARD
        Else
          oPg.depProcess = DeLoadItemPage.eDepRetProcess.DP_END
        End If
      Else
        oPg.depProcess = DeLoadItemPage.eDepRetProcess.DP_END
      End If

      If oPg.depProcess = DeLoadItemPage.eDepRetProcess.DP_END Then oPg.Done = True
    End Sub

    ''' <summary>
    ''' A page is also needed when a later page depends on it, so it is loaded even when it was not
    ''' requested itself.
    ''' </summary>
    Protected Overrides Function pgNeeded(ByRef opat As LoadItem, ByRef lpg As Integer) As Boolean
      If MyBase.pgNeeded(opat, lpg) Then Return True
      Return anyPgDependsOn(opat, lpg)
    End Function

    ''' <summary>
    ''' Walks the pages after lpg in order: the first page that already has a depId ends the walk
    ''' with False (the default result of Exit Function), and a requested page reached before that
    ''' returns True. E.g. if pages 3 and 4 lack ids and page 4 is requested, page 2 gives True; if
    ''' page 3 has an id, page 2 gives False.
    ''' </summary>
    Private Function anyPgDependsOn(ByRef opat As DeLoadItem, ByRef lpg As Integer) As Boolean
      Dim i As Integer = lpg + 1
      Dim oPg As DeLoadItemPage = opat(lpg)

      Do While i <= opat.pgCnt

        If opat(i).depId.Length > 0 Then Exit Function
        If opat.pgRequested(i) Then Return True

        i += 1

      Loop

      Return False

    End Function


    ''' <summary>
    ''' Runs on the pool's event; the response is only wrapped and queued, and the request's inquiry
    ''' flag picks the response type that handleResponse switches on.
    ''' </summary>
    Private Sub m_oThreadPool_gotResponse(ByVal lTyp As DeHttpRequest.eDeReqTyp, ByVal oReq As DeHttpRequest) Handles m_oThreadPool.gotResponse
      Dim [oR] As New DeDwnldThreadResponse

      If oReq.isInquery Then
        [oR].lTyp = BaseSepDwnldThreadResponse.eRspTyp.RT_INQ
      Else
        [oR].lTyp = BaseSepDwnldThreadResponse.eRspTyp.RT_RTV
      End If

      [oR].oReq = oReq
      [oR].oPat = oReq.pat
      [oR].iPgNo = oReq.pgno
      [oR].oThreadPool = m_oThreadPool
      addRsp([oR])
    End Sub


  End Class

End Namespace
