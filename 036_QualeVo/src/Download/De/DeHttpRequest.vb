' Sends one HTTP GET to the patent document server for a DeLoadItem and page, and keeps the
' reply's status code, lower-cased headers and body. A caller sets pat, pgno, reqTyp and
' optionally the session, then calls sendSync. buildRequest turns the request type into a URL and
' attaches proxy, common headers and cookies from the DeHttpSession. sendSync follows up to three
' 302 replies, saving cookies from each non-OK reply, and reads the body as text or binary by
' content-type. A server status shared by all instances records when the last send finished, so
' each send first waits out the configured minimum gap.
Imports System.Net
Imports QualeVo.Common
Imports QualeVo.Download.BaseLoader
Imports System.IO
Imports System.Threading

Namespace Download.De
    Class DeHttpRequest

        '' Common URLs ''
        Public Const URL_SERVER As String = "http://depatisnet.dpma.de:80/DepatisNet/depatisnet"
        Public Const URL_TEST As String = "http://www.zenvatec.de"
        'Custom URLs for individual document-types: ''
        Public Const URL_SEARCH As String = "http://depatisnet.dpma.de/DepatisNet/depatisnet?action=pdf&docid="
        ''' <summary>
        ''' Template for a page request: buildRequest passes the page, document id, section
        ''' positions and page count through SetUrlParam and swaps the TARDOCUMENT placeholder in
        ''' the path for the document id.
        ''' </summary>
        Public Const URL_PDF As String = "http://depatisnet.dpma.de:80/DepatisNet/depatisnet/TARDOCUMENT_null.pdf?" &
        "window=1&space=menu&content=pdf&action=showpdf&docid=&so=desc&sf=vn&firstdoc=0&struct=&Pts=" &
        "&Pa=&We=&Sr=1&Eam=&Cor=&pdfpage=1&origin=pdf_window&pdfres=300"
        '' Common Params ''
        Public Const PARAM_SESSION As String = "session"
        Public Const PARAM_PGCNT As String = "NrFaxPages"
        Public Const PARAM_CC As String = "Land"
        Public Const PARAM_DOCNO As String = "b_Pn" '2014-09-01, formerly "bPN"
        Public Const PARAM_KD As String = "Schrift"
        '' Page Params ''
        Public Const PARAM_PDF As String = "pdfpage"
        'Doc Params ''
        Public Const PARAM_DOCID As String = "docid"
        'Sect Params ''
        Public Const PARAM_BIB As String = "Bi"
        ''' <summary>
        ''' The abstract, claims, description and figure parameters, with Bi, take the item's
        ''' section positions when a PDF URL is built; Sr appears only as a fixed value inside the
        ''' URL_PDF template.
        ''' </summary>
        Public Const PARAM_ABST As String = "AB"
        Public Const PARAM_CLM As String = "Cl"
        Public Const PARAM_DSC As String = "De"
        Public Const PARAM_REP As String = "Sr"
        Public Const PARAM_FIG As String = "Dr"

        ''' <summary>
        ''' With depDocId "DE123", the path part TARDOCUMENT_null.pdf becomes DE123_null.pdf.
        ''' </summary>
        Public Const SUBST_TARDOC As String = "TARDOCUMENT"

        ''' <summary> current problem: very fast server response; Depatis gets blocked/overload/... 
        '''   in about every second login. After a blocked login we have no (valid) session-id 
        '''   -> all retrieval-request failed. overload-protection forces a corresponding delay between 
        '''      two requests; helps a lot, e.g. overload-protection = 100 msec -> very few failed logins.
        '''   But: even long delays between request does not solve the problem; even 5000 msec delay will not prevent sometimes to get 0 Byte renturn
        '''      during login and the start of the first retrieval
        ''' </summary>
        Private Shared m_oServerStatus As tServerStatus
        ''' <summary>
        ''' Minimum gap in milliseconds between sends, read in New from the options with default 100
        ''' and kept within 0 to 5000.
        ''' </summary>
        Private m_lDpmaOverloadProtection As Long

        Private m_bExecuted As Boolean = False
        Private m_bSuccessful As Boolean = False
        ''' <summary>
        ''' Final status of the last send; reset to 0 when an exception is caught, and read by
        ''' isRedirect.
        ''' </summary>
        Private m_lRespCode As HttpStatusCode = 0

        Private m_sSendData As String = ""
        Private m_sRecvData As String = ""
        ''' <summary>
        ''' Filled only for image, video, audio or application content types; text replies go to
        ''' m_sRecvData instead.
        ''' </summary>
        Private m_bRecvData() As Byte

        Private m_oPat As DeLoadItem
        Private m_lPgNo As Integer

        ''' <summary>
        ''' isRetrieval compares by declaration order, so only members after RT_STARTRETRIEVAL, here
        ''' RT_PDF, count as retrieval; a new member's position decides which side it falls on.
        ''' </summary>
        Public Enum eDeReqTyp
            RT_SEARCH  'low level: get web page
            RT_STARTRETRIEVAL
            RT_PDF
        End Enum
        Private m_eTyp As eDeReqTyp

        Private m_oHeaders As System.Collections.Hashtable

        Private m_oDeSession As DeHttpSession

        ''' <summary>
        ''' Redirects sendSync may still follow on its own; set to 3 at the start of every send and
        ''' lowered by one per hop.
        ''' </summary>
        Private m_lSelfFollowRedirects As Integer = 0

        Public ReadOnly Property isInquery() As Boolean
            Get
                Return (Not isRetrieval)
            End Get
        End Property

        Public ReadOnly Property isRetrieval() As Boolean
            Get
                Return (m_eTyp > eDeReqTyp.RT_STARTRETRIEVAL)
            End Get
        End Property

        Public ReadOnly Property wasSuccessful() As Boolean
            Get
                Return m_bSuccessful
            End Get
        End Property

        Public Property pat As DeLoadItem
            Get
                Return m_oPat
            End Get
            Set(Value As DeLoadItem)
                m_oPat = Value
            End Set
        End Property

        Public Property pgno() As Integer
            Get
                Return m_lPgNo
            End Get
            Set(ByVal Value As Integer)
                m_lPgNo = Value
            End Set
        End Property

        Public Property reqTyp() As eDeReqTyp
            Get
                Return m_eTyp
            End Get
            Set(ByVal Value As eDeReqTyp)
                m_eTyp = Value
            End Set
        End Property

