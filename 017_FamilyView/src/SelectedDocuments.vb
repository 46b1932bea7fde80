' Drives document selection across the families of the FamilyViewCtrl passed to the constructor,
' always walking the nesting of Families, Members and Documents. Some methods only collect DocIds
' into caller lists, picking per family the document with the earliest or latest publication or
' filing date, optionally per CC. Others write IsSelected, IsVisible, ShowAllMembers and
' RepraesentDocId back onto the control's live objects. The date-based collectors change no flags,
' so their ids take effect only once passed to SortByDocIds, SelectByDocids or SetRepresentative.
' GetSelectedDocIds reads the flags back.
Option Explicit On

Public Class SelectedDocuments
    Private m_fmlycntrl As FamilyViewCtrl
    Public Sub New(cntrl As FamilyViewCtrl)
        m_fmlycntrl = cntrl
    End Sub

    'Selektion aller Dokumente 
    Public Sub SelectAll(ByRef mainDocIds As List(Of Long))
        ' The list is emptied first, so it ends with exactly one entry per document visited, in
        ' family, member and document order, and each of those documents is flagged selected.
        mainDocIds.Clear()
        For Each fmly As Family In m_fmlycntrl.Families
            For Each mmbr As Member In fmly.Members
                For Each doc In mmbr.Documents
                    mainDocIds.Add(doc.DocId)
                    doc.IsSelected = True
                Next
            Next
        Next
    End Sub
    ''' <summary>
    ''' Appends one winner per family to dateDocIds by publication date, without clearing the list.
    ''' Date.Compare(held, candidate) is 1 when the held date is later, so rep = 1 keeps the
    ''' earliest date and rep = -1 keeps the latest.
    ''' </summary>
    Public Sub AllSelectPublished(ByVal rep As Integer, ByRef dateDocIds As List(Of Long))
        For Each fmly As Family In m_fmlycntrl.Families
            ' Seeding from the first document of the first member requires each family to have at
            ' least one member whose first entry has a document, or the indexing throws. Because
            ' that first document ties with the seed, docid is always set.
            Dim lastpublish As Date = fmly.Members(0).Documents(0).Published
            Dim docid As Long
            For Each mmbr As Member In fmly.Members
                For Each doc In mmbr.Documents
                    ' Equal dates also replace. For example, with rep = 1 and publication days 5,
                    ' 2, 2 in order: the seed 5 ties and is kept, the first 2 is earlier and
                    ' replaces it, and the second 2 ties and replaces again, so the last day-2
                    ' document wins.
                    If Date.Compare(lastpublish, doc.Published) = rep Or Date.Compare(lastpublish, doc.Published) = 0 Then
                        lastpublish = doc.Published
                        docid = doc.DocId
                    End If
                Next
            Next

            ' The second pass finds the winner again and appends its id once for every document
            ' that carries that id.
            For Each newmmbr As Member In fmly.Members
                For Each newdoc As Document In newmmbr.Documents
                    If newdoc.DocId = docid Then
                        dateDocIds.Add(newdoc.DocId)
                    End If
                Next
            Next

        Next

    End Sub


    ''' <summary>
    ''' Clears mainDocIds. Then, for each family and each CC in ccs, it appends the id of that CC's
    ''' document with the earliest (rep = 1) or latest publication date. Results are grouped by
    ''' family, then in ccs order, and an empty ccs leaves the list empty.
    ''' </summary>
    Public Sub SelectPublished(ByVal rep As Integer, ccs As List(Of String), ByRef mainDocIds As List(Of Long))
        mainDocIds.Clear()
        If ccs.Count = 0 Then Exit Sub


        For Each fmly As Family In m_fmlycntrl.Families
            For Each cc As String In ccs
                ' docid restarts at 0 for each CC. If the family has no document of this CC it
                ' stays 0, and the lookup below then matches only a document whose id is 0.
                Dim docid As Long = 0
                Dim lastpublish As Date
                ' The seed lies at the opposite extreme from the wanted direction, so the first
                ' matching document replaces it. Any rep other than 1 seeds with MinValue.
                If rep = 1 Then
                    lastpublish = Date.MaxValue
                Else
                    lastpublish = Date.MinValue
                End If

                For Each mmbr As Member In fmly.Members
                    For Each doc In mmbr.Documents

                        If doc.CC = cc Then
                            If Date.Compare(lastpublish, doc.Published) = rep Or Date.Compare(lastpublish, doc.Published) = 0 Then
                                lastpublish = doc.Published
                                docid = doc.DocId
                            End If
                        End If

                    Next
                Next

                For Each newmmbr As Member In fmly.Members
                    For Each newdoc As Document In newmmbr.Documents

                        If newdoc.DocId = docid Then

                            mainDocIds.Add(newdoc.DocId)

                        End If
                    Next
                Next

            Next
        Next

    End Sub

    ''' <summary>
    ''' Makes the same per-family choice as AllSelectPublished, with the same seeding precondition
    ''' and tie rule, but on the filing date.
    ''' </summary>
    Public Sub AllSelectFiled(ByVal rep As Integer, ByRef dateDocIds As List(Of Long))
        For Each fmly As Family In m_fmlycntrl.Families
            Dim lastfiled As Date = fmly.Members(0).Documents(0).Filed
            Dim docid As Long
            For Each mmbr As Member In fmly.Members
                For Each doc In mmbr.Documents
                    If Date.Compare(lastfiled, doc.Filed) = rep Or Date.Compare(lastfiled, doc.Filed) = 0 Then
                        lastfiled = doc.Filed
                        docid = doc.DocId
                    End If
                Next
            Next

            For Each newmmbr As Member In fmly.Members
                For Each newdoc As Document In newmmbr.Documents
                    If newdoc.DocId = docid Then
                        dateDocIds.Add(newdoc.DocId)
                    End If
                Next
            Next
        Next


    End Sub
    ''' <summary>
    ''' Clears mainDocIds. Then, per family and CC, it appends the document with the earliest (rep =
    ''' 1) or latest filing date, breaking equal filing dates by publication date in the same
    ''' direction.
    ''' </summary>
    Public Sub SelectFiled(ByVal rep As Integer, ccs As List(Of String), ByRef mainDocIds As List(Of Long))
        mainDocIds.Clear()
        If ccs.Count = 0 Then Exit Sub


        For Each fmly As Family In m_fmlycntrl.Families
            For Each cc As String In ccs
                Dim docid As Long = 0
                Dim lastfiled As Date
                ' Holds the publication date of the current winner for the tie check below. It
                ' starts at MinValue before any document is held.
                Dim heldpublish As Date = Date.MinValue

                If rep = 1 Then
                    lastfiled = Date.MaxValue
                Else
                    lastfiled = Date.MinValue
                End If


                For Each mmbr As Member In fmly.Members
                    For Each doc In mmbr.Documents
                        If cc = doc.CC Then
                            ' On equal filing dates the publication date of the document held now
                            ' decides.
                            If Date.Compare(lastfiled, doc.Filed) = 0 Then

                                ' Example with rep = 1: A (filed day 10, published day 50) is
                                ' taken first. B (filed day 10, published day 30) ties on filing
                                ' but is published earlier, so it replaces A. C (filed day 20) is
                                ' later and is skipped. An equal publication date does not
                                ' replace, so the first such document stays.
                                If Date.Compare(heldpublish, doc.Published) = rep Then
                                    lastfiled = doc.Filed
                                    docid = doc.DocId
                                    heldpublish = doc.Published

                                End If


                            End If


                            ' This check runs after the tie check. Once a tie has replaced the
                            ' winner, lastfiled equals doc.Filed, so this compare yields 0 and
                            ' cannot take the same document twice.
                            If Date.Compare(lastfiled, doc.Filed) = rep Then
                                lastfiled = doc.Filed
                                docid = doc.DocId
                                heldpublish = doc.Published
                            End If
                        End If
                    Next

                Next

                For Each newmmbr As Member In fmly.Members
                    For Each newdoc As Document In newmmbr.Documents
                        If newdoc.DocId = docid Then
                            mainDocIds.Add(newdoc.DocId)

                        End If
                    Next
                Next

            Next
        Next


    End Sub
    ''' <summary>
    ''' Has no return type, so it returns Object. When no filing date matches, it returns Nothing.
    ''' </summary>
    Private Function FiletoPublished(ByVal lastFiled As Date, f As Family)
        ' Returns the publication date of the first document, in member order, whose filing date
        ' equals lastFiled exactly, including the time of day.
        For Each m In f.Members
            For Each d In m.Documents
                If lastFiled = d.Filed Then
                    Return d.Published
                End If
            Next
        Next
        Return Nothing
    End Function


    ''' <summary>
    ''' Clears every IsSelected flag, sets family representatives from representative, then selects
    ''' the documents in docId_lst. It reorders nothing.
    ''' </summary>
    Public Sub SortByDocIds(docId_lst As List(Of Long), representative As List(Of Long))

        For Each fmly As Family In m_fmlycntrl.Families
            fmly.IsSelected = False
            For Each mmbr As Member In fmly.Members
                For Each doc In mmbr.Documents
                    doc.IsSelected = False
                Next
            Next
        Next

        ' If several representative ids belong to one family, the last in the list wins. Families
        ' with no listed id keep their previous RepraesentDocId.
        For Each Rdoc In representative
            For Each fmly As Family In m_fmlycntrl.Families
                For Each mmbr As Member In fmly.Members
                    For Each Rnewdoc As Document In mmbr.Documents

                        If Rdoc = Rnewdoc.DocId Then
                            fmly.RepraesentDocId = Rnewdoc.DocId
                        End If
                    Next
                Next
            Next
        Next


        For Each docid In docId_lst
            For Each fmly As Family In m_fmlycntrl.Families
                For Each mmbr As Member In fmly.Members
                    For Each newdoc As Document In mmbr.Documents

                        If docid = newdoc.DocId Then
                            newdoc.IsSelected = True
                        End If
                    Next
                Next
            Next
        Next

    End Sub
    ''' <summary>
    ''' Selects each id in Glob.DocIdsLst and makes it its family's representative, without clearing
    ''' earlier selections. A later id of the same family overrides an earlier one.
    ''' </summary>
    Public Sub SetRepraes()
        For Each Repr As Integer In Glob.DocIdsLst
            For Each fmly As Family In m_fmlycntrl.Families
                For Each mmbr As Member In fmly.Members
                    For Each newdoc As Document In mmbr.Documents

                        If Repr = newdoc.DocId Then
                            fmly.RepraesentDocId = newdoc.DocId
                            newdoc.IsSelected = True
                        End If
                    Next
                Next
            Next
        Next

    End Sub
    ''' <summary>
    ''' Returns the distinct CC values in first-seen order. There is no As clause, so callers
    ''' receive the List(Of String) typed as Object.
    ''' </summary>
    Public Function GetAllCCs()
        Dim ccs As New List(Of String)
        Dim newcc As Boolean = True

        For Each fmly As Family In m_fmlycntrl.Families
            For Each mmbr As Member In fmly.Members
                For Each newdoc As Document In mmbr.Documents
                    For Each stri As String In ccs
                        If stri = newdoc.CC Then
                            newcc = False
                        End If
                    Next
                    If newcc = True Then
                        ccs.Add(newdoc.CC)
                    End If
                    ' The flag is reset for each document so that one match does not block later,
                    ' different CCs.
                    newcc = True
                Next
            Next
        Next
        Return ccs
    End Function
    Private Sub SelectPriority(ByVal f As Family, docid As Long, ByVal slctPriority As Boolean)

        ' For a Long, Nothing equals 0, so a docid of 0 selects nothing.
        If Not docid = Nothing Then
            For Each mmbr As Member In f.Members
                For Each doc In mmbr.Documents
                    If docid = doc.DocId Then
                        doc.IsSelected = True
                        f.RepraesentDocId = doc.DocId
                    End If
                Next
            Next
        End If
    End Sub

    ''' <summary>
    ''' Makes every document visible, including those with other CCs. It appends the ids whose CC
    ''' equals cc to ccDocIds without clearing the list.
    ''' </summary>
    Public Sub AllSelectedCCs(ByVal cc As String, ByRef ccDocIds As List(Of Long))
        For Each fmly As Family In m_fmlycntrl.Families
            For Each mmbr As Member In fmly.Members
                For Each doc In mmbr.Documents
                    doc.IsVisible = True
                    If cc = doc.CC Then
                        ccDocIds.Add(doc.DocId)
                    End If
                Next
            Next
        Next

    End Sub

    ''' <summary>
    ''' Keeps only the dateDocids whose document has the given CC, appending them to mainDocIds in
    ''' dateDocids order.
    ''' </summary>
    Public Sub SelectCCs(cc As String, ByVal dateDocids As List(Of Long), ByRef mainDocIds As List(Of Long))
        ' The loop variable is Integer, so each Long id is narrowed and must fit in Int32, or the
        ' conversion throws.
        For Each newdocid As Integer In dateDocids
            For Each fmly As Family In m_fmlycntrl.Families
                For Each mmbr As Member In fmly.Members
                    For Each doc In mmbr.Documents
                        If doc.DocId = newdocid And cc = doc.CC Then
                            mainDocIds.Add(doc.DocId)
                        End If
                    Next
                Next
            Next
        Next

    End Sub
    ''' <summary>
    ''' Clears selection flags only; RepraesentDocId and visibility stay as they are.
    ''' </summary>
    Public Sub ClearAll()
        For Each fm As Family In m_fmlycntrl.Families
            fm.IsSelected = False
            For Each mmbr As Member In fm.Members
                For Each dokm As Document In mmbr.Documents
                    dokm.IsSelected = False
                Next
            Next
        Next
    End Sub
    ''' <summary>
    ''' Returns the selected ids as an Int32 array in traversal order, typed as Object because there
    ''' is no As clause.
    ''' </summary>
    Public Function GetSelectedDocIds()
        Dim lstOfIntDocIds As New List(Of Int32)
        For Each Fmly As Family In m_fmlycntrl.Families
            For Each mmbr As Member In Fmly.Members
                For Each doc As Document In mmbr.Documents
                    If doc.IsSelected Then
                        ' CInt throws if a DocId exceeds the Int32 range.
                        lstOfIntDocIds.Add(CInt(doc.DocId))
                    End If
                Next
            Next
        Next

        ' With no selection the result is Nothing rather than an empty array, so callers must
        ' check for Nothing.
        If lstOfIntDocIds.Count = 0 Then
            Return Nothing
        End If

        Return lstOfIntDocIds.ToArray()
    End Function

    ''' <summary>
    ''' Adds to the current selection and makes each matched document its family's representative.
    ''' The last listed id of a family wins.
    ''' </summary>
    Public Sub SelectByDocids(docIds As List(Of Long))
        For Each id As Long In docIds
            For Each Fmly As Family In m_fmlycntrl.Families
                For Each mmbr As Member In Fmly.Members
                    For Each doc As Document In mmbr.Documents

                        If doc.DocId = id Then
                            doc.IsSelected = True
                            Fmly.RepraesentDocId = doc.DocId
                        End If
                    Next
                Next
            Next
        Next

    End Sub

    ''' <summary>
    ''' isVisible and ShowAllMembers move in opposite directions. True collapses members and shows
    ''' every document; False expands members and hides only unselected documents.
    ''' </summary>
    Public Sub SetVisible(isVisible As Boolean)

        For Each Fmly As Family In m_fmlycntrl.Families

            If isVisible Then
                Fmly.ShowAllMembers = False
            Else
                Fmly.ShowAllMembers = True
            End If

            For Each mmbr As Member In Fmly.Members
                For Each docm As Document In mmbr.Documents
                    If isVisible Then
                        docm.IsVisible = isVisible
                    Else
                        ' Selected documents keep their current visibility, so hiding never takes
                        ' the selection out of view.
                        If docm.IsSelected = False Then
                            docm.IsVisible = isVisible

                        End If
                    End If
                Next
            Next
        Next

    End Sub
    ''' <summary>
    ''' A family ends up expanded exactly when at least one of its documents is selected. The flag
    ''' is reset first so that families opened earlier close.
    ''' </summary>
    Public Sub OpenFamily()
        For Each fmly As Family In m_fmlycntrl.Families
            fmly.ShowAllMembers = False

            For Each mmbr As Member In fmly.Members
                For Each doc In mmbr.Documents
                    If doc.IsSelected Then
                        fmly.ShowAllMembers = True
                    End If
                Next
            Next
        Next
    End Sub
    ''' <summary>
    ''' Works like SetRepraes but reads the ids from lst, whose Integer() shape matches the array
    ''' GetSelectedDocIds returns.
    ''' </summary>
    Public Sub SetRepresentative(ByVal lst As Integer())
        For Each Repr As Integer In lst
            For Each fmly As Family In m_fmlycntrl.Families
                For Each mmbr As Member In fmly.Members
                    For Each newdoc As Document In mmbr.Documents

                        If newdoc.DocId = Repr Then
                            fmly.RepraesentDocId = newdoc.DocId
                            newdoc.IsSelected = True
                        End If
                    Next
                Next
            Next
        Next
    End Sub
End Class
