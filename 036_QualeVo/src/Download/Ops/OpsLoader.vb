' Drives OPS downloads for a document by turning load items into inquiry or page-retrieval
' requests and sending them through a lazily built pool of two worker threads. LoadInquery and
' LoadRetrieval each claim a free thread, and getOpsRequest builds the request, where page 0 means
' inquiry. The pool's RequestReturn event queues each response with addRsp, and handleResponse
' later parses it with OpsReader and saves the document or page. Errors from transport and from
' parsing both pass through handleException, which decides whether an item is retried or finalized
' as failed.
Imports QualeVo.Download.ISNEW
Imports QualeVo.Common

Namespace Download.Ops
Friend Class OpsLoader
	Inherits BaseMTSepLoader
	' die ops downloads
	Private WithEvents m_oDocRtvThreadPool As OpsLoadThreadPool
	
	Private m_oErrorAnsweres As Collection
	Private m_oReader As New OpsReader
	Private m_sSoapEndPoint As String
	
    ' Parametre für SOAP document-retrieval
    Private Const REPLACE_ICC As String = "#ICC#"
    Private Const REPLACE_IDOCNO As String = "#IDOCNO#"
    Private Const REPLACE_IKD As String = "#IKD#"

    ' the original patents requested by user (in our case the dependent document)
    Private Const REPLACE_DCC As String = "#DCC#"
    Private Const REPLACE_DDOCNO As String = "#DDOCNO#"
    Private Const REPLACE_DKD As String = "#DKD#"
    Private Const REPLACE_ECC As String = "#ECC#"
    Private Const REPLACE_EDOCNO As String = "#EDOCNO#"
    Private Const REPLACE_EKD As String = "#EKD#"

    ' the requested patents (in our case the image document)
    Private Const REPLACE_EICC As String = "#EICC#"
    Private Const REPLACE_EIDOCNO As String = "#EIDOCNO#"
    Private Const REPLACE_EIKD As String = "#EIKD#"
    Private Const REPLACE_PGNO As String = "#PGNO#"

    Private Const REPLACE_EDOCID As String = "#EDOCID#"
    Private Const REPLACE_ESYSTEM As String = "#ESYSTEM#"
    Private Const REPLACE_FORMAT As String = "#EFORMAT#"

    ''' <summary>
    ''' Request template for the document inquiry. InputPatentInfo fills country and kind from the
    ''' dependent document fields and the number from the image document number.
    ''' </summary>
    Private Const OPS_SOAP_DOCINQUERY As String = _
    "<ops:document-inquiry>" & _
      "<ops:publication-reference data-format=""docdb"">" & _
        "<exc:document-id>" & _
            "<exc:country>" & REPLACE_DCC & "</exc:country>" & _
            "<exc:doc-number>" & REPLACE_EIDOCNO & "</exc:doc-number>" & _
            "<exc:kind>" & REPLACE_DKD & "</exc:kind>" & _
        "</exc:document-id>" & _
      "</ops:publication-reference>" & _
    "</ops:document-inquiry>"

    ''' <summary>
    ''' Template for one page of a retrieval. InputPatentInfo fills id, system and format from the
    ''' item and the page number from the request.
    ''' </summary>
    Private Const OPS_SOAP_DOCRETRIEVAL As String = _
    "<ops:document-retrieval " & _
    "id=""" & REPLACE_EDOCID & """ " & _
    "page-number=""" & REPLACE_PGNO & """ " & _
    "document-format=""" & REPLACE_FORMAT & """ " & _
    "system=""" & REPLACE_ESYSTEM & """>" & _
    "</ops:document-retrieval>"

    Private m_bThreadsInitialized As Boolean
    Private m_oOpsDwnld As OpsDownload

    Public Sub New(ByVal oDwnld As BaseDownload)
        MyBase.New(oDwnld)
        m_oOpsDwnld = oDwnld
        m_oErrorAnsweres = New Collection
    End Sub

    Public Overrides Sub Close()
        m_oOpsDwnld = Nothing
        m_oReader = Nothing
        cancelThreads()
        MyBase.Close()
    End Sub

    Public Sub OverrideSoapEndPoint(ByRef value As String)
        ' The new value is forwarded only when it changes. If the pool does not exist yet,
        ' initThreads passes the value on when it builds the pool.
        If m_sSoapEndPoint <> value Then
            m_sSoapEndPoint = value
            If Not m_oDocRtvThreadPool Is Nothing Then
                m_oDocRtvThreadPool.OverrideSoapEndPoint(m_sSoapEndPoint)
            End If
        End If
    End Sub

    Public Overrides ReadOnly Property isLoading() As Boolean
        Get
            If m_oDocRtvThreadPool Is Nothing Then
                Return False
            End If
            Return m_oDocRtvThreadPool.isRunning
        End Get
    End Property

    Protected Overrides Sub Notify_StartLoading()
        MyBase.Notify_StartLoading()
        initThreads()
    End Sub

    Protected Overrides Sub Notify_Cancel()
        MyBase.Notify_Cancel()
        cancelThreads()
    End Sub

    Private Sub initThreads()
        ' This Static local is shared by all calls on this instance. The unlocked check is a fast
        ' path, and the check inside the lock stops two callers from both building a pool.
        Static oInitMutex As New Threading.Mutex
        If m_bThreadsInitialized Then
            Exit Sub
        End If
        oInitMutex.WaitOne()
        Try
            If m_bThreadsInitialized Then
                Exit Sub
            End If
            m_oDocRtvThreadPool = New OpsLoadThreadPool

            ' overloading end point with user's custom value
            m_oDocRtvThreadPool.OverrideSoapEndPoint(m_sSoapEndPoint)
            ' The endpoint must be set before initThreadPool, because the pool hands it to threads
            ' only when they are created.
            m_oDocRtvThreadPool.initThreadPool(threadCount)
            m_bThreadsInitialized = True
        Finally
            oInitMutex.ReleaseMutex()
        End Try
    End Sub

    Protected Overrides ReadOnly Property threadCount() As Integer
        Get
            Return 2
        End Get
    End Property

    Private Sub cancelThreads()
        Static oCancelMutex As New Threading.Mutex
        ' Same double-checked pattern as initThreads; resetting the flag lets a later start build
        ' a fresh pool.
        If Not m_bThreadsInitialized Then
            Exit Sub
        End If
        oCancelMutex.WaitOne()
        Try
            If Not m_bThreadsInitialized Then
                Exit Sub
            End If
            If Not m_oDocRtvThreadPool Is Nothing Then
                m_oDocRtvThreadPool.Close()
            End If
            m_oDocRtvThreadPool = Nothing
            m_bThreadsInitialized = False
        Finally
            oCancelMutex.ReleaseMutex()
        End Try
    End Sub

    ' hierher kommt der Befehl, denn es sind wieder Threads frei geworden
    ' Problem: Der Downloader unterscheidet nicht zwischen DocInquery und PageRtrv
    Protected Overrides Function LoadInquery(ByVal oPat As LoadItem) As Boolean
        Dim oLoadItem As OpsLoadItem = oPat
        initThreads()
        ' Returns False when no thread is free. A True result only means a thread was taken, even
        ' if the request was then refused and the thread unlocked again.
        Dim oTh As OpsLoadThread = m_oDocRtvThreadPool.getFreeThread
        If Not oTh Is Nothing Then
            ' Loading is set before the send and is reset, together with the thread lock, if
            ' SendRequest refuses the request.
            oPat.Loading = True
            ' aber das DRav wird nicht mehr benötigt, da im DIav immer die Seitenzahl enthalten ist
            If Not oTh.SendRequest(getOpsRequest(oPat)) Then
                oPat.Loading = False
                oTh.isLocked = False
            End If
            Return True
        Else
            Return False
        End If
    End Function

    Protected Overrides Function LoadRetrieval(ByVal oPat As LoadItem, ByVal iPgNo As Integer) As Boolean
        initThreads()
        ' nicht reinnehmen !!! das braucht er doch !!!
        Dim oTh As OpsLoadThread = m_oDocRtvThreadPool.getFreeThread
        If Not oTh Is Nothing Then
            ' If the related document already has this page, no request is sent. The page is
            ' marked saved and done, the base checks whether the item can be finalized, and the
            ' claimed thread is released.
            If oPat.relatedDoc.pgDone(iPgNo) Then
                oPat.pg(iPgNo).Saved = True
                oPat.pg(iPgNo).Done = True
                m_oDwnld.checkAndFinalize(oPat)
                oTh.isLocked = False
            Else
                m_oOpsDwnld.raise_PgLoad(oPat, iPgNo)
                oPat.pg(iPgNo).Loading = True
                If Not oTh.SendRequest(getOpsRequest(oPat, iPgNo)) Then
                    oPat.pg(iPgNo).Loading = False
                    oTh.isLocked = False
                End If
            End If
            Return True
        Else
            Return False
        End If
    End Function

    Private Function getOpsRequest(ByVal oPat As LoadItem, Optional ByVal iPgNo As Integer = 0) As OpsRequest
        Dim req As New OpsRequest
        req.iId = 0 ' not yet implemented, use default
        req.oPat = oPat
        req.iPgNo = iPgNo

        req.CC = oPat.eCc
        req.DocNo = oPat.eDocNo
        req.KD = oPat.eKd

        ' Only OpsLoadItem carries the link used by the REST retrieval; for other items OPSLink
        ' stays empty.
        If TypeOf oPat Is OpsLoadItem Then
            Dim opslLoad As OpsLoadItem = oPat
            req.OPSLink = opslLoad.eLink
        End If

        ' Page number 0 selects the inquiry, and any other number a retrieval of that page. For
        ' example, iPgNo 3 gives RT_RTV with page-number="3" in sXml.
        If req.iPgNo = 0 Then
            req.lTyp = OpsLoadThreadResponse.eRspTyp.RT_INQ
            req.sXml = InputPatentInfo(OPS_SOAP_DOCINQUERY, oPat)
        Else
            req.lTyp = OpsLoadThreadResponse.eRspTyp.RT_RTV
            req.sXml = InputPatentInfo(OPS_SOAP_DOCRETRIEVAL, oPat, iPgNo)
        End If

        Return req
    End Function

    Protected Overrides Function handleException(ByRef oex As LoadException) As eExHandleRet
        Dim myTools As New IsTools
        Dim oex_ As OpsException = oex

        ' The base handler gets the first chance; this method only acts when the base returns
        ' NOTHANDLED.
        Dim res As eExHandleRet = MyBase.handleException(oex)
        If res <> eExHandleRet.NOTHANDLED Then
            Return res
        End If

        ' The flag is Static per instance, so once the user aborts or ignores the SOAPAction
        ' dialog it is not shown again for this loader.
        Static bLoggedError As Boolean

        If oex.num = OpsException.OPS_WRONGDOCUMENT Then
            ' Clears Loading on the page named in the exception for each item whose document id
            ' matches and whose page count reaches that page number. Each entry is cast to
            ' OpsLoadItem.
            Dim list As IDictionary(Of String, ILoadListItem) = m_oOpsDwnld.loadData.getReadOnlyLoadList()
            Try
                For Each oEntry As KeyValuePair(Of String, ILoadListItem) In list
                    Dim oPat As OpsLoadItem
                    oPat = oEntry.Value
                    If oPat.eDocId = oex.getInformation("edocid_contained").StringVal Then
                        If oPat.pgCnt >= oex.getInformation("pgno_contained").integerVal Then
                            Dim opgLoad As LoadItemPage = oPat(oex.getInformation("pgno_contained").integerVal)
                            opgLoad.Loading = False
                        End If
                    End If
                Next
            Finally
                ' The read-only list is returned in Finally, so it is released even if a cast or
                ' lookup throws.
                m_oOpsDwnld.loadData.ungetReadOnlyLoadList(list)
            End Try
            If Not oex.pat Is Nothing Then
                If oex.isPageLoad Then
                    ' A page load is finalized as failed only after more than three tries. For
                    ' example, Tries 4 fails the document, while Tries 3 only clears Loading so
                    ' the page can be retried.
                    If oex.pat(oex.pgno).Tries > 3 Then
                        Call m_oOpsDwnld.finalizeDocument(oex.pat, DownloadManager.eLoadFinished.LF_FAILED)
                    End If
                    oex.pat(oex.pgno).Loading = False
                Else
                    ' An inquiry that got the wrong document fails the whole item at once.
                    Call m_oOpsDwnld.finalizeDocument(oex.pat, DownloadManager.eLoadFinished.LF_FAILED)
                End If
            End If
            Return eExHandleRet.BAD
        ElseIf InStr(1, oex.Message, "Error 1002") > 0 Then
            ' -> data not in the OPS server.
            If oex.isPageLoad Then
                oex.pat(oex.pgno).Loading = False
                ' Here the limit is maxRetries and reaching it already fails the document; below
                ' that, only Loading is cleared.
                If oex.pat(oex.pgno).Tries >= maxRetries Then
                    Call m_oOpsDwnld.finalizeDocument(oex.pat, DownloadManager.eLoadFinished.LF_FAILED)
                End If
            Else
                oex.pat.Loading = False
                If oex.pat.Tries >= maxRetries Then
                    Call m_oOpsDwnld.finalizeDocument(oex.pat, DownloadManager.eLoadFinished.LF_FAILED)
                End If
            End If
            Return eExHandleRet.BAD
        ElseIf InStr(1, oex.Message, "SOAPAction header") > 0 Then
            Dim s As String = Language.getTxt(2097)
            Call myTools.Log(s)
            If Not bLoggedError Then
                ' Retry leaves bLoggedError false, so the dialog comes back on the next such
                ' error. Abort also deactivates the downloader.
                Select Case MessageBox.MBox(s, _
                                           MessageBox.SipmboxStyle.vbAbortRetryIgnore + _
                                           MessageBox.SipmboxStyle.vbCritical + _
                                           MessageBox.SipmboxStyle.vbDefaultButton3, "", "", 600, 0)
                    Case MessageBox.SipmboxStyle.vbAbort
                        m_oDwnld.Deactivate()
                        bLoggedError = True
                    Case MessageBox.SipmboxStyle.vbRetry
                    Case MessageBox.SipmboxStyle.vbIgnore
                        bLoggedError = True
                End Select
            End If
            Return eExHandleRet.BAD
        Else
            ' Any other error goes to the base handler again, and its answer is returned.
            Return MyBase.handleException(oex)
        End If
    End Function

    ' fül den document-inquiry request aus dem pat die daten ein
    Private Function InputPatentInfo(ByRef query As String, ByRef opat As OpsLoadItem, Optional ByRef iPgNo As Integer = 0) As String
        ' Every placeholder is replaced on every call, and placeholders absent from the template
        ' change nothing. No placeholder is part of another, so the order of the replacements does
        ' not matter.
        Dim sOutStr As String = query

        sOutStr = Replace(sOutStr, REPLACE_DCC, opat.dCc)
        sOutStr = Replace(sOutStr, REPLACE_DDOCNO, opat.dDocNo)
        sOutStr = Replace(sOutStr, REPLACE_DKD, opat.dKd)
        sOutStr = Replace(sOutStr, REPLACE_ECC, opat.eCc)
        sOutStr = Replace(sOutStr, REPLACE_EDOCNO, opat.eDocNo)
        sOutStr = Replace(sOutStr, REPLACE_EKD, opat.eKd)

        sOutStr = Replace(sOutStr, REPLACE_EICC, opat.eiCc)
        sOutStr = Replace(sOutStr, REPLACE_EIDOCNO, opat.eiDocNo)
        sOutStr = Replace(sOutStr, REPLACE_EIKD, opat.eiKd)

        sOutStr = Replace(sOutStr, REPLACE_EDOCID, opat.eDocId)
        sOutStr = Replace(sOutStr, REPLACE_ESYSTEM, opat.eSystem)
        sOutStr = Replace(sOutStr, REPLACE_FORMAT, opat.eFormat)

        sOutStr = Replace(sOutStr, REPLACE_PGNO, CStr(iPgNo))
        Return sOutStr
    End Function

    Private Sub m_oDocRtvThreadPool_RequestReturn(ByRef oRsp As _
        OpsLoadThreadResponse, ByRef oex As OpsException) Handles m_oDocRtvThreadPool.RequestReturn
        ' Only queues the response; the exception already travels in oRsp.oEx and is read from
        ' there when the response is handled.
        Me.addRsp(oRsp)
    End Sub

    Protected Overrides Function handleResponse(ByVal oRsp As BaseDwnldThreadResponse) As Boolean
        Dim oDwnldRsp As OpsLoadThreadResponse = oRsp
        Dim bFin As Boolean = False

        ' Every type other than RT_INQ is treated as a retrieval, and the base result is returned
        ' after either handler has run.
        If oDwnldRsp.lTyp = OpsLoadThreadResponse.eRspTyp.RT_INQ Then
            handleInqResponse(oDwnldRsp)
        Else
            handleRtvResponse(oDwnldRsp)
        End If
        Return MyBase.handleResponse(oRsp)
    End Function

    ' nur wenn kein Fehler -> mdInq
    Private Sub handleInqResponse(ByVal oRsp As OpsLoadThreadResponse)
        Dim oex As OpsException
        ' There are two gates: the transport error from the thread, then the parse result. Only
        ' when both are GOOD is inqDone set and the document saved.
        If Me.handleException(oRsp.oEx) = eExHandleRet.GOOD Then
            oex = m_oReader.ReadDocumentInqueryResponse(oRsp.sOut, oRsp.oPat)
            If Me.handleException(oex) = eExHandleRet.GOOD Then
                Dim opat As OpsLoadItem = oRsp.oPat
                opat.inqDone = True
                Call Me.saveDoc(CType(opat, LoadItemSep))
            End If
        End If
    End Sub

    ' nur wenn kein Fehler -> mdInq
    Private Sub handleRtvResponse(ByVal oRsp As OpsLoadThreadResponse)
        If Me.handleException(oRsp.oEx) = eExHandleRet.GOOD Then
            ' ReadDocumentRetrievalResponse returns Object, which is cast to OpsException for the
            ' same two-gate check before the page is marked done and saved.
            Dim ret As Object = m_oReader.ReadDocumentRetrievalResponse(oRsp.sOut, oRsp.bOut, oRsp.oPat, oRsp.iPgNo)
            Dim oex As OpsException = ret
            If Me.handleException(oex) = eExHandleRet.GOOD Then
                oRsp.oPat.pg(oRsp.iPgNo).Done = True
                Call Me.savePage(oRsp.oPat, oRsp.iPgNo)
            End If
        End If
    End Sub

End Class
End Namespace
