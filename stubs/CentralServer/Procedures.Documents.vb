' Stands in for the central message server (the maker's, absent): the document download (128), the families (53), the member data (120).
' Each answer is made from the documents file: its rows of the tables asked for, for the documents
' or members that the request lists.
Imports IxsaLix.Data.XML

Partial Public Class Procedures

    Private Const SBODownloadBibData As Long = 53
    Private Const SBODownloadMemberData As Long = 120
    Private Const SBODownloadDocData As Long = 128

    ''' <summary>
    ''' The answer to a request of this group, or Nothing for a request of another.
    ''' </summary>
    Private Function AnswerDocuments(ByVal procNo As Long, ByVal xml As String) As String
        If procNo <> SBODownloadDocData AndAlso procNo <> SBODownloadMemberData AndAlso procNo <> SBODownloadBibData Then Return Nothing
        Dim req As New Manager(xml)
        Dim doc As New Manager(Documents.Source)
        Dim res As New Xml.XmlDocument()
        res.AppendChild(res.ImportNode(doc.RootNode, False))
        Select Case procNo
            Case SBODownloadDocData
                ' A list table per part (docId, memId); the family's members for the documents of memLst.
                For Each t As String() In {({"titleLst", "Title"}), ({"abstLst", "Abstract"}), ({"clmLst", "Claims"}), ({"dscLst", "Description"}), ({"assLst", "Applicant"}), ({"invLst", "Inventor"}), ({"ipcLst", "IPC"}), ({"ipcLst", "CPC"}), ({"bibLst", "Biblio"}), ({"ftLgLst", "FullTextLG"})}
                    CopyDocRows(doc, res, t(1), "docId", ListIds(req, t(0), "docId"))
                Next
                Dim sgt As HashSet(Of Long) = ListIds(req, "sgtRefLst", "docId")
                sgt.UnionWith(ListIds(req, "sgtAsgLst", "docId"))
                CopyDocRows(doc, res, "Segment", "docId", sgt)
                CopyDocRows(doc, res, "Family", "famId", MemberFamIds(doc, "docId", ListIds(req, "memLst", "docId")))
                ' Comments are the user server's: an empty list has them loaded from there.
                If ListIds(req, "cmtLst", "docId").Count > 0 Then res.DocumentElement.AppendChild(res.CreateElement("Comment"))
            Case SBODownloadMemberData
                ' The list tables name members (memId); each row of the answer names its member.
                CopyDocRows(doc, res, "Biblio", "memId", ListIds(req, "bibLst", "memId"))
                CopyDocRows(doc, res, "Family", "famId", MemberFamIds(doc, "memId", ListIds(req, "memLst", "memId")))
                ' A segment row for each member of sgtRefLst whose document the segment table lists.
                Dim sgtMem As HashSet(Of Long) = ListIds(req, "sgtRefLst", "memId")
                Dim mem As New Dictionary(Of Long, String())
                If sgtMem.Count > 0 AndAlso doc.SetTable("Family") Then
                    While Not doc.EOF
                        If sgtMem.Contains(doc.ValNum("memId")) Then mem(doc.ValNum("docId")) = {doc.ValStr("memId"), doc.ValStr("famId")}
                        doc.MoveNext()
                    End While
                    Dim sgtTab As Xml.XmlElement = res.DocumentElement.AppendChild(res.CreateElement("Segment"))
                    If doc.SetTable("Segment") Then
                        While Not doc.EOF
                            If mem.ContainsKey(doc.ValNum("docId")) Then AddAttrRow(sgtTab, "memId", mem(doc.ValNum("docId"))(0), "sgtId", doc.ValStr("sgtId"), "famId", mem(doc.ValNum("docId"))(1))
                            doc.MoveNext()
                        End While
                    End If
                End If
            Case SBODownloadBibData
                Return FamilyBibData(doc, MemberFamIds(doc, "memId", ListIds(req, "memlist", "mId")))
        End Select
        Return res.OuterXml
    End Function

    ''' <summary>
    ''' The families famIds as 017 reads them: RN with frel (family, member), docrel (member,
    ''' document and its number), bib (filing and publication date, yyyyMMdd) and title.
    ''' </summary>
    Private Shared Function FamilyBibData(ByVal doc As Manager, ByVal famIds As HashSet(Of Long)) As String
        Dim res As New Xml.XmlDocument()
        Dim rn As Xml.XmlElement = res.AppendChild(res.CreateElement("RN"))
        Dim tabs() As Xml.XmlElement = Array.ConvertAll({"frel", "docrel", "bib", "title"}, Function(n) CType(rn.AppendChild(res.CreateElement(n)), Xml.XmlElement))
        Dim docIds As New HashSet(Of Long)
        If doc.SetTable("Family") Then
            While Not doc.EOF
                If famIds.Contains(doc.ValNum("famId")) Then
                    docIds.Add(doc.ValNum("docId"))
                    AddAttrRow(tabs(0), "frfid", doc.ValStr("famId"), "frmid", doc.ValStr("memId"))
                    AddAttrRow(tabs(1), "drmid", doc.ValStr("memId"), "drdid", doc.ValStr("docId"), "drcc", doc.ValStr("cc"), "drdn", doc.ValStr("docNo"), "drkd", doc.ValStr("kd"))
                End If
                doc.MoveNext()
            End While
        End If
        If doc.SetTable("Biblio") Then
            While Not doc.EOF
                If docIds.Contains(doc.ValNum("docId")) Then AddAttrRow(tabs(2), "bdid", doc.ValStr("docId"), "bf", doc.ValDate("filed").ToString("yyyyMMdd"), "bpd", doc.ValDate("pubDat").ToString("yyyyMMdd"))
                doc.MoveNext()
            End While
        End If
        ' The title's language: the document's row of FullTextLG for the title (t = 1).
        Dim lg As New Dictionary(Of Long, String)
        If doc.SetTable("FullTextLG") Then
            While Not doc.EOF
                If doc.ValNum("t") = 1 Then lg(doc.ValNum("docId")) = doc.ValStr("lg")
                doc.MoveNext()
            End While
        End If
        If doc.SetTable("Title") Then
            While Not doc.EOF
                If docIds.Contains(doc.ValNum("docId")) Then AddAttrRow(tabs(3), "tdid", doc.ValStr("docId"), "tt", doc.ValStr("title"), "tlg", If(lg.ContainsKey(doc.ValNum("docId")), lg(doc.ValNum("docId")), ""))
                doc.MoveNext()
            End While
        End If
        Return res.OuterXml
    End Function

    Private Shared Sub AddAttrRow(ByVal tab As Xml.XmlElement, ByVal ParamArray nameValues() As String)
        Dim r As Xml.XmlElement = tab.AppendChild(tab.OwnerDocument.CreateElement("row"))
        For i As Integer = 0 To nameValues.Length - 2 Step 2
            r.SetAttribute(nameValues(i), nameValues(i + 1))
        Next
    End Sub

    ''' <summary>
    ''' The values of the field key in the rows of the request's table tab.
    ''' </summary>
    Private Shared Function ListIds(ByVal req As Manager, ByVal tab As String, ByVal key As String) As HashSet(Of Long)
        Dim lst As New HashSet(Of Long)
        If req.IsValid AndAlso req.SetTable(tab) Then
            While Not req.EOF
                lst.Add(req.ValNum(key))
                req.MoveNext()
            End While
        End If
        Return lst
    End Function

    ''' <summary>
    ''' The members of the result set svrTabId (the documents file's ResultSet).
    ''' </summary>
    Private Shared Function ResultSetMembers(ByVal doc As Manager, ByVal svrTabId As Long) As HashSet(Of Long)
        Dim lst As New HashSet(Of Long)
        If doc.IsValid AndAlso doc.SetTable("ResultSet") Then
            While Not doc.EOF
                If doc.ValNum("svrTabId") = svrTabId Then lst.Add(doc.ValNum("memId"))
                doc.MoveNext()
            End While
        End If
        Return lst
    End Function

    ''' <summary>
    ''' The families of the documents file's members whose field key is in ids.
    ''' </summary>
    Private Shared Function MemberFamIds(ByVal doc As Manager, ByVal key As String, ByVal ids As HashSet(Of Long)) As HashSet(Of Long)
        Dim lst As New HashSet(Of Long)
        If doc.SetTable("Family") Then
            While Not doc.EOF
                If ids.Contains(doc.ValNum(key)) Then lst.Add(doc.ValNum("famId"))
                doc.MoveNext()
            End While
        End If
        Return lst
    End Function

    ''' <summary>
    ''' The documents file's table tab, with its rows whose field key is in ids, into res; nothing
    ''' when no id is asked for.
    ''' </summary>
    Private Shared Sub CopyDocRows(ByVal doc As Manager, ByVal res As Xml.XmlDocument, ByVal tab As String, ByVal key As String, ByVal ids As HashSet(Of Long))
        If ids.Count = 0 OrElse Not doc.SetTable(tab) Then Return
        Dim t As Xml.XmlNode = res.DocumentElement.AppendChild(res.ImportNode(doc.ActTab, False))
        While Not doc.EOF
            If ids.Contains(doc.ValNum(key)) Then t.AppendChild(res.ImportNode(doc.ActRow, True))
            doc.MoveNext()
        End While
    End Sub

End Class
