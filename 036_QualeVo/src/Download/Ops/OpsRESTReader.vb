' Parses replies from the ops.epo.org REST service into an OpsLoadItem, plus an OpsException that
' reports the outcome. ReadDocumentInqueryResponse loads the inquiry XML and runs getBestMatch
' over every inquiry-result, keeping the one closest to the requested country and kind. From that
' result's full-document instance it takes the link, document id, page count, format and section
' start pages. The small helpers turn missing nodes or attributes into empty strings or defaults,
' so lookups on absent data fall back instead of failing. ReadDocumentRetrievalResponse stores
' downloaded page bytes on the item's page.
Imports System.Xml
Imports Microsoft.VisualBasic.Compatibility

Namespace Download.Ops
    Friend Class OpsRESTReader
        ''' <summary>
        ''' Returns exc with ERR_NONE only after a FullDocument instance from ops.epo.org yields a
        ''' SINGLE_PAGE_TIFF format or a link. Every other path ends with ERR_REQUESTFAILED
        ''' (unparseable XML) or ERR_REQUESTEDDOCNOTFOUND. Fields of opat are written as they are
        ''' found, so a call that ends in ERR_REQUESTEDDOCNOTFOUND can still leave eSystem or other
        ''' values set.
        ''' </summary>
        Public Function ReadDocumentInqueryResponse(ByRef sres As String, ByRef opat As OpsLoadItem) As OpsException
            Dim dc As String, idn As String, ikd As String

            Dim doc As New XmlDocument()
            Dim exc As New OpsException
            exc.pat = opat
            exc.num = OpsException.ERR_NONE

            Try
                doc.LoadXml(sres)
            Catch
                ' When the text is not valid XML, the raw response is handed back as param so the
                ' caller can see what the server sent.
                exc.num = OpsException.ERR_REQUESTFAILED
                exc.param = sres
                Return exc
            End Try

            ' Unprefixed names match here because OpsRESTClient.TryDownloadInquiry strips the ops:
            ' prefixes and renames xmlns attributes before the text is parsed.
            Dim oRoot As XmlNode = doc.SelectSingleNode("world-patent-data")

            Dim re As XmlNode
            Dim bm As XmlNode = Nothing

            For Each orespn As XmlNode In oRoot.SelectNodes("document-inquiry")
                For Each re In orespn.SelectNodes("inquiry-result")
                    ' bm is passed through every result, so it ends as the best over all
                    ' document-inquiry blocks; on a tie the earlier node stays.
                    bm = getBestMatch(re, bm, opat)
                Next
            Next

            'Nur die erste Instanz auswerten
            If bm IsNot Nothing Then
                Dim ref As XmlNode = bm.SelectSingleNode("publication-reference/document-id")

                dc = GetNodeValueString(ref.SelectSingleNode("country"))
                idn = GetNodeValueString(ref.SelectSingleNode("doc-number"))
                ikd = GetNodeValueString(ref.SelectSingleNode("kind"))

                For Each rt As XmlNode In bm.SelectNodes("document-instance")
                    Dim ia As XmlAttribute = GetAttribute(rt, "system")
                    If ia.Value = "ops.epo.org" Then
                        opat.eSystem = ia.Value

                        ia = GetAttribute(rt, "desc")
                        If ia.Value = "FullDocument" Then
                            ' A missing link attribute gives an empty string, which the check
                            ' below treats as no link.
                            opat.eLink = GetNodeValueString(GetAttribute(rt, "link"))

                            ia = GetAttribute(rt, "id")
                            If ia IsNot Nothing Then
                                opat.eDocId = ia.Value
                            End If

                            ia = GetAttribute(rt, "number-of-pages")
                            opat.pgCnt = CInt(ia.Value)

                            Dim ipo As XmlNode = rt.SelectSingleNode("document-format-options")
                            Dim fmtOK As Boolean = False
                            For Each rn As XmlNode In ipo.SelectNodes("document-format")
                                ' When several entries are present, the last SINGLE_PAGE_TIFF
                                ' entry sets eFormat; other formats leave fmtOK unchanged.
                                If GetNodeValueString(rn) = "SINGLE_PAGE_TIFF" Then
                                    fmtOK = True
                                    opat.eFormat = GetNodeValueString(rn)
                                End If
                            Next

                            If fmtOK Or opat.eLink.Length > 0 Then

                                For Each rn As XmlNode In rt.SelectNodes("document-section")
                                    ia = GetAttribute(rn, "start-page")
                                    ' A missing or non-numeric start-page gives -1, and that -1 is
                                    ' stored as the position of the section.
                                    Dim spos As Integer = GetNodeValueinteger(ia, -1)
                                    ia = GetAttribute(rn, "name")
                                    Select Case GetNodeValueString(ia)
                                        Case "ABSTRACT"
                                            opat.abstPos = spos

                                        Case "BIBLIOGRAPHY"
                                            opat.bibPos = spos

                                        Case "CLAIMS"
                                            opat.clmPos = spos

                                        Case "DESCRIPTION"
                                            opat.dscPos = spos

                                        Case "DRAWINGS"
                                            opat.figPos = spos

                                        Case "SEARCH_REPORT"
                                            opat.repPos = spos

                                        Case Else
                                            opat.repPos = opat.repPos
                                    End Select
                                Next

                                ' Only the first document-instance that passes these checks is
                                ' used; later instances are not examined.
                                Return exc

                            End If
                        End If
                    End If
                Next
            End If

            ' param names the requested document from sCc, sDocNo and sKd, not the matched one.
            exc.num = OpsException.ERR_REQUESTEDDOCNOTFOUND
            exc.param = opat.sCc & " " & opat.sDocNo & " " & opat.sKd
            exc.pat = opat
            Return exc

        End Function

        ''' <summary>
        ''' Chooses between a candidate inquiry-result and the best so far, using country and kind
        ''' only. A different country wins only if it equals oPat.dCc. For the same country, each
        ''' kind is scored by the longest prefix it shares with oPat.dKd, and the candidate must
        ''' score strictly higher to replace the last match. Example: dKd "A1", candidate "A2"
        ''' scores 1, previous "B1" scores 0, so the candidate wins.
        ''' </summary>
        Private Function getBestMatch(ByVal xOne As XmlNode, ByVal xLastMatch As XmlNode, ByVal oPat As LoadItem) As XmlNode
            If xOne Is Nothing Then
                Return xLastMatch
            End If

            Dim m1re As XmlNode = xOne.SelectSingleNode("publication-reference/document-id")
            Dim m1cc As String = GetNodeValueString(m1re.SelectSingleNode("country"))
            Dim m1dn As String = GetNodeValueString(m1re.SelectSingleNode("doc-number"))
            Dim m1kd As String = GetNodeValueString(m1re.SelectSingleNode("kind"))

            If xLastMatch Is Nothing Then
                Return xOne
            End If

            Dim mlre As XmlNode = xLastMatch.SelectSingleNode("publication-reference/document-id")
            Dim mlcc As String = GetNodeValueString(mlre.SelectSingleNode("country"))
            Dim mldn As String = GetNodeValueString(mlre.SelectSingleNode("doc-number"))
            Dim mlkd As String = GetNodeValueString(mlre.SelectSingleNode("kind"))

            ' If the countries differ and the candidate's is not dCc, the earlier node is kept.
            If m1cc <> mlcc Then
                If m1cc = oPat.dCc Then
                    Return xOne
                Else
                    Return xLastMatch
                End If
            End If

            'M1 KD
            Dim is1kd As Integer = Math.Min(m1kd.Length, oPat.dKd.Length)
            ' Counting down from the shorter length, the loop stops at the first prefix length
            ' that matches. When none match, it finishes with the counter at 0, the lowest score.
            For is1kd = is1kd To 1 Step -1
                If Left(m1kd, is1kd) = Left(oPat.dKd, is1kd) Then
                    Exit For
                End If
            Next

            'ML KD
            Dim islkd As Integer = Math.Min(mlkd.Length, oPat.dKd.Length)
            For islkd = islkd To 1 Step -1
                If Left(mlkd, islkd) = Left(oPat.dKd, islkd) Then
                    Exit For
                End If
            Next


            If is1kd > islkd Then
                Return xOne
            End If

            Return xLastMatch

        End Function

        ''' <summary>
        ''' Stores bAtt as the data of page lrpgno of opat. The returned exc carries that
        ''' page number.
        ''' </summary>
        Public Function ReadDocumentRetrievalResponse(ByRef sres As String, ByRef bAtt As Byte(), ByRef opat As OpsLoadItem, ByRef lrpgno As Integer)
            Dim pgno As Integer = lrpgno

            Dim oPItem As LoadItemPage

            Dim doc As New XmlDocument()

            'Result
            Dim exc As New OpsException
            exc.pat = opat
            exc.pgno = lrpgno

            oPItem = opat.pg(pgno)

            ' Stores a copy, so later changes to the caller's array do not alter the page; a
            ' Nothing array sets Data to Nothing.
            oPItem.Data = If(bAtt Is Nothing, Nothing, CType(bAtt.Clone(), Byte()))

            Return exc
        End Function

        ''' <summary>
        ''' Normalises a numeric string through CInt, so "0042" returns "42" and "12.6" rounds to
        ''' "13"; non-numeric input gives an empty string.
        ''' </summary>
        Private Function ParseNumStr(ByRef sStr As String) As String
            If IsNumeric(sStr) Then
                Return CInt(sStr)
            Else
                Return ""
            End If
        End Function

        Private Function GetAttribute(ByRef p As XmlNode, ByRef attnm As String) As XmlAttribute
            If p Is Nothing Then
                Return Nothing
            Else
                ' GetNamedItem returns Nothing when the attribute is absent.
                Return p.Attributes.GetNamedItem(attnm)
            End If

        End Function

        ''' <summary>
        ''' XmlAttribute is an XmlNode, so attributes can be passed too. Numeric text is converted
        ''' implicitly on return; otherwise nvl is returned.
        ''' </summary>
        Private Function GetNodeValueinteger(ByRef p As XmlNode, Optional ByRef nvl As Integer = 0) As Integer
            Dim sr As String = GetNodeValueString(p)
            If IsNumeric(sr) Then
                Return sr
            Else
                Return nvl
            End If
        End Function

        ''' <summary>
        ''' InnerText of an attribute is its value. nvl only covers a Nothing node, not empty text.
        ''' </summary>
        Private Function GetNodeValueString(ByRef p As XmlNode, Optional ByRef nvl As String = "") As String
            If p Is Nothing Then
                Return nvl
            Else
                Return p.InnerText
            End If
        End Function


    End Class
End Namespace
