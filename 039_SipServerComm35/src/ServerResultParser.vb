' Turns a server's XML search reply into a dictionary of SipPatentMember objects keyed by member
' id. The 'Result' table supplies one member per row, with its identifiers, text fields, status
' new and a rank. The 'occurence' table then attaches clipping text to members already found.
' Invalid XML gives an empty dictionary.
Imports IxsaLix.Data
Imports IxsaLix.Data.XML

''' +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
''' <summary>Parser für Server-Antwort</summary>
''' ---------------------------------------------------------------------------------------------------------------------------------------
''' <remarks>Es wird versucht, die Antwort eines Datenbank-Statements vom Typ Select in xml zu parsen und mittels eines
''' Core-Patent-Objektes abzubilden. Clipping und Titel werden auch konvertiert. 
''' </remarks>
''' +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
Public Class ServerResultParser

    ''' ===========================================================================
    ''' <summary>Erzeugt das Patentset (liste) als Ergebnis des Servers</summary>
    ''' ---------------------------------------------------------------------------
    '''<param name="inXML">der Xml-String der serverseitigen Ausgabe</param>
    ''' <returns>das Patentset</returns>
    ''' ===========================================================================
    Public Shared Function Parse(ByVal inXML As String) As Dictionary(Of Long, SipPatentMember)
        Dim myResLst As New Dictionary(Of Long, SipPatentMember)
        Dim myXmlMan As New Manager(inXML)
        Dim myMember As SipPatentMember
        ' Rank counts every Result row starting at 1, including rows later skipped as duplicates.
        Dim myRank As Long = 0
        Dim myClip As String = ""
        If myXmlMan.IsValid Then
            If myXmlMan.SetTable("Result") Then
                While Not myXmlMan.EOF
                    myRank += 1
                    myMember = New SipPatentMember()
                    myMember.FamId = myXmlMan.ValNum("famId")
                    myMember.MemId = myXmlMan.ValNum("memId")
                    myMember.CC = myXmlMan.Value("CC")
                    myMember.DocNo = myXmlMan.Value("DocNo")
                    myMember.KD = myXmlMan.Value("KD")
                    myMember.Title = IxsaLix.Data.XML.EntityConverter.Convert(myXmlMan.Value("muTitle"), True)
                    myMember.StrFiled = myXmlMan.Value("muFiled")
                    myMember.Applicant = myXmlMan.Value("muAss")
                    myMember.Inventor = myXmlMan.Value("muInv")
                    myMember.StrServerVersion = myXmlMan.Value("muVSN")
                    myMember.Status = SipPatentMember.MemberStatus.[new]
                    myMember.Rank = myRank
                    ' A repeated memId keeps its first row, but its rank number is still used up.
                    ' For example, rows with memIds 5, 5, 7 give member 5 rank 1 and member 7 rank
                    ' 3.
                    If Not myResLst.ContainsKey(myMember.MemId) Then
                        myResLst.Add(myMember.MemId, myMember)
                    End If
                    myXmlMan.MoveNext()
                End While
            End If

            ' Read even when Result was missing. Occurrence rows for unknown member ids are
            ' ignored, and a later row for the same id overwrites the earlier clipping.
            If myXmlMan.SetTable("occurence") Then
                While Not myXmlMan.EOF
                    Dim myMemId As Long = myXmlMan.ValNum("memid")
                    If myResLst.ContainsKey(myMemId) Then
                        ' Entities are converted before tags are stripped, so tags that were
                        ' entity-encoded in the reply are removed as well.
                        myClip = IxsaLix.Data.XML.EntityConverter.Convert(myXmlMan.Value("txt"), True)
                        myClip = IxsaLix.Data.XML.EntityConverter.RemoveXMLTags(myClip)
                        myResLst(myMemId).Clipping = myClip
                    End If
                    myXmlMan.MoveNext()
                End While
            End If
        End If
        Return myResLst
    End Function

End Class