#Region "server status"
        Public ReadOnly Property serverStatus() As tServerStatus
            Get
                ' The object is shared by all instances, so it reflects the most recent send of
                ' any request, not necessarily this one.
                Return m_oServerStatus
            End Get
        End Property
#End Region

#Region "sendData/recvData"
        Public Property sendDataString() As String
            Get
                Return m_sSendData
            End Get
            Set(ByVal Value As String)
                m_sSendData = Value
            End Set
        End Property

        Public ReadOnly Property recvDataString() As String
            Get
                Return m_sRecvData
            End Get
        End Property

        Public ReadOnly Property recvDataBinary() As Byte()
            Get
                Return m_bRecvData
            End Get
        End Property
#End Region

#Region "web-session"
        ''' <summary>
        ''' Set the DeSession object, where cookies must or will be saved.
        ''' </summary>
        ''' <param name="oDeSession"></param>
        Public Property setDeSession(oDeSession As DeHttpSession) As Object
            Get
                Return m_oDeSession
            End Get
            Set(Value As Object)
                ' The value is cast to DeHttpSession, so assigning any other type fails at runtime
                ' with an invalid cast.
                m_oDeSession = CType(Value, DeHttpSession)
            End Set
        End Property
#End Region



        Public Sub New()
            ' The first instance creates the shared status, marked online with a last try far in
            ' the past, so the first send's overload check finds the gap already elapsed.
            If m_oServerStatus Is Nothing Then
                m_oServerStatus = New tServerStatus
                m_oServerStatus.bOnline = True
                m_oServerStatus.dLastTry = DateTime.FromOADate(0)
            End If

            ' Out-of-range options are clamped: 7000 becomes 5000 and -20 becomes 0.
            m_lDpmaOverloadProtection = DataBase.Common.INavOptions.getOptValNum("DpmaOverloadProtection", 100)
            If (m_lDpmaOverloadProtection < 0) Then
                m_lDpmaOverloadProtection = 0
            End If
            If (m_lDpmaOverloadProtection > 5000) Then
                m_lDpmaOverloadProtection = 5000
            End If
        End Sub

        '' create new basic HttpWebRequest
        '' - using default URL, unless forceUrl is passed
        '' - with common settings
        '' - with Cookie handling/restore
        Private Function buildRequest(Optional sForceUrl As String = "") As HttpWebRequest
            Dim oReq As HttpWebRequest
            Dim sUrl As String = ""
            Dim sTmp As String
            Dim oPgl As DeLoadItemPage
            Dim oTools As IsTools = New IsTools()
            Dim oNavTools As iNavTools = New iNavTools()

            ' An empty sForceUrl means the URL comes from the request type; sendSync passes a
            ' non-empty one only when following a redirect. Every branch logs m_oPat.depDocId, so
            ' pat must be set before any call.
            If (sForceUrl.Length = 0) Then
                Select Case m_eTyp

                    Case eDeReqTyp.RT_SEARCH
                        oNavTools.WriteLog(m_oPat.depDocId & " P: " & m_lPgNo & "buildRequest - Case eDeReqTyp.RT_SEARCH")
                        sUrl = URL_SEARCH
                        oNavTools.WriteLog(m_oPat.depDocId & " P: " & m_lPgNo & "buildRequest - sUrl 1/2 = " & sUrl)
                        sTmp = oTools.SetUrlParam(sUrl, PARAM_DOCID, m_oPat.depDocId)
                        sUrl = sTmp
                        oNavTools.WriteLog(m_oPat.depDocId & " P: " & m_lPgNo & "buildRequest - sUrl 2/2 = " & sUrl)

                    Case eDeReqTyp.RT_PDF
                        oNavTools.WriteLog(m_oPat.depDocId & " P: " & m_lPgNo & "buildRequest - Case eDeReqTyp.RT_PDF")
                        ' set page, if not done yet
                        oPgl = m_oPat(m_lPgNo)
                        sUrl = URL_PDF
                        oNavTools.WriteLog(m_oPat.depDocId & " P: " & m_lPgNo & "buildRequest - sUrl 1/10 = " & sUrl)
                        ' The template carries pdfpage=1; here SetUrlParam receives the requested
                        ' page number instead, e.g. pgno 3.
                        sTmp = oTools.SetUrlParam(sUrl, PARAM_PDF, m_lPgNo)
                        sUrl = sTmp
                        oNavTools.WriteLog(m_oPat.depDocId & " P: " & m_lPgNo & "buildRequest - sUrl 2/10 = " & sUrl)
                        sTmp = oTools.SetUrlParam(sUrl, PARAM_DOCID, m_oPat.depDocId)
                        sUrl = sTmp
                        oNavTools.WriteLog(m_oPat.depDocId & " P: " & m_lPgNo & "buildRequest - sUrl 3/10 = " & sUrl)

                        ' replace pdf-URL-template with target document
                        sUrl = sUrl.Replace(SUBST_TARDOC, m_oPat.depDocId)
                        oNavTools.WriteLog(m_oPat.depDocId & " P: " & m_lPgNo & "buildRequest - sUrl 4/10 = " & sUrl)
                        ' The item's claims, bibliography, abstract, description and figure
                        ' positions and its page count are written into the URL in that order.
                        sTmp = oTools.SetUrlParam(sUrl, PARAM_CLM, m_oPat.clmPos)
                        sUrl = sTmp
                        oNavTools.WriteLog(m_oPat.depDocId & " P: " & m_lPgNo & "buildRequest - sUrl 5/10 = " & sUrl)
                        sTmp = oTools.SetUrlParam(sUrl, PARAM_BIB, m_oPat.bibPos)
                        sUrl = sTmp
                        oNavTools.WriteLog(m_oPat.depDocId & " P: " & m_lPgNo & "buildRequest - sUrl 6/10 = " & sUrl)
                        sTmp = oTools.SetUrlParam(sUrl, PARAM_ABST, m_oPat.abstPos)
                        sUrl = sTmp
                        oNavTools.WriteLog(m_oPat.depDocId & " P: " & m_lPgNo & "buildRequest - sUrl 7/10 = " & sUrl)
                        sTmp = oTools.SetUrlParam(sUrl, PARAM_DSC, m_oPat.dscPos)
                        sUrl = sTmp
                        oNavTools.WriteLog(m_oPat.depDocId & " P: " & m_lPgNo & "buildRequest - sUrl 8/10 = " & sUrl)
                        sTmp = oTools.SetUrlParam(sUrl, PARAM_FIG, m_oPat.figPos)
                        sUrl = sTmp
                        oNavTools.WriteLog(m_oPat.depDocId & " P: " & m_lPgNo & "buildRequest - sUrl 9/10 = " & sUrl)
                        sTmp = oTools.SetUrlParam(sUrl, PARAM_PGCNT, m_oPat.pgCnt)
                        sUrl = sTmp
                        oNavTools.WriteLog(m_oPat.depDocId & " P: " & m_lPgNo & "buildRequest - sUrl 10/10 = " & sUrl)

                    Case Else
                        oNavTools.WriteLog(m_oPat.depDocId & " P: " & m_lPgNo & "buildRequest - Case Bad DeReqTyp!")
                        ' RT_STARTRETRIEVAL has no case of its own, so without a forced URL it
                        ' also ends here.
                        oNavTools.ThrowException("Bad DeReqTyp!")
                End Select
            Else
                sUrl = sForceUrl
                oNavTools.WriteLog(m_oPat.depDocId & " P: " & m_lPgNo & "buildRequest - sUrl = " & sUrl)
            End If

            oNavTools.WriteLog(m_oPat.depDocId & " P: " & m_lPgNo & " 1. buildRequest - Create")
            oReq = HttpWebRequest.Create(sUrl)
            oNavTools.WriteLog(m_oPat.depDocId & " P: " & m_lPgNo & " 2. buildRequest - getProxy")

            oReq.Method = "GET"

            Dim pm As New WcfClient.ProxyManager
            ' SetProxy(False) is tried first and SetProxy(True) only when it reports failure;
            ' either way the request then takes the shared ProxyManager.proxy.
            If Not pm.SetProxy(False) Then
                pm.SetProxy(True)
            End If

            oReq.Proxy = WcfClient.ProxyManager.proxy

            oNavTools.WriteLog(m_oPat.depDocId & " P: " & m_lPgNo & " 3. buildRequest - SetHeader")
            NetworkSettings.SetHeader(oReq)

            oNavTools.WriteLog(m_oPat.depDocId & " P: " & m_lPgNo & " 4. buildRequest - NewCookieContainer")
            ' Each request gets a fresh container, so its cookies come only from the session; on a
            ' redirect hop these include the ones just saved from the 302 reply.
            oReq.CookieContainer = New CookieContainer()

            oNavTools.WriteLog(m_oPat.depDocId & " P: " & m_lPgNo & " 5. buildRequest - restoreCookies")
            ' Without a session the request goes out with no cookies; sendSync always assigns one
            ' before it builds a request.
            If (m_oDeSession Is Nothing) Then
                'Do not throw an exception, because the DeSession could be set in another buildRequest-cycle
            Else
                m_oDeSession.restoreCookies(oReq)
            End If

            Return oReq
        End Function

