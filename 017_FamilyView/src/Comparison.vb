Public Class Comparison
    ''' <summary>Vergleichen zweier Objekte vom Typ Family nach Filed absteigend</summary>
    Public Class FamilyFiledComparerDescending
        Implements System.Collections.Generic.IComparer(Of Family)

        ''' <summary>Vergleichen zweier Objekte (Family) nach Filed absteigend in FamilyView (info von RepraesentDoc)</summary>
        Public Function Compare(ByVal x As Family, ByVal y As Family) As Integer Implements System.Collections.Generic.IComparer(Of Family).Compare
            ' The date comes from the family's representative document, searched across all
            ' members. The loops do not stop at the first match, so if the id occurs more than
            ' once the last match wins.
            Dim repraesentativeDoc_x As Long = x.RepraesentDocId
            Dim repraesentativeDoc_y As Long = y.RepraesentDocId

            ' A Date left unassigned is Date.MinValue, so a family whose representative document
            ' is not found compares as earlier than any parsed date.
            Dim filed_x As Date
            Dim filed_y As Date

            ''filed von RepraesentDoc holen
            For Each mem As Member In x.Members
                For Each doc As Document In mem.Documents
                    If doc.DocId = repraesentativeDoc_x Then
                        filed_x = doc.Filed
                    End If
                Next
            Next

            For Each mem As Member In y.Members
                For Each doc As Document In mem.Documents
                    If doc.DocId = repraesentativeDoc_y Then
                        filed_y = doc.Filed
                    End If
                Next
            Next

            Return Date.Compare(filed_y, filed_x)
        End Function
    End Class


    ''' <summary>Vergleichen zweier Objekte vom Typ Family nach Filed aufsteigend</summary>
    Public Class FamilyFiledComparerAscending
        Implements System.Collections.Generic.IComparer(Of Family)

        ''' <summary>Vergleichen zweier Objekte (Family) nach Filed aufsteigend in FamilyView (info von RepraesentDoc)</summary>
        Public Function Compare(ByVal x As Family, ByVal y As Family) As Integer Implements System.Collections.Generic.IComparer(Of Family).Compare

            ' This is the same lookup as in FamilyFiledComparerDescending; only the argument order
            ' of Date.Compare below differs.
            Dim repraesentativeDoc_x As Long = x.RepraesentDocId
            Dim repraesentativeDoc_y As Long = y.RepraesentDocId

            Dim filed_x As Date
            Dim filed_y As Date

            ''filed von RepraesentDoc holen
            For Each mem As Member In x.Members
                For Each doc As Document In mem.Documents
                    If doc.DocId = repraesentativeDoc_x Then
                        filed_x = doc.Filed
                    End If
                Next
            Next

            For Each mem As Member In y.Members
                For Each doc As Document In mem.Documents
                    If doc.DocId = repraesentativeDoc_y Then
                        filed_y = doc.Filed
                    End If
                Next
            Next

            ' The arguments are swapped relative to FamilyFiledComparerDescending, which reverses
            ' the resulting order.
            Return Date.Compare(filed_x, filed_y)
        End Function
    End Class

    ''' <summary>Vergleichen zweier Objekte vom Typ Family absteigend</summary>
    Public Class FamilyDocNoComparerDescending
        Implements System.Collections.Generic.IComparer(Of Family)
        ''' <summary>Vergleichen zweier Objekte (Family) nach cc + docnr + kd absteigend von RepraesentDoc</summary>
        ''' <returns>0: sind gleich, 1: aufsteigend, -1: absteigend, 0: ungültig</returns>
        Public Function Compare(ByVal x As Family, ByVal y As Family) As Integer Implements System.Collections.Generic.IComparer(Of Family).Compare

            ' The key is Cc, DocNo and Kd joined as one string, so numbers compare character by
            ' character, not by value: "EP12A1" is greater than "EP100A1" because '2' beats '0' at
            ' the fourth character.
            Dim repraesentativeDoc_x As Long = x.RepraesentDocId
            Dim repraesentativeDoc_y As Long = y.RepraesentDocId

            ' The key stays empty when the representative document is not found. The empty string
            ' is less than any key, so such a family goes last here and first in the ascending
            ' comparer.
            Dim x_cc_nr_kd As String = ""
            Dim y_cc_nr_kd As String = ""

            ''cc + docnr + kd von RepraesentDoc holen
            For Each mem As Member In x.Members
                For Each doc As Document In mem.Documents
                    If doc.DocId = repraesentativeDoc_x Then
                        x_cc_nr_kd = doc.Cc + doc.DocNo + doc.Kd
                    End If
                Next
            Next

            For Each mem As Member In y.Members
                For Each doc As Document In mem.Documents
                    If doc.DocId = repraesentativeDoc_y Then
                        y_cc_nr_kd = doc.Cc + doc.DocNo + doc.Kd

                    End If
                Next
            Next


            ' Returning -1 when x has the larger key puts larger keys first.
            If x_cc_nr_kd > y_cc_nr_kd Then
                Return -1
            End If

            If y_cc_nr_kd > x_cc_nr_kd Then
                Return 1
            End If
            Return 0
        End Function
    End Class

    ''' <summary>Vergleichen zweier Objekte vom Typ Family aufsteigend</summary>
    Public Class FamilyDocNoComparerAscending
        Implements System.Collections.Generic.IComparer(Of Family)
        ''' <summary>Vergleichen zweier Objekte (Family) nach cc + docnr + kd aufsteigend von RepraesentDoc</summary>
        ''' <returns>0: sind gleich, 1: aufsteigend, -1: absteigend, 0: ungültig</returns>
        Public Function Compare(ByVal x As Family, ByVal y As Family) As Integer Implements System.Collections.Generic.IComparer(Of Family).Compare

            ' This uses the same key as FamilyDocNoComparerDescending, with the two tests below
            ' mirrored.
            Dim repraesentativeDoc_x As Long = x.RepraesentDocId
            Dim repraesentativeDoc_y As Long = y.RepraesentDocId

            Dim x_cc_nr_kd As String = ""
            Dim y_cc_nr_kd As String = ""

            ''cc + docnr + kd von RepraesentDoc holen
            For Each mem As Member In x.Members
                For Each doc As Document In mem.Documents
                    If doc.DocId = repraesentativeDoc_x Then
                        x_cc_nr_kd = doc.Cc + doc.DocNo + doc.Kd
                    End If
                Next
            Next

            For Each mem As Member In y.Members
                For Each doc As Document In mem.Documents
                    If doc.DocId = repraesentativeDoc_y Then
                        y_cc_nr_kd = doc.Cc + doc.DocNo + doc.Kd

                    End If
                Next
            Next


            ' Returning -1 when y has the larger key puts smaller keys first.
            If y_cc_nr_kd > x_cc_nr_kd Then
                Return -1
            End If

            If x_cc_nr_kd > y_cc_nr_kd Then
                Return 1
            End If
            Return 0
        End Function
    End Class

    ''' <summary>Vergleichen zweier Objekte vom Typ Family</summary>
    Public Class FamilyTitleComparerAscending
        Implements System.Collections.Generic.IComparer(Of Family)
        ''' <summary>Vergleichen zweier Objekte (Family) nach Title von RepraesentDoc aufsteigend</summary>
        Public Function Compare(ByVal x As Family, ByVal y As Family) As Integer Implements System.Collections.Generic.IComparer(Of Family).Compare
            ' Only the first title of the representative document counts. Title(0) is the first
            ' title row read for that document.
            Dim repraesentativeDoc_x As Long = x.RepraesentDocId
            Dim repraesentativeDoc_y As Long = y.RepraesentDocId

            ' The title stays empty when the document is missing or has no title, and an empty
            ' title sorts before every non-empty one here.
            Dim title_x As String = ""
            Dim title_y As String = ""


            For Each mem As Member In x.Members
                For Each doc As Document In mem.Documents
                    If doc.DocId = repraesentativeDoc_x AndAlso doc.Title.Count > 0 Then 'falls es Dokumente ohne Title gibt
                        title_x = doc.Title(0)
                    End If
                Next
            Next

            For Each mem As Member In y.Members
                For Each doc As Document In mem.Documents
                    If doc.DocId = repraesentativeDoc_y AndAlso doc.Title.Count > 0 Then 'falls es Dokumente ohne Title gibt
                        title_y = doc.Title(0)
                    End If
                Next
            Next

            If title_y > title_x Then
                Return -1
            End If
            If title_x > title_y Then
                Return 1
            End If
            Return 0
        End Function
    End Class

    ''' <summary>Vergleichen zweier Objekte vom Typ Family</summary>
    Public Class FamilyTitleComparerDescending
        Implements System.Collections.Generic.IComparer(Of Family)

        ''' <summary>Vergleichen zweier Objekte (Family) nach Title von RepraesentDoc absteigend</summary>
        Public Function Compare(ByVal x As Family, ByVal y As Family) As Integer Implements System.Collections.Generic.IComparer(Of Family).Compare
            ' This mirrors FamilyTitleComparerAscending, so an empty title sorts after every
            ' non-empty one.
            Dim repraesentativeDoc_x As Long = x.RepraesentDocId
            Dim repraesentativeDoc_y As Long = y.RepraesentDocId

            Dim title_x As String = ""
            Dim title_y As String = ""


            For Each mem As Member In x.Members
                For Each doc As Document In mem.Documents
                    If doc.DocId = repraesentativeDoc_x AndAlso doc.Title.Count > 0 Then 'falls es Dokumente ohne Title gibt
                        title_x = doc.Title(0)
                    End If
                Next
            Next

            For Each mem As Member In y.Members
                For Each doc As Document In mem.Documents
                    If doc.DocId = repraesentativeDoc_y AndAlso doc.Title.Count > 0 Then 'falls es Dokumente ohne Title gibt
                        title_y = doc.Title(0)
                    End If
                Next
            Next

            If title_x > title_y Then
                Return -1
            End If
            If title_y > title_x Then
                Return 1
            End If
            Return 0
        End Function
    End Class

    ''' <summary>Vergleichen zweier Objekte vom Typ Document</summary>
    Public Class DocumentDocNoComparerDescending
        Implements System.Collections.Generic.IComparer(Of Document)

        ''' <summary>Vergleichen zweier Objekte (Document) nach cc + docnr + kd absteigned</summary>
        Public Function Compare(ByVal x As Document, ByVal y As Document) As Integer Implements System.Collections.Generic.IComparer(Of Document).Compare
            ' Larger joined keys come first, and the same character-wise string ordering as in the
            ' family comparers applies.
            If (x.Cc + x.DocNo + x.Kd) > (y.Cc + y.DocNo + y.Kd) Then Return -1
            If (y.Cc + y.DocNo + y.Kd) > (x.Cc + x.DocNo + x.Kd) Then Return 1
            Return 0
        End Function
    End Class

    ''' <summary>Vergleichen zweier Objekte vom Typ Family</summary>
    Public Class FamilyPublishedComparerDescending
        Implements System.Collections.Generic.IComparer(Of Family)

        ''' <summary>Vergleichen zweier Objekte (Family) nach Published absteigend in FamilyView (info von RepraesentDoc)</summary>
        Public Function Compare(ByVal x As Family, ByVal y As Family) As Integer Implements System.Collections.Generic.IComparer(Of Family).Compare

            ' Unassigned published dates stay Date.MinValue, which is earlier than any parsed
            ' date.
            Dim repraesentativeDoc_x As Long = x.RepraesentDocId
            Dim repraesentativeDoc_y As Long = y.RepraesentDocId

            Dim published_x As Date
            Dim published_y As Date

            ''published von RepraesentDoc holen
            For Each mem As Member In x.Members
                For Each doc As Document In mem.Documents
                    If doc.DocId = repraesentativeDoc_x Then
                        published_x = doc.Published
                    End If
                Next
            Next

            For Each mem As Member In y.Members
                For Each doc As Document In mem.Documents
                    If doc.DocId = repraesentativeDoc_y Then
                        published_y = doc.Published
                    End If
                Next
            Next

            Return Date.Compare(published_y, published_x)
        End Function
    End Class


    ''' <summary>Vergleichen zweier Objekte vom Typ Family nach Published aufsteigend</summary>
    Public Class FamilyPublishedComparerAscending
        Implements System.Collections.Generic.IComparer(Of Family)

        ''' <summary>Vergleichen zweier Objekte (Family) nach Published aufsteigend in FamilyView (info von RepraesentDoc)</summary>
        Public Function Compare(ByVal x As Family, ByVal y As Family) As Integer Implements System.Collections.Generic.IComparer(Of Family).Compare

            ' This is the same lookup as in FamilyPublishedComparerDescending; the argument order
            ' of Date.Compare below is swapped.
            Dim repraesentativeDoc_x As Long = x.RepraesentDocId
            Dim repraesentativeDoc_y As Long = y.RepraesentDocId

            Dim published_x As Date
            Dim published_y As Date

            ''published von RepraesentDoc holen
            For Each mem As Member In x.Members
                For Each doc As Document In mem.Documents
                    If doc.DocId = repraesentativeDoc_x Then
                        published_x = doc.Published
                    End If
                Next
            Next

            For Each mem As Member In y.Members
                For Each doc As Document In mem.Documents
                    If doc.DocId = repraesentativeDoc_y Then
                        published_y = doc.Published
                    End If
                Next
            Next

            Return Date.Compare(published_x, published_y)
        End Function
    End Class

    ''' <summary>Vergleichen zweier Objekte vom Typ Family nach DocId in der Reihinfolge wie im Steering enthalten. Arbeitet zusammen mit SteeringView</summary>
    Public Class FamilyComparerDocId
        Implements System.Collections.Generic.IComparer(Of Family)

        ''' <summary>Vergleichen zweier Objekte (Family) nach DocId in der Reihinfolge wie im Steering enthalten. Arbeitet zusammen mit SteeringView</summary>
        Public Function Compare(ByVal x As Family, ByVal y As Family) As Integer Implements System.Collections.Generic.IComparer(Of Family).Compare
            ' An id not found in Glob.DocIdsLst leaves its index at 0, so it ties with the family
            ' whose id is first in the list.
            Dim index_x, index_y As Integer

            Dim repraesentativeDoc_x As Long = x.RepraesentDocId
            Dim repraesentativeDoc_y As Long = y.RepraesentDocId

            '**** reihenfolge kla´ren
            Dim docId As Integer
            For Each docId In Glob.DocIdsLst
                If docId = repraesentativeDoc_x Then
                    ' IndexOf returns the first position, so a repeated id always maps to its
                    ' first occurrence.
                    index_x = Glob.DocIdsLst.ToList().IndexOf(docId)
                End If
            Next

            For Each docId In Glob.DocIdsLst
                If docId = repraesentativeDoc_y Then
                    index_y = Glob.DocIdsLst.ToList().IndexOf(docId)
                End If
            Next

            '******************************

            If index_y > index_x Then
                ' A negative result puts x before y, so the family with the lower list index comes
                ' first.
                Return -1
            End If
            If index_x > index_y Then
                Return 1
            End If
            Return 0
        End Function
    End Class


End Class
