' Talks to the OPS SOAP service over HTTP POST for patent document inquiry and page retrieval.
' Both public calls build an envelope with getRequestXML from the templates in OpsSOAPConstants,
' then pass it to CreateHTTPRequest, which writes the body before returning, and read the
' response. DocumentInquiry keeps the first element inside the SOAP body as text with namespace
' prefixes and declarations removed. DocumentRetrieval scans the raw multipart reply for the bytes
' between the end of the TIFF part header and the next MIME boundary. Errors while reading or
' parsing a response are caught and turned into empty results.
Imports WcfClient
Imports System.IO
Imports System.Xml
Imports System.Net
Public Class OpsSOAPClient
    Inherits OpsClient

    Public Overrides Function DocumentInquiry(ByVal cc As String, ByVal docNo As String, ByVal kd As String, _
        ByRef outResult As String) As Boolean
        Dim bRet As Boolean
        Dim inReq As String = getRequestXML(Action.Inquiry, cc, docNo, kd, "", "", "", 0)
        Dim oReq As HttpWebRequest = CreateHTTPRequest(Action.Inquiry, inReq)
        Dim oRsp As HttpWebResponse = CType(oReq.GetResponse, HttpWebResponse)
        bRet = GetTextResponseContent(oRsp, outResult)
        oRsp.Close()
        ' An empty result means GetTextResponseContent failed, so the caller gets False together
        ' with the empty string.
        If outResult.Length = 0 Then Return False
        ' Dropping "ops:" and "xmlns:" and renaming any remaining xmlns to xx turns each namespace
        ' declaration into a plain attribute, so unprefixed XPath names can match the elements;
        ' the SOAP: tag is added only after that.
        outResult = "SOAP:" & outResult.Replace("ops:", "").Replace("xmlns:", "").Replace("xmlns", "xx")
        Return bRet
    End Function

    Public Function DocumentRetrieval(ByVal eDocNo As String, ByVal eSystem As String, ByVal eFormat As String, _
       ByVal pageNo As Integer) As Byte()
        Dim inReq As String = getRequestXML(Action.Retrieval, "", "", "", eDocNo, eSystem, eFormat, pageNo)
        Dim oReq As HttpWebRequest = CreateHTTPRequest(Action.Retrieval, inReq)
        Dim oRsp As HttpWebResponse = CType(oReq.GetResponse, HttpWebResponse)
        Dim outData() As Byte = New Byte() {}
        ' The returned Boolean is ignored; after a failure outData is a zero-length array.
        GetBinaryResponseContent(oRsp, outData)
        oRsp.Close()
        Return outData
    End Function
    Private Function GetTextResponseContent(ByVal oRsp As HttpWebResponse, ByRef outText As String) As Boolean
        Try
            Dim oDoc As New XmlDocument
            oDoc.XmlResolver = Nothing
            Dim sRspTxt As String = New StreamReader(oRsp.GetResponseStream).ReadToEnd
            oDoc.LoadXml(sRspTxt)

            ' Get the inside BODY section of SOAP
            outText = oDoc.FirstChild.NextSibling.FirstChild.FirstChild.OuterXml.Replace("<ops:", "<") _
            .Replace("</ops:", "</").Replace("xmlns:", "")
            Return True
        Catch ex As System.Exception
            ' Errors are logged, and the caller sees an empty string with False.
            Dim oTools As New iNavTools
            oTools.WriteLog("SOAP_Inquiry: " & ex.Message)
            outText = ""
            Return False
        End Try
    End Function
    Private Function GetBinaryResponseContent(ByVal oRsp As HttpWebResponse, ByRef outBin() As Byte) As Boolean
        Try
            Dim bRspTxt As Byte() = GetByteArrayFromWebResponse(oRsp)
            Dim bInd0 As Integer = 0
            Dim bInd9 As Integer = 0

            ' Extract binary length and get content
            GetBinaryBounds(bRspTxt, bInd0, bInd9)
            ' outBin gets bInd9 - bInd0 + 1 bytes, the inclusive range between the bounds, so a
            ' start of 40 and an end of 99 copy 60 bytes; if no marker is found both bounds stay 0
            ' and only the first byte is copied.
            ReDim Preserve outBin(bInd9 - bInd0)
            System.Array.Copy(bRspTxt, bInd0, outBin, 0, outBin.Length)
        Catch ex As System.Exception
            ' Any failure, including bounds outside the buffer, leaves a zero-length array.
            ReDim outBin(-1)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' A two-state scan: state 0 turns bytes into characters one by one until the text ends with
    ''' ".tiff&gt;", then skips CR and LF and marks the next byte as outStart; state 1 checks at
    ''' each index whether the byEnd sequence ends there.
    ''' </summary>
    Private Sub GetBinaryBounds(ByVal b() As Byte, ByRef outStart As Integer, _
      ByRef outEnd As Integer)
        Dim sRspTxt As String = ""
        Dim byState As Integer = 0
        Dim byEnd() As Byte = {13, 10, 45, 45, 77, 73, 77, 69}
        Dim i As Integer
        Dim j As Integer
        Dim bMatch As Boolean
        For i = 0 To b.Length - 1
            If byState = 0 Then

                ' If TIFF, end at ".tiff>"
                sRspTxt = sRspTxt & Convert.ToChar(b(i))
                If sRspTxt.EndsWith(".tiff>") Then

                    ' Find start of binary content
                    Do While (b(i + 1) = 10 Or b(i + 1) = 13)
                        i = i + 1
                    Loop
                    outStart = i + 1
                    byState = 1
                End If
            Else

                ' If TIFF, end at head of "--MIME"
                bMatch = True
                For j = 0 To byEnd.Length - 1
                    ' Compares the byEnd.Length bytes that end at index i against byEnd.
                    If b(i - byEnd.Length + j + 1) <> byEnd(j) Then
                        bMatch = False
                        Exit For
                    End If
                Next
                If bMatch Then
                    ' With the sequence at indices 100 to 107, i is 107 and outEnd is 99, the last
                    ' content byte, which GetBinaryResponseContent treats as inclusive.
                    outEnd = i - byEnd.Length
                    Exit For
                End If
            End If
        Next
    End Sub


    ''' <summary>
    ''' Reads one byte at a time until ReadByte returns -1 at the end of the stream; a read error
    ''' yields an empty array rather than the bytes read so far.
    ''' </summary>
    Private Function GetByteArrayFromWebResponse(ByVal oRsp As HttpWebResponse) As Byte()
        Try
            Dim oStream As Stream = oRsp.GetResponseStream
            Dim myBytes As New List(Of Byte)
            Dim i As Integer = oStream.ReadByte
            While i > -1
                myBytes.Add(Convert.ToByte(i))
                i = oStream.ReadByte
            End While
            Return myBytes.ToArray
        Catch ex As System.Exception
            Return New Byte() {}
        End Try
    End Function

    Private Function CreateHTTPRequest(ByVal act As Action, ByVal inReqXml As String) As HttpWebRequest
        Dim oReq As HttpWebRequest = CType(WebRequest.Create(GetOPSUrl(act)), HttpWebRequest)
        Dim oPm As New ProxyManager
        ' When SetProxy(False) reports failure it is retried with True; either way the request
        ' then takes the shared ProxyManager.proxy.
        If Not oPm.SetProxy(False) Then
            oPm.SetProxy(True)
        End If
        ' Method, headers, content type and proxy are all set before GetRequestStream, because
        ' HttpWebRequest rejects those changes once the request stream is open.
        oReq.Method = "POST"
        oReq.Headers.Add("SOAPAction", GetOPSAction(act))
        oReq.ContentType = "text/xml;charset=utf-8"
        oReq.Proxy = ProxyManager.proxy

        'Write data
        Dim writer As New IO.StreamWriter(oReq.GetRequestStream)
        writer.Write(inReqXml)
        ' Closing the writer flushes the body, so the caller's GetResponse sends the complete
        ' request.
        writer.Close()
        Return oReq
    End Function


    ''' <summary>
    ''' Both actions use the same endpoint; only the SOAPAction header tells them apart.
    ''' </summary>
    Private Function GetOPSUrl(ByVal act As Action) As String
        Return "http://ops.epo.org:80/3.0/soap-services"
    End Function
    ''' <summary>
    ''' Any value other than the two actions gets "UNKNOWN".
    ''' </summary>
    Private Function GetOPSAction(ByVal act As Action) As String
        If act = Action.Inquiry Then Return "document-inquiry"
        If act = Action.Retrieval Then Return "document-retrieval"
        Return "UNKNOWN"
    End Function
    ''' <summary>
    ''' Every placeholder is replaced whether or not the chosen template has it, so absent ones cost
    ''' nothing, and an unknown act leaves an empty body inside the envelope; for Retrieval with
    ''' pageNo 3, page-number becomes "3".
    ''' </summary>
    Private Function getRequestXML(ByVal act As Action, ByVal cc As String, ByVal docNo As String, ByVal kd As String, _
      ByVal eDocNo As String, ByVal eSystem As String, ByVal eFormat As String, ByVal pageNo As Integer) As String
        Dim sRet As String = ""
        Dim sBody As String = ""

        sRet = sRet & "<soapenv:Envelope"
        sRet = sRet & " xmlns:soapenv = 'http://schemas.xmlsoap.org/soap/envelope/'"
        sRet = sRet & " xmlns:ops = 'http://ops.epo.org'"
        sRet = sRet & " xmlns:exc='http://www.epo.org/exchange'>"
        sRet = sRet & "<soapenv:Header/>"
        sRet = sRet & "<soapenv:Body>"
        If act = Action.Inquiry Then

            sBody = OpsSOAPConstants.OPS_SOAP_DOCINQUERY

        ElseIf act = Action.Retrieval Then

            sBody = OpsSOAPConstants.OPS_SOAP_DOCRETRIEVAL

        End If
        sBody = Replace(sBody, OpsSOAPConstants.REPLACE_DCC, cc)
        sBody = Replace(sBody, OpsSOAPConstants.REPLACE_DDOCNO, docNo)
        sBody = Replace(sBody, OpsSOAPConstants.REPLACE_DKD, kd)
        sBody = Replace(sBody, OpsSOAPConstants.REPLACE_ECC, cc)
        sBody = Replace(sBody, OpsSOAPConstants.REPLACE_EDOCNO, docNo)
        sBody = Replace(sBody, OpsSOAPConstants.REPLACE_EKD, kd)

        sBody = Replace(sBody, OpsSOAPConstants.REPLACE_EICC, cc)
        sBody = Replace(sBody, OpsSOAPConstants.REPLACE_EIDOCNO, docNo)
        sBody = Replace(sBody, OpsSOAPConstants.REPLACE_EIKD, kd)
        sBody = Replace(sBody, OpsSOAPConstants.REPLACE_EDOCID, eDocNo)
        sBody = Replace(sBody, OpsSOAPConstants.REPLACE_ESYSTEM, eSystem)
        sBody = Replace(sBody, OpsSOAPConstants.REPLACE_FORMAT, eFormat)

        sBody = Replace(sBody, OpsSOAPConstants.REPLACE_PGNO, pageNo.ToString)
        sRet = sRet & sBody
        sRet = sRet & "</soapenv:Body>"
        sRet = sRet & "</soapenv:Envelope>"

        Return sRet
    End Function

    ''' <summary>
    ''' These values pick both the SOAPAction header and the template getRequestXML uses.
    ''' </summary>
    Public Enum Action
        Inquiry = 1
        Retrieval = 2
    End Enum

End Class

''' <summary>
''' Placeholder tokens and request bodies for getRequestXML; each token is replaced wherever it
''' appears in the chosen body.
''' </summary>
Public Class OpsSOAPConstants
    Public Const REPLACE_ICC As String = "#ICC#"
    Public Const REPLACE_IDOCNO As String = "#IDOCNO#"
    Public Const REPLACE_IKD As String = "#IKD#"
    Public Const REPLACE_DCC As String = "#DCC#"
    Public Const REPLACE_DDOCNO As String = "#DDOCNO#"
    Public Const REPLACE_DKD As String = "#DKD#"
    Public Const REPLACE_ECC As String = "#ECC#"
    Public Const REPLACE_EDOCNO As String = "#EDOCNO#"
    Public Const REPLACE_EKD As String = "#EKD#"
    Public Const REPLACE_EICC As String = "#EICC#"
    Public Const REPLACE_EIDOCNO As String = "#EIDOCNO#"
    Public Const REPLACE_EIKD As String = "#EIKD#"
    Public Const REPLACE_PGNO As String = "#PGNO#"
    Public Const REPLACE_EDOCID As String = "#EDOCID#"
    Public Const REPLACE_ESYSTEM As String = "#ESYSTEM#"
    Public Const REPLACE_FORMAT As String = "#EFORMAT#"

    ''' <summary>
    ''' Takes the country from #DCC#, the number from #EIDOCNO# and the kind from #DKD#;
    ''' getRequestXML fills all three from cc, docNo and kd.
    ''' </summary>
    Public Const OPS_SOAP_DOCINQUERY As String = "<ops:document-inquiry>" _
    & "<ops:publication-reference data-format=""docdb"">" _
    & "<exc:document-id><exc:country>#DCC#</exc:country><exc:doc-number>#EIDOCNO#</exc:doc-number><exc:kind>#DKD#</exc:kind></exc:document-id>" _
    & "</ops:publication-reference>" _
    & "</ops:document-inquiry>"

    ''' <summary>
    ''' Carries the document id, page number, format and system as attributes of a single empty
    ''' element.
    ''' </summary>
    Public Const OPS_SOAP_DOCRETRIEVAL As String = "<ops:document-retrieval id=""#EDOCID#"" page-number=""#PGNO#"" document-format=""#EFORMAT#"" system=""#ESYSTEM#""></ops:document-retrieval>"

End Class
