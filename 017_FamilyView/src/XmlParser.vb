' Builds a list of Family objects from an XML string whose root RN holds frel, docrel, bib and
' title sections. The frel rows create families and their members, the docrel rows attach
' documents to members, the bib rows set each document's filing and publication dates, and the
' title rows append titles. The sections are read in this fixed order because docrel finds members
' through fam.MemIds and the later passes find documents through mem.DocIds, which only the
' earlier passes fill. All four passes update the same MyFamiliesLst, which is returned.
Imports System.Xml
Public Class XMLParser

    Public Function ReadXML(ByVal xml As String) As List(Of Family)
        '#### XML parsen, relations einlesen und in FamileObjektliste wandeln
        Dim docCC As String
        Dim docNo As String
        Dim docKd As String
        Dim fileDate As Date
        Dim publishDate As Date
        Dim titleLang As String
        Dim famId As Integer
        Dim memId As Integer
        Dim docId As Integer
        Dim titleText As String

        Dim xmlDoc As New XmlDocument
        Dim ChildNodes As XmlElement
        Dim Child As XmlNode
        Dim MyFamiliesLst As New List(Of Family)
        Dim knownFamIds As New List(Of Long)

        ' With no resolver, LoadXml does not fetch external resources that the document refers to.
        xmlDoc.XmlResolver = Nothing
        xmlDoc.LoadXml(xml)

        'Families
        ChildNodes = xmlDoc.SelectSingleNode("RN/frel")
        For Each Child In ChildNodes
            ' The attribute text is converted implicitly to Integer; text that is not numeric
            ' throws here, and nothing in this method catches it.
            famId = Child.Attributes("frfid").InnerText
            memId = Child.Attributes("frmid").InnerText
            ' knownFamIds records family ids already created, so a repeated frfid adds a member to
            ' the existing family instead of creating a second family.
            If knownFamIds.Contains(famId) Then
                'update Members
                For Each fam As Family In MyFamiliesLst
                    If fam.FamId = famId Then
                        ' A repeated frfid/frmid pair adds a second Member with the same id to the
                        ' family.
                        fam.Members.Add(New Member(memId))
                        fam.MemIds.Add(memId)
                    End If
                Next
            Else
                'make new Family
                Dim tempFam As New Family(famId)
                tempFam.Members.Add(New Member(memId))
                tempFam.MemIds.Add(memId)

                knownFamIds.Add(famId)
                MyFamiliesLst.Add(tempFam)
            End If
        Next
        '##############################################################



        'relationships
        ChildNodes = xmlDoc.SelectSingleNode("RN/docrel")
        For Each Child In ChildNodes
            memId = Child.Attributes("drmid").InnerText
            docId = Child.Attributes("drdid").InnerText
            docCC = Child.Attributes("drcc").InnerText
            docNo = Child.Attributes("drdn").InnerText
            docKd = Child.Attributes("drkd").InnerText

            ' A member id that appears in several families gets the document in each of them; a
            ' drmid that matches no member is dropped silently.
            For Each fam As Family In MyFamiliesLst
                'suche passende Familie mit Member id
                If fam.MemIds.Contains(memId) Then
                    'passender Member
                    For Each mem As Member In fam.Members
                        If mem.MemId = memId Then
                            mem.Documents.Add(New Document(docId, docCC, docNo, docKd))
                            mem.DocIds.Add(docId)
                        End If
                    Next
                End If
            Next
        Next

        ChildNodes = xmlDoc.SelectSingleNode("RN/bib")
        For Each Child In ChildNodes
            '##### 'filing date und publish date
            Try

                'filed date
                docCC = Child.Attributes("bf").InnerText.Substring(0, 4)
                docNo = Child.Attributes("bf").InnerText.Substring(4, 2)
                docKd = Child.Attributes("bf").InnerText.Substring(6, 2)
                fileDate = Date.ParseExact(docKd & "." & docNo & "." & docCC, "dd.MM.yyyy", System.Globalization.CultureInfo.InvariantCulture)

                'published date
                docCC = Child.Attributes("bpd").InnerText.Substring(0, 4)
                docNo = Child.Attributes("bpd").InnerText.Substring(4, 2)
                docKd = Child.Attributes("bpd").InnerText.Substring(6, 2)
                publishDate = Date.ParseExact(docKd & "." & docNo & "." & docCC, "dd.MM.yyyy", System.Globalization.CultureInfo.InvariantCulture)

                ' The dates are parsed before docId is read, so a row with a bad date never
                ' reaches the matching loop.
                docId = Child.Attributes("bdid").InnerText


                For Each fam As Family In MyFamiliesLst
                    For Each mem As Member In fam.Members
                        If mem.DocIds.Contains(docId) Then
                            For Each doc As Document In mem.Documents
                                If doc.DocId = docId Then
                                    doc.Filed = fileDate
                                    doc.Published = publishDate
                                End If
                            Next
                        End If
                    Next
                Next

            Catch ex As Exception
                ' A failing bib row (missing attribute, short value, invalid date) is reported and
                ' skipped, and the remaining rows are still processed.
                IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
            End Try

        Next

        ChildNodes = xmlDoc.SelectSingleNode("RN/title")
        For Each Child In ChildNodes
            ' The title text is passed through EntityConverter before it is stored.
            titleText = IxsaLix.Data.XML.EntityConverter.Convert(Child.Attributes("tt").InnerText, True)
            titleLang = Child.Attributes("tlg").InnerText
            docId = Child.Attributes("tdid").InnerText

            For Each fam As Family In MyFamiliesLst
                'suche passende Familie mit Member id
                For Each mem As Member In fam.Members
                    If mem.DocIds.Contains(docId) Then
                        For Each doc As Document In mem.Documents
                            If doc.DocId = docId Then
                                ' Title rows are appended in XML order, and the title comparers
                                ' read Title(0), so a document's first title row decides where it
                                ' sorts.
                                doc.Title.Add(titleText)
                                ' ShortTitle is appended at the same time as Title, so both lists
                                ' keep matching indices; an 80-character title keeps its first 50
                                ' characters.
                                If titleText.Length > 50 Then
                                    doc.ShortTitle.Add(titleText.Substring(0, 50))
                                Else
                                    doc.ShortTitle.Add(titleText)
                                End If
                            End If
                        Next
                    End If
                Next
            Next
        Next

        ' Families appear in the order in which their frfid first occurs in frel.
        Return MyFamiliesLst

    End Function

End Class
