Imports IxsaLix.Data.XML
Imports SipServerComm
Imports FamilyView

''' <summary>
''' The family view (017) as a document picker: the families of the given members downloaded,
''' the given documents selected, the user's choice in the view returned as document ids.
''' </summary>
Public Class FamilyViewTests

    ''' <summary>
    ''' The server's families: 301 with EP 1234567 A1 (member 101) and US 7654321 B2 (member 102),
    ''' 302 with DE 1000 A (member 103).
    ''' </summary>
    Private Const Families As String =
        "<RN><frel><r frfid='301' frmid='101'/><r frfid='301' frmid='102'/><r frfid='302' frmid='103'/></frel>" &
        "<docrel><r drmid='101' drdid='501' drcc='EP' drdn='1234567' drkd='A1'/><r drmid='102' drdid='502' drcc='US' drdn='7654321' drkd='B2'/>" &
        "<r drmid='103' drdid='503' drcc='DE' drdn='1000' drkd='A'/></docrel>" &
        "<bib/><title><r tt='Pump' tlg='en' tdid='501'/><r tt='Valve' tlg='en' tdid='503'/></title></RN>"

    ''' <summary>
    ''' OnMouseClick is protected, so it is invoked through reflection with a left click at x, y in
    ''' the control's client coordinates.
    ''' </summary>
    Private Shared Sub Click(ByVal c As Control, ByVal x As Integer, ByVal y As Integer)
        GetType(Control).GetMethod("OnMouseClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(c, New Object() {New MouseEventArgs(MouseButtons.Left, 1, x, y, 0)})
    End Sub

    <Fact>
    Public Sub ChosenDocumentsAreReturned()
        ' Only RETR_DOWN_ALL1 gets the fixed families; user options get an empty reply.
        Dim svr As InternServer = InternServer.Register(Function(p, req) If(p = ServerObject.Type.RETR_DOWN_ALL1, Families, New Manager().Source),
                                                        CInt(ServerObject.Type.RETR_DOWN_ALL1), CInt(ServerObject.Type.SBOUserOptions))
        Dim shown As String = Nothing
        ' Runs while the view form is open: it records the preselection, changes it by mouse and
        ' confirms.
        Dim tm As Timer = InternServer.Answering(Of FormView)(
            Sub(f)
                Dim view As FamilyViewCtrl = f.Controls.Find("FamilyViewCtrl1", True)(0)
                ' The ids preselected before any click, sorted: only the documents passed in as
                ' given.
                shown = String.Join(" ", view.Families.SelectMany(Function(fam) fam.AllDocs).Where(Function(d) d.IsSelected).Select(Function(d) d.DocId).OrderBy(Function(i) i))
                ' family 301 opened and US 7654321 B2 ticked; family 302 unticked
                Dim fam301 As Family = view.Families.Single(Function(fm) fm.FamId = 301), fam302 As Family = view.Families.Single(Function(fm) fm.FamId = 302)
                ' The view is repainted before each position is read. Each click lands 4 pixels
                ' inside the stored corner of its box.
                view.Refresh()
                Click(view, fam301.ExpandX + 4, fam301.ExpandY + 4)
                view.Refresh()
                ' The second document of family 301, the US one, id 502.
                Dim us As Document = fam301.AllDocs(1)
                Click(view, us.SelectionXValue + 4, us.SelectionYValue + 4)
                ' Clicking family 302's box unticks it and so drops 503.
                Click(view, fam302.SelectionXValue + 4, fam302.SelectionYValue + 4)
                CType(f.Controls.Find("btnOK", True)(0), Button).PerformClick()
            End Sub)
        Dim ids As Integer()
        Try
            ' Member ids 101 and 103 choose the families, and doc ids 501 and 503 the
            ' preselection. GetDocids returns after OK.
            ids = New Itf(New IxsaLix.Types.User(7, "tester"), {101L, 103L}, {501, 503}).GetDocids()
        Finally
            tm.Stop()
        End Try

        ' The last request with a member list, read row by row: the members are sent in the given
        ' order.
        Dim sent As New Manager(svr.Requests.Last(Function(r) r.Contains("memlist")))
        sent.SetTable("memlist")
        Assert.Equal("101", sent.ValStr("mId"))
        sent.MoveNext()
        Assert.Equal("103", sent.ValStr("mId"))
        Assert.Equal("501 503", shown)
        ' The EP document is still selected, the US one added and the DE one dropped.
        Assert.Equal({501, 502}, ids)
    End Sub

    <Fact>
    Public Sub FamilyWithoutALaterCountry_GivesItsDocumentOnce()
        ' family 301: EP 1234567 A1 only; US is asked for after EP
        Dim ep As New Document(501, "EP", "1234567", "A1") With {.Published = #3/1/2020#, .Filed = #1/1/2019#}
        Dim mem As New Member(101)
        mem.Documents.Add(ep)
        Dim fam As New Family(301)
        fam.Members.Add(mem)
        ' The selection runs over a view that holds only this family.
        Dim sd As New SelectedDocuments(New FamilyViewCtrl With {.Families = New List(Of Family) From {fam}})
        Dim ids As New List(Of Long)

        ' With no US document, EP is taken, and only once.
        sd.SelectPublished(1, New List(Of String) From {"EP", "US"}, ids)
        Assert.Equal({501L}, ids)
        ' The same list is passed again; after SelectFiled it still holds 501 once.
        sd.SelectFiled(1, New List(Of String) From {"EP", "US"}, ids)
        Assert.Equal({501L}, ids)
    End Sub

    <Fact>
    Public Sub DateComparersSortAsTheirNamesSay()
        ' family 301 filed and published before family 302
        Dim fams As New List(Of Family)
        ' Family 302 is filed and published later than 301.
        For Each f In {New With {.Id = 301, .Doc = 501, .Filed = #1/1/2018#, .Published = #7/1/2019#},
                       New With {.Id = 302, .Doc = 502, .Filed = #1/1/2020#, .Published = #7/1/2021#}}
            Dim mem As New Member(f.Id)
            mem.Documents.Add(New Document(f.Doc, "EP", f.Doc.ToString(), "A1") With {.Filed = f.Filed, .Published = f.Published})
            ' Each family's representative is its only document, which carries the dates being
            ' compared.
            Dim fam As New Family(f.Id) With {.RepraesentDocId = f.Doc}
            fam.Members.Add(mem)
            fams.Add(fam)
        Next

        ' Descending puts the later family, 302, first; ascending puts 301 first. The same holds
        ' for the published dates.
        fams.Sort(New Comparison.FamilyFiledComparerDescending)
        Assert.Equal({302, 301}, fams.Select(Function(fm) CInt(fm.FamId)).ToArray())
        fams.Sort(New Comparison.FamilyFiledComparerAscending)
        Assert.Equal({301, 302}, fams.Select(Function(fm) CInt(fm.FamId)).ToArray())
        fams.Sort(New Comparison.FamilyPublishedComparerDescending)
        Assert.Equal({302, 301}, fams.Select(Function(fm) CInt(fm.FamId)).ToArray())
        fams.Sort(New Comparison.FamilyPublishedComparerAscending)
        Assert.Equal({301, 302}, fams.Select(Function(fm) CInt(fm.FamId)).ToArray())
    End Sub

    <Fact>
    Public Sub DocIdComparerSortsFamiliesInTheGivenOrder()
        ' the documents given as 503, 501, 502: their families come in that order
        Dim itf As New Itf(New IxsaLix.Types.User(7, "tester"), {}, {503, 501, 502})
        Dim fams As New List(Of Family)
        For Each d In {501, 502, 503}
            ' Family ids are the doc ids less 200: 501 gives 301, 503 gives 303.
            fams.Add(New Family(d - 200) With {.RepraesentDocId = d})
        Next

        fams.Sort(New Comparison.FamilyComparerDocId)
        ' The expected order follows the document order given to the Itf above (503, 501, 502),
        ' not the family ids.
        Assert.Equal({303, 301, 302}, fams.Select(Function(fm) CInt(fm.FamId)).ToArray())
    End Sub

End Class
