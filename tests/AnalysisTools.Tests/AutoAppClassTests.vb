Imports AutoAppClass

''' <summary>
''' Automatic applicant classification (002): ClassAssUniAssTermOrgRelation groups similar applicant
''' names under one term, as AutoApplicantClassificationDialog runs it.
''' </summary>
Public Class AutoAppClassTests

    ''' <summary>
    ''' Walks the terms in LstAssTermOrg order and, for each, joins with "|" the AssName of every
    ''' applicant whose RelatedTo is that same term object, in LstAssUni order, so each assertion
    ''' checks the grouping, the order of the terms and the order inside each term at once; a term
    ''' left with no applicant gives "".
    ''' </summary>
    Private Shared Function Groups(ByVal rel As ClassAssUniAssTermOrgRelation) As String()
        Return rel.LstAssTermOrg.Select(Function(t) String.Join("|", rel.LstAssUni.Where(Function(u) u.RelatedTo Is t).Select(Function(u) u.AssName))).ToArray
    End Function

    <Fact>
    Public Sub SimilarNamesShareATermAndANameMatchingNothingStandsAlone()
        Dim rel As New ClassAssUniAssTermOrgRelation()
        ' a character replacement rule as read from Const.db CharReplace
        rel.ReplaceRules.Add("Aktiengesellschaft", "AG")
        ' Seven names are added with ids 1 to 7, and the expected result has three groups: the
        ' four Siemens spellings, including the "Siemens AG Muenchen" suffix and the
        ' "Aktiengesellschaft" form that the rule above shortens, the two Bosch forms, and Daimler
        ' AG alone.
        Dim names() As String = {"Siemens AG", "Robert Bosch GmbH", "Siemens A.G.", "Daimler AG", "Robert Bosch G.m.b.H.", "Siemens Aktiengesellschaft", "Siemens AG Muenchen"}
        For i As Integer = 0 To names.Length - 1
            rel.AddAssUni(i + 1, names(i))
        Next

        rel.CreateRelation(90)

        Assert.Equal({"Siemens AG|Siemens A.G.|Siemens Aktiengesellschaft|Siemens AG Muenchen", "Robert Bosch GmbH|Robert Bosch G.m.b.H.", "Daimler AG"}, Groups(rel))
        ' RelCnt has to equal the number of applicants in each group, here 4, 2 and 1, matching
        ' the group sizes asserted just above.
        Assert.Equal({4, 2, 1}, rel.LstAssTermOrg.Select(Function(t) t.RelCnt).ToArray)
        ' The Siemens term is expected to be built from "Siemens AG", the first Siemens name in
        ' the order of adding.
        Assert.Equal("Siemens AG", rel.LstAssTermOrg(0).CreatedFrom.AssName)
    End Sub

    <Fact>
    Public Sub MergeKeepsTheLockedTermElseTheOneWithMoreDocuments()
        Dim rel As New ClassAssUniAssTermOrgRelation()
        Dim terms As New List(Of ClassAssignerTermOrg)
        ' Each name gets a term of its own, made by hand, with 2, 7 and 0 related documents, so
        ' the merges below start from three single-member terms.
        For Each n In {("Bayer AG", 2), ("Bayer Aktiengesellschaft", 7), ("BAYER", 0)}
            Dim au As New ClassAssignerUni With {.AssName = n.Item1, .AssRelDocuments = n.Item2}
            Dim t As New ClassAssignerTermOrg With {.CreatedFrom = au}
            rel.AddAssUni(au)
            rel.AddAssTermOrg(t)
            rel.SetRelation(au, t)
            terms.Add(t)
        Next
        terms(2).IsManualRelated = True

        ' Bayer AG (2 documents) is merged with Bayer Aktiengesellschaft (7), and the expected
        ' survivor is terms(1), the one with more documents; terms(0) leaves the list and its
        ' applicant moves over.
        rel.MergeTermOrgs(terms(0), terms(1))
        Assert.Equal({"Bayer AG|Bayer Aktiengesellschaft", "BAYER"}, Groups(rel))
        Assert.Same(terms(1), rel.LstAssTermOrg(0))

        ' terms(2) has no documents but is locked by the IsManualRelated flag set above, so it is
        ' expected to outlive terms(1) and end with all 3 applicants.
        rel.MergeTermOrgs(terms(1), terms(2))
        Assert.Same(terms(2), rel.LstAssTermOrg.Single)
        Assert.Equal(3, terms(2).RelCnt)
    End Sub

End Class
