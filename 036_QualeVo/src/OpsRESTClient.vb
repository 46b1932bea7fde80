' Talks to the ops.epo.org REST service over HTTP in two steps: an inquiry that returns XML
' describing a document's images, and retrieval of a single page as bytes. DocumentInquiry builds
' the inquiry URL and tries a second form when the first fails. It returns the XML with namespace
' prefixes stripped and a "REST:" prefix added. DocumentRetrieval downloads one page with retries.
' Both public calls hold one shared lock, so requests from all instances run one at a time.
Imports System.IO
Imports System.Net

Imports WcfClient
Imports QualeVo.Download.Ops

Public Class OpsRESTClient
    Inherits OpsClient

    ''' <summary>
    ''' #CC#, #DOCNO# and #KD# are placeholders filled by GetInquiryUrl; the kind follows a dot
    ''' after the number.
    ''' </summary>
    Private Const OPS_REQUEST_URL As String = "http://ops.epo.org/3.0/rest-services/published-data/publication/epodoc/#CC##DOCNO#.#KD#/images"
    Private Const OPS_DOWNLOAD_URL As String = "http://ops.epo.org/3.0/rest-services/"

    ''' <summary>
    ''' Shared, so the lock covers every instance of the class in the process.
    ''' </summary>
    Private Shared sh_ReqLock As New Object

    Public Overrides Function DocumentInquiry(ByVal cc As String, ByVal docNo As String, ByVal kd As String, ByRef outResult As String) As Boolean
        SyncLock sh_ReqLock
            Dim bFound As Boolean = False
            Try
                docNo = OPSNumConverter.Convert(cc, docNo, kd)
                bFound = Me.TryDownloadInquiry(Me.GetInquiryUrl(cc, docNo, kd), outResult)

                If Not bFound Then
                    Dim sKdTo As String = "." & kd & "/"
                    Dim sKdFrom As String = kd & "/"
                    ' The second try drops the dot before the kind. With cc "EP", number "1000000"
                    ' and kind "A1", .../epodoc/EP1000000.A1/images becomes
                    ' .../epodoc/EP1000000A1/images.
                    bFound = Me.TryDownloadInquiry(Me.GetInquiryUrl(cc, docNo, kd).Replace(sKdTo, sKdFrom), outResult)
                End If
            Catch ex As Exception
                ' Any exception, including one from the number conversion, leaves an empty result,
                ' and the call returns False.
                outResult = ""
            End Try

            If outResult.Length = 0 Then
                Return False
            Else
                outResult = "REST:" & outResult
                Return bFound
            End If
        End SyncLock
    End Function

    Private Function TryDownloadInquiry(ByVal url As String, ByRef outXML As String) As Boolean
        Dim iNLog As New iNavTools
        Try
            iNLog.WriteLog("Try Inquiry: " & url)

            Dim iWc As New WebClient()
            Dim spos As Integer = 0

            Dim sres As String = ""
            Dim pmg As New ProxyManager
            ' SetProxy is called with False first and with True only when that returns False; the
            ' shared ProxyManager.proxy is then used.
            If Not pmg.SetProxy(False) Then
                pmg.SetProxy(True)
            End If
            iWc.Headers.Add("Accept", "application/ops+xml")
            iWc.Proxy = ProxyManager.proxy
            sres = iWc.DownloadString(url)

            'Delete all links from header
            If sres.Length > 0 Then
                ' Text before the root element is cut off; at position 0 or when the tag is absent
                ' the text stays whole. Prefixes are then removed and xmlns becomes xx, so
                ' xmlns="..." turns into a plain xx attribute and the reader's unprefixed XPath
                ' matches.
                spos = sres.IndexOf("<ops:world-patent-data")
                If spos > 0 Then
                    sres = sres.Substring(spos)
                End If
                sres = sres.Replace("ops:", "").Replace("xmlns:", "").Replace("xmlns", "xx")

                outXML = sres
                ' Any non-empty body counts as success; HTTP errors surface as exceptions and give
                ' False.
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            iNLog.WriteLog("REST_Inquiry: " & ex.Message)
            Return False
        End Try

    End Function

    Public Function DocumentRetrieval(ByVal opsLink As String, ByVal pageNo As Integer) As Byte()
        SyncLock sh_ReqLock
            Dim inav As New iNavTools
            If opsLink.Trim.Length = 0 Then
                inav.WriteLog("OpsLink is empty; Download FAILED!!")
                Return New Byte() {}
            End If

            Dim pmg As New ProxyManager
            pmg.SetProxy(False)

            Dim sres As String = ""
            Dim nri As Integer
            Dim bRet As Byte() = New Byte() {}
            Dim bSuc As Boolean = False

            ' Up to six attempts; the loop ends early once an attempt returns at least one byte.
            For nri = 0 To 5
                If bSuc Then
                    Exit For
                End If
                Try
                    inav.WriteLog("Try download (Page - " & pageNo.ToString & "): " + Me.GetRetrievalUrl(opsLink))

                    Dim rq As HttpWebRequest = WebRequest.Create(Me.GetRetrievalUrl(opsLink))
                    rq.Headers.Clear()
                    rq.Method = "GET"
                    rq.Proxy = ProxyManager.proxy
                    rq.Accept = "application/tiff"
                    ' X-OPS-Range selects the page to return.
                    rq.Headers.Add("X-OPS-Range", pageNo.ToString)
                    rq.Headers.Add("Cache-Control", "no-cache")
                    rq.Headers.Add("Pragma", "no-cache")

                    'Get Response
                    Using rsp As HttpWebResponse = rq.GetResponse()

                    Dim obr As BinaryReader
                    obr = New BinaryReader(rsp.GetResponseStream())

                    For Each ty As String In rsp.Headers.Keys
                    Next

                    ' ContentLength is -1 when the server omits the header, which makes ReadBytes
                    ' throw, and that attempt counts as failed.
                    bRet = obr.ReadBytes(CInt(rsp.ContentLength))

                    bSuc = bRet.Length > 0
                    End Using

                Catch exw As Net.WebException
                    Dim rtr As Integer = 0

                    ' The Retry-After value is only logged; the wait before the next attempt is a
                    ' fixed five seconds.
                    If exw.Response IsNot Nothing Then
                        For Each ty As String In exw.Response.Headers
                            If ty = "Retry-After" Then
                                If IsNumeric(exw.Response.Headers(ty)) Then
                                    rtr = Convert.ToInt32(exw.Response.Headers(ty))
                                End If
                            End If
                        Next
                    End If

                    bRet = New Byte() {}
                    bSuc = False

                    inav.WriteLog("Server message: Retry-After: " & rtr.ToString & " MS")
                    System.Threading.Thread.Sleep(5000)
                    bRet = New Byte() {}
                    bSuc = False

                Catch ex As Exception
                    bRet = New Byte() {}
                    bSuc = False
                    inav.WriteLog(ex.Message)
                    ' Other errors wait 300 ms before the next attempt.
                    System.Threading.Thread.Sleep(300)
                End Try
            Next

            inav.WriteLog("Download successful (Page - " & pageNo.ToString & "): " + Me.GetRetrievalUrl(opsLink))

            ' An empty array means every attempt failed.
            Return bRet
        End SyncLock
    End Function


    ''' <summary>
    ''' Reads exactly ContentLength bytes; any error, including a missing length, yields an empty
    ''' array.
    ''' </summary>
    Private Function GetBinaryResponseContent(ByVal oRsp As HttpWebResponse) As Byte()
        Try
            Dim lRspSize As Long = oRsp.ContentLength
            Dim s As Stream = oRsp.GetResponseStream()
            Dim r As New BinaryReader(s)

            Return r.ReadBytes(Convert.ToInt32(lRspSize))
        Catch ex As Exception
            Return New Byte() {}
        End Try
    End Function

    Private Function GetInquiryUrl(ByVal cc As String, ByVal docNo As String, ByVal kd As String)
        Return OPS_REQUEST_URL.Replace("#CC#", cc).Replace("#DOCNO#", docNo).Replace("#KD#", kd)
    End Function

    ''' <summary>
    ''' opsLink is appended as a path relative to the rest-services root.
    ''' </summary>
    Private Function GetRetrievalUrl(ByVal opsLink As String)
        Return OPS_DOWNLOAD_URL & opsLink
    End Function

End Class
