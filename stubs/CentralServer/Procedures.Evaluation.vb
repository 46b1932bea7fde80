' Stands in for the central message server (the maker's, absent): the result set's families and years for the evaluation.
Imports IxsaLix.Data.XML

Partial Public Class Procedures

    Private Const AnlTopEv As Long = 144

    ''' <summary>
    ''' The answer to a request of this group, or Nothing for a request of another. The
    ''' evaluation's request for a result set's families (AnlTopEv with par getMemIds, 034's
    ''' GetFamYear) gets the table fams: each family with members in the result set svrtabid once,
    ''' and as its year (prio) the earliest filing date (DateType isFiled) or publication date of
    ''' those members, within startYear to endYear when useYears.
    ''' </summary>
    Private Function AnswerEvaluation(ByVal procNo As Long, ByVal xml As String, ByVal usrId As Long) As String
        Dim req As New Manager(xml)
        If procNo <> AnlTopEv OrElse Not req.SetTable("par") OrElse Not req.ValBool("getMemIds") Then Return Nothing
        Dim svrTabId As Long = req.ValNum("svrtabid"), useYears As Boolean = req.ValBool("useYears")
        Dim startYear As Long = req.ValNum("startYear"), endYear As Long = req.ValNum("endYear")
        Dim dateField As String = If(req.SetTable("DateType") AndAlso req.ValBool("isFiled"), "filed", "pubDat")

        Dim docs As New Manager(Documents.Source)
        Dim members As HashSet(Of Long) = ResultSetMembers(docs, svrTabId)
        Dim years As New SortedDictionary(Of Long, Integer)
        If docs.SetTable("Family") Then
            Do Until docs.EOF
                Dim famId As Long = docs.ValNum("famId"), year As Integer = docs.ValDate(dateField).Year
                If members.Contains(docs.ValNum("memId")) AndAlso (Not years.ContainsKey(famId) OrElse year < years(famId)) Then years(famId) = year
                docs.MoveNext()
            Loop
        End If

        Dim res As New Manager()
        res.AddTable("fams")
        res.AddField("famid")
        res.AddField("prio")
        For Each fam As KeyValuePair(Of Long, Integer) In years
            If useYears AndAlso (fam.Value < startYear OrElse fam.Value > endYear) Then Continue For
            res.AddNew()
            res.ValNum("famid") = fam.Key
            res.ValNum("prio") = fam.Value
        Next
        Return res.Source
    End Function

End Class