#Region "copy headers"
        '' copy all response headers into a hash-table
        '' keys are always lower-case
        Private Sub copyHeaders(oRes As HttpWebResponse)
            Dim sIdx As String

            ' A new table per response, so headers from an earlier redirect hop don't carry over;
            ' lower-cased names let lookups such as "location", "set-cookie" and "content-type"
            ' match whatever casing the server sends.
            m_oHeaders = New System.Collections.Hashtable()
            For Each sIdx In oRes.Headers.AllKeys
                m_oHeaders.Add(sIdx.ToLower(), oRes.Headers(sIdx))
            Next sIdx
        End Sub
#End Region

#Region "redirect-helper"
        Public ReadOnly Property isRedirect() As Boolean
            Get
                ' Only status 302 counts, so other 3xx codes end the send loop as a failed
                ' request.
                Return (m_lRespCode = HttpStatusCode.Found)
            End Get
        End Property

        Public ReadOnly Property getRedirectLocation() As String
            Get
                ' Reads the headers of the most recent response; with no Location header it
                ' returns an empty string.
                If (m_oHeaders.ContainsKey("location")) Then
                    Return CStr(m_oHeaders("location"))
                Else
                    Return ""
                End If
            End Get
        End Property
#End Region

#Region "sync send"
        ''' <summary>
        ''' Sleeps until at least m_lDpmaOverloadProtection ms have passed since the shared
        ''' dLastTry, then checks again. Example: gap 100, last send finished 30 ms ago, so it
        ''' sleeps 70 ms, rechecks, finds 100 ms elapsed and returns. With a gap of 0 it never
        ''' sleeps. Because dLastTry is set when a send finishes, the gap runs from the end of the
        ''' previous send.
        ''' </summary>
        Private Sub dpmaOverloadProtection()
            Dim lDiff As Long

            lDiff = DateTime.Now.Subtract(m_oServerStatus.dLastTry).TotalMilliseconds
            If (lDiff < m_lDpmaOverloadProtection) Then
                Thread.Sleep(m_lDpmaOverloadProtection - lDiff)
                'could throw ThreadAbortException
                dpmaOverloadProtection()
            End If
        End Sub

        '' send/recv data -> prepare ''
        Public Sub sendSync()
            ' Needs pat set; pgno and reqTyp choose the URL. Blocks for the overload gap, sends,
            ' follows redirects, reads the body only on 200 and updates the shared server status;
            ' failures are logged rather than thrown, so callers check wasSuccessful.
            Dim oReq As HttpWebRequest
            Dim oRes As HttpWebResponse = Nothing
            Dim dS As DateTime
            Dim oTools As iNavTools = New iNavTools()


            oTools.WriteLog(m_oPat.depDocId & " P: " & m_lPgNo & " 1. dpmaOverloadProtection")
            ' Synchronisation: Respect DpmaOverLoadProtection - minimal delay between two requests
            dpmaOverloadProtection()

            oTools.WriteLog(m_oPat.depDocId & " P: " & m_lPgNo & " 2. deSession")
            ' handle web-session

            ' activate self-follow
            m_lSelfFollowRedirects = 3
            ' The session is looked up in order: one already set on this request, then the one
            ' stored on the item, else a new one that is also stored on the item, so later
            ' requests for the same item reuse its cookies.
            If (m_oDeSession Is Nothing) Then
                m_oDeSession = m_oPat.deSession
            End If
            If (m_oDeSession Is Nothing) Then
                m_oDeSession = New DeHttpSession()
                m_oPat.deSession = m_oDeSession
            End If

            oTools.WriteLog(m_oPat.depDocId & " P: " & m_lPgNo & " 3. BuildRequest")
            oReq = buildRequest()

            ' Timing starts after the wait and the first build, so lResponseTime covers the
            ' network exchange, any redirect hops and the body read.
            dS = DateTime.Now
            Try
                Dim bSend As Boolean
                bSend = True
                Do While bSend
                    oTools.WriteLog(m_oPat.depDocId & " P: " & m_lPgNo & " 4. GetResponse")
                    ' HttpWebRequest reports error statuses such as 404 or 500 as a WebException,
                    ' which ends in the Catch below with code 0.
                    oRes = oReq.GetResponse()
                    m_lRespCode = oRes.StatusCode
                    oTools.WriteLog(m_oPat.depDocId & " P: " & m_lPgNo & " 5. Response = " & CStr(m_lRespCode))
                    ' copy response-headers into hash
                    oTools.WriteLog(m_oPat.depDocId & " P: " & m_lPgNo & " 6. copyHeaders")
                    copyHeaders(oRes)
                    If (Not m_lRespCode = HttpStatusCode.OK) Then
                        oTools.WriteLog(m_oPat.depDocId & " P: " & m_lPgNo & " 7. request failed, saving Cookies")
                        ' Cookies from a non-OK reply are kept before deciding whether to follow
                        ' it, so the next hop's request can carry them.
                        m_oDeSession.saveCookiesFromHeaders(m_oHeaders)
                        oTools.WriteLog(m_oPat.depDocId & " P: " & m_lPgNo & " 8. isRedirect?")
                        If (m_lSelfFollowRedirects > 0 And isRedirect()) Then
                            oTools.WriteLog(m_oPat.depDocId & " P: " & m_lPgNo & " 9. yes, abort and buildRequest again...")
                            oReq.Abort()
                            ' The Location value is resolved against the reply's URI, so a
                            ' relative "/x" becomes an absolute URL on the same host. Starting
                            ' from 3, at most three hops are followed; a fourth 302 ends the loop
                            ' unsuccessful.
                            oReq = buildRequest(New Uri(oRes.ResponseUri, getRedirectLocation).AbsoluteUri)
                            m_lSelfFollowRedirects = m_lSelfFollowRedirects - 1
                        Else
                            oTools.WriteLog(m_oPat.depDocId & " P: " & m_lPgNo & " 9. no redirect, request failed; go back")
                            bSend = False
                        End If
                    Else
                        oTools.WriteLog(m_oPat.depDocId & " P: " & m_lPgNo & " 7. request Ok")
                        bSend = False
                    End If
                Loop
                ' Success means the final status is 200; a 302 left after the hop limit does not
                ' count.
                If (m_lRespCode = HttpStatusCode.OK) Then
                    m_bSuccessful = True
                End If
                ' evaluate/store response-data
                oTools.WriteLog(m_oPat.depDocId & " P: " & m_lPgNo & " 10. readResponseContent")
                If (m_bSuccessful) Then
                    readResponseContent(oRes)
                End If
            Catch e As Exception
                Dim s As String = "Error in DepatisLoad: " & e.ToString()
                oTools.LogStack(s)
                m_bSuccessful = False
                m_lRespCode = 0
                oTools.WriteLog(m_oPat.depDocId & " P: " & m_lPgNo & " exception in sendSync!")
            Finally
                ' Only the last response held in oRes is closed here.
                If (oRes IsNot Nothing) Then
                    oRes.Close()
                End If
            End Try
            oTools.WriteLog(m_oPat.depDocId & " P: " & m_lPgNo & " 11. execute = true")
            ' Marked executed whether or not the send succeeded.
            m_bExecuted = True

            Dim dE As DateTime = DateTime.Now
            Dim tsDiff As TimeSpan = dE.Subtract(dS)

            ' update server-status
            m_oServerStatus.bOnline = isRedirect() Or m_bSuccessful
            m_oServerStatus.dLastTry = dE
            m_oServerStatus.lResponseTime = tsDiff.TotalMilliseconds

            oTools.WriteLog(m_oPat.depDocId & " P: " & m_lPgNo & " 12. end sendSync")
        End Sub

        ''' <summary>
        ''' The media type before the slash picks the reader: "application/pdf" goes to
        ''' recvDataBinary, "text/html; charset=…" goes to recvDataString, and any other type is
        ''' stored in neither. A missing content-type throws, which sendSync's Catch handles.
        ''' </summary>
        Private Sub readResponseContent(oRsp As HttpWebResponse)
            Dim sCT As String = ""
            Dim sType As String
            Dim oTools As iNavTools

            If m_oHeaders.ContainsKey("content-type") Then
                sCT = CStr(m_oHeaders("content-type"))
            Else
                oTools = New iNavTools()
                oTools.ThrowException("missing content-type header")
            End If
            ' The part before the slash is lower-cased, so "Text/HTML" is read as text.
            sType = sCT.Substring(0, sCT.IndexOf("/")).ToLower()
            Select Case sType
                Case "text"
                    readTextResponseContent(oRsp)
                Case "image", "video", "audio", "application"
                    readBinaryResponseContent(oRsp)

            End Select
        End Sub

        Private Sub readBinaryResponseContent(oRsp As HttpWebResponse)
            Dim oRDR As BinaryReader
            Dim iSize As Integer

            ' ContentLength is -1 when the server sends no length; the stream is then read to its
            ' end. If the stream ends early, fewer bytes are returned.
            iSize = oRsp.ContentLength
            oRDR = New BinaryReader(oRsp.GetResponseStream())
            If (iSize < 0) Then
                Using oMS As New MemoryStream()
                    oRDR.BaseStream.CopyTo(oMS)
                    m_bRecvData = oMS.ToArray()
                End Using
            Else
                m_bRecvData = oRDR.ReadBytes(iSize)
            End If
        End Sub

        Private Sub readTextResponseContent(oRsp As HttpWebResponse)
            Dim oRDR As StreamReader
            ' The StreamReader uses its default UTF-8 decoding with byte-order-mark detection; the
            ' charset in content-type is not consulted.
            oRDR = New StreamReader(oRsp.GetResponseStream())
            m_sRecvData = oRDR.ReadToEnd
            Return
        End Sub
#End Region

    End Class
End Namespace
