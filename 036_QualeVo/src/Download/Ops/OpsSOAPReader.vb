' Turns OPS inquiry and retrieval responses into fields on an OpsLoadItem.
' ReadDocumentInqueryResponse parses the inquiry XML and lets getBestMatch pick one inquiry-result
' across every document-inquiry element. It then looks in that result for a full-document instance
' offered as SINGLE_PAGE_TIFF and copies its id, page count, format and section start pages onto
' opat. The outcome comes back as an OpsException whose num stays ERR_NONE on success.
' ReadDocumentRetrievalResponse only stores the fetched page bytes, and the private Get helpers
' read node text and attributes, returning a fallback for a missing node.
Imports System.Xml
Imports Microsoft.VisualBasic.Compatibility.VB6


Namespace Download.Ops
Friend Class OpsSOAPReader

    Public Function ReadDocumentInqueryResponse(ByRef sres As String, _
     ByRef opat As OpsLoadItem) As OpsException

        Dim xdoc As New XmlDocument
        ' With no resolver, LoadXml does not fetch external DTDs or entities the response may
        ' reference.
        xdoc.XmlResolver = Nothing
        Dim oerr As New OpsException
        oerr.pat = opat
        ' oerr starts as success; only the parse failure and the not-found tail overwrite num, so
        ' the early Return from the TIFF branch reports ERR_NONE.
        oerr.num = OpsException.ERR_NONE

        Try
            xdoc.LoadXml(sres)
        Catch ex As System.Exception
            ' Text that is not well-formed XML is reported as a failed request, with the raw
            ' response kept in param.
            oerr.num = OpsException.ERR_REQUESTFAILED '-- xml
            oerr.param = sres
            Return oerr
        End Try

        Dim nRoot As XmlNode
        Dim nBest As XmlNode
        ' On the document itself this matches only a root element named world-patent-data, and
        ' without a namespace manager that element must carry no namespace.
        nRoot = xdoc.SelectSingleNode("world-patent-data")
        nBest = Nothing

        If Not nRoot Is Nothing Then
        For Each nDoc As XmlNode In nRoot.SelectNodes("document-inquiry")
            For Each nInq As XmlNode In nDoc.SelectNodes("inquiry-result")
                ' nBest is carried through every result, so the winner is the best across all
                ' inquiries, and a tie keeps the earlier one.
                nBest = getBestMatch(nInq, nBest, opat)
            Next
        Next
        End If
        If Not nBest Is Nothing Then

            Dim nId As XmlNode
            nId = nBest.SelectSingleNode("publication-reference/document-id")
            Dim sCc As String = GetNodeValueString(nId.SelectSingleNode("country"))
            Dim sDn As String = GetNodeValueString(nId.SelectSingleNode("doc-number"))
            Dim sKd As String = GetNodeValueString(nId.SelectSingleNode("kind"))

            Dim nIns As XmlNode
            Dim oAtt As XmlAttribute
            For Each nIns In nBest.SelectNodes("document-instance")
                oAtt = GetAttribute(nIns, "system")
                ' Instances are scanned in order, and eSystem is written as soon as the system
                ' matches, even if this instance later fails the FullDocument or TIFF tests.
                If oAtt.Value = "ops.epo.org" Then
                    opat.eSystem = oAtt.Value
                    oAtt = GetAttribute(nIns, "desc")
                    If oAtt.Value = "FullDocument" Then
                        oAtt = GetAttribute(nIns, "id")
                        opat.eDocId = oAtt.Value
                        oAtt = GetAttribute(nIns, "number-of-pages")
                        opat.pgCnt = CInt(oAtt.Value)


                        Dim bHastif As Boolean = False
                        Dim nFmtOpts As XmlNode = nIns.SelectSingleNode("document-format-options")

                        Dim nFmt As XmlNode
                        ' Any one format entry equal to SINGLE_PAGE_TIFF qualifies the instance,
                        ' and eFormat is set to that text.
                        For Each nFmt In nFmtOpts.SelectNodes("document-format")
                            If GetNodeValueString(nFmt) = "SINGLE_PAGE_TIFF" Then
                                bHastif = True
                                opat.eFormat = GetNodeValueString(nFmt)
                            Else

                            End If
                        Next

                        ' Only a TIFF-capable full document ends the search with success;
                        ' otherwise the loop moves on to the next instance and, if none qualifies,
                        ' falls through to the not-found result.
                        If bHastif Then

                            Dim nDocSec As XmlNode
                            Dim nPage As XmlNode
                            Dim sName As String
                            Dim iPgNo As Integer
                            For Each nDocSec In nIns.SelectNodes("document-section")
                                nPage = GetAttribute(nDocSec, "start-page")
                                ' An attribute node's InnerText is its value, so a missing or
                                ' non-numeric start-page gives -1.
                                iPgNo = GetNodeValueinteger(nPage, -1)
                                nPage = GetAttribute(nDocSec, "name")
                                sName = GetNodeValueString(nPage, "")
                                Select Case sName
                                    Case "ABSTRACT"
                                        opat.abstPos = iPgNo
                                    Case "BIBLIOGRAPHY"
                                        opat.bibPos = iPgNo
                                    Case "CLAIMS"
                                        opat.clmPos = iPgNo
                                    Case "DESCRIPTION"
                                        opat.dscPos = iPgNo
                                    Case "DRAWINGS"
                                        opat.figPos = iPgNo
                                    Case "SEARCH_REPORT"
                                        opat.repPos = iPgNo
                                    ' Other section names leave every position unchanged.
                                    Case Else
                                        opat.repPos = opat.repPos
                                End Select
                            Next
                            Return oerr
                        End If

                    End If
                End If

            Next

        End If
        ' Reached when there is no root, no result, or no qualifying instance; any fields set
        ' during the scan stay on opat.
        oerr.num = OpsException.ERR_REQUESTEDDOCNOTFOUND
        oerr.param = opat.sCc & " " & opat.sDocNo & " " & opat.sKd
        oerr.pat = opat
        Return oerr
    End Function
    ''' <summary>
    ''' Decides between a candidate and the best so far. If the countries differ, the candidate wins
    ''' only when its country equals dCc. If they match, the one whose kind shares the longer
    ''' leading run with dKd wins, and a tie keeps xLastMatch. Only country and kind decide.
    ''' </summary>
    Private Function getBestMatch(ByVal xOne As XmlNode, ByVal xLastMatch As XmlNode, ByVal oPat As LoadItem) As XmlNode

        'bestmatch by kind cc
        If xOne Is Nothing Then Return xLastMatch
        Dim i1 As Integer
        Dim i2 As Integer

        Dim bnode As XmlNode = xOne.SelectSingleNode("publication-reference/document-id")
        Dim cc1 As String = GetNodeValueString(bnode.SelectSingleNode("country"))
        Dim dn1 As String = GetNodeValueString(bnode.SelectSingleNode("doc-number"))
        Dim kd1 As String = GetNodeValueString(bnode.SelectSingleNode("kind"))

        If xLastMatch Is Nothing Then Return xOne

        bnode = xLastMatch.SelectSingleNode("publication-reference/document-id")
        Dim cc2 As String = GetNodeValueString(bnode.SelectSingleNode("country"))
        Dim dn2 As String = GetNodeValueString(bnode.SelectSingleNode("doc-number"))
        Dim kd2 As String = GetNodeValueString(bnode.SelectSingleNode("kind"))

        If cc1 <> cc2 Then
            If cc1 = oPat.dCc Then Return xOne
            Return xLastMatch
        End If

        ' i1 ends as the length of the common prefix of kd1 and dKd: with dKd "A1", kind "A2"
        ' gives 1 and "B1" gives 0, so an A2 result beats a B1 one.
        i1 = Math.Min(kd1.Length, oPat.dKd.Length)
        While (i1 > 0)
            If Left(kd1, i1) = Left(oPat.dKd, i1) Then
                Exit While
            End If
            i1 -= 1
        End While

        i2 = Math.Min(kd2.Length, oPat.dKd.Length)
        While (i2 > 0)
            If Left(kd2, i2) = Left(oPat.dKd, i2) Then
                Exit While
            End If
            i2 -= 1
        End While

        If i1 > i2 Then
            Return xOne
        End If

        Return xLastMatch

    End Function
    ''' <summary>
    ''' sres is not read. oPage.Data receives a copy of bAtt, or Nothing when no bytes came, and the
    ''' returned oerr carries only pat and pgno.
    ''' </summary>
    Public Function ReadDocumentRetrievalResponse(ByRef sres As String, ByRef bAtt As Byte(), ByRef opat As OpsLoadItem, ByRef lrpgno As Integer)

        Dim xdoc As New XmlDocument
        Dim oerr As New OpsException
        oerr.pat = opat
        oerr.pgno = lrpgno

        Dim oPage As LoadItemPage
        oPage = opat.pg(lrpgno)
        oPage.Data = If(bAtt Is Nothing, Nothing, CType(bAtt.Clone(), Byte()))

        Return oerr
    End Function

    ''' <summary>
    ''' A numeric string such as "007" comes back as "7"; anything IsNumeric rejects gives an empty
    ''' string.
    ''' </summary>
    Private Function ParseNumStr(ByRef sStr As String) As String
        'this could be made faster...
        If IsNumeric(sStr) Then
            Return CStr(CInt(sStr))
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Gives Nothing for a Nothing node or an absent attribute.
    ''' </summary>
    Private Function GetAttribute(ByRef p As XmlNode, ByRef attnm As String) As XmlAttribute
        If p Is Nothing Then Return Nothing
        Return p.Attributes.GetNamedItem(attnm)
    End Function
    ''' <summary>
    ''' When no nvl is given, the fallback is 0.
    ''' </summary>
    Private Function GetNodeValueinteger(ByRef p As XmlNode, Optional ByRef nvl As Integer = Nothing) As Integer
        Dim sRet As String
        sRet = GetNodeValueString(p)
        If IsNumeric(sRet) Then
            Return CInt(sRet)
        End If
        Return nvl
    End Function
    Private Function GetNodeValueString(ByRef p As XmlNode, Optional ByRef nvl As String = "") As String
        If p Is Nothing Then Return nvl
        Return p.InnerText
    End Function
End Class
End Namespace
