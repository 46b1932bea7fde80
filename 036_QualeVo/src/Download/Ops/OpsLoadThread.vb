' Runs one OPS request on a worker thread and reports its outcome. SendRequest stores the request
' and starts the thread. THREAD_send calls either the new image server or the OPS client, retries
' up to five times, packs the result into an OpsLoadThreadResponse and posts it. THREAD_respond
' then delivers that response through the owning pool or through this thread's own RequestReturn
' event. The client is created once per thread and reused for later requests.
Namespace Download.Ops
Friend Class OpsLoadThread
    Inherits BaseThread

    Private m_oOps As OpsClient = Nothing
    Private m_sSoapEndPoint As String = ""

    Public Event RequestReturn(ByRef oRsp As OpsLoadThreadResponse, ByRef oex As OpsException)

    ' Anwender kann Endpoint individualisieren
    Public Sub OverrideSoapEndPoint(ByRef value As String)
        m_sSoapEndPoint = value
    End Sub

    Private m_oOpsReq As OpsRequest

    Public Function SendRequest(ByVal oOpsReq As OpsRequest) As Boolean
        ' A missing request is refused without starting the thread, so the caller must undo its
        ' Loading flag and thread lock itself.
        If oOpsReq Is Nothing Then
            Return False
        End If
        m_oOpsReq = oOpsReq
        Me.Run_()
        Return True
    End Function

    Protected Overrides Sub THREAD_send()
        Dim oOpsRes As OpsLoadThreadResponse
        Dim sRes As String = ""
        Dim bRes() As Byte = Nothing
        Dim tries As Integer = 0
        Dim iStatus As Integer
        Dim ex As Exception

        If m_oOps Is Nothing Then
            m_oOps = Nothing
            m_oOps = New OpsRESTClient
        End If

        ' Setting tries to -1 marks success and ends the loop; each failure adds one, so at most
        ' five attempts are made.
        While tries >= 0 And tries < 5
            Try
                If m_oOpsReq.lTyp = OpsLoadThreadResponse.eRspTyp.RT_INQ Then
                    If DorviRenGlob.UseNewImageServer Then
                        ISNEW.ISNEWClient.DocumentInquiry(m_oOpsReq.CC, m_oOpsReq.oPat.eiDocNo, m_oOpsReq.KD, sRes)
                    Else
                        m_oOps.DocumentInquiry(m_oOpsReq.CC, m_oOpsReq.oPat.eiDocNo, m_oOpsReq.KD, sRes)
                    End If
                    iStatus = 0
                    tries = -1
                ElseIf m_oOpsReq.lTyp = OpsLoadThreadResponse.eRspTyp.RT_RTV Then
                    If DorviRenGlob.UseNewImageServer Then
                        bRes = ISNEW.ISNEWClient.DocumentRetrieval(m_oOpsReq.CC, m_oOpsReq.oPat.eiDocNo, m_oOpsReq.KD, m_oOpsReq.iPgNo)
                    Else
                        If TypeOf m_oOps Is OpsRESTClient Then
                            Dim clt As OpsRESTClient = m_oOps
                            bRes = clt.DocumentRetrieval(m_oOpsReq.OPSLink, m_oOpsReq.iPgNo)
                        Else
                            Dim cltSOAP As OpsSOAPClient = m_oOps
                            bRes = cltSOAP.DocumentRetrieval(m_oOpsReq.oPat.eDocId, m_oOpsReq.oPat.eSystem, m_oOpsReq.oPat.eFormat, m_oOpsReq.iPgNo)
                        End If
                    End If
                    ' An empty image counts as a failure, so the thread waits one second and tries
                    ' again. Five empty answers take about five seconds and end with status -1000.
                    If bRes.Length = 0 Then
                        Threading.Thread.Sleep(1000)
                        tries = tries + 1
                        iStatus = -1000
                    Else
                        tries = -1
                        iStatus = 0
                    End If
                End If
            Catch ex
                Dim oTools As New iNavTools
                oTools.WriteLog("Download failed: " & m_oOpsReq.CC & " " & m_oOpsReq.oPat.eiDocNo & " " & m_oOpsReq.KD)
                tries = tries + 1
                iStatus = -1000
            End Try
        End While

        oOpsRes = New OpsLoadThreadResponse()

        oOpsRes.lTyp = m_oOpsReq.lTyp
        oOpsRes.oPat = m_oOpsReq.oPat
        oOpsRes.iPgNo = m_oOpsReq.iPgNo
        oOpsRes.sOut = sRes
        oOpsRes.bOut = bRes

        ' iStatus reflects only the last attempt. For a retrieval sRes is never filled, so a
        ' failed retrieval always gets ERR_REQUESTFAILED.
        If iStatus <> 0 Then
            Dim oex As New OpsException

            oex.pat = m_oOpsReq.oPat
            oex.pgno = m_oOpsReq.iPgNo

            oex.param = sRes

            If sRes.Contains("SOAP ERROR") Then
                oex.num = OpsException.OPS_SOAPSENDERROR
            Else
                oex.num = OpsException.ERR_REQUESTFAILED
            End If
            oOpsRes.oEx = oex
        End If
        Call postResponseData(oOpsRes)
    End Sub


    Protected Overrides Sub THREAD_respond(ByVal oData As BaseThreadResponse)
        Dim oOpsThreadRes As OpsLoadThreadResponse = oData
        ' Threads created by a pool carry it in oThreadPool and report through its single event;
        ' others raise their own.
        If oOpsThreadRes.oThreadPool Is Nothing Then
            RaiseEvent RequestReturn(oOpsThreadRes, oOpsThreadRes.oEx)
        Else
            Dim oOpsPool As OpsLoadThreadPool = oOpsThreadRes.oThreadPool
            Call oOpsPool.call_RequestReturn(oOpsThreadRes, oOpsThreadRes.oEx)
        End If
    End Sub

End Class
End Namespace
