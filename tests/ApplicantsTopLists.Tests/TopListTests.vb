Imports IxsaLix.Controls
Imports IxsaLix.Data.Database
Imports IxsaLix.Data.XML
Imports SipServerComm

''' <summary>
''' The top applicants (047) and the top IPC and CPC classes (048) of a result set, built from the
''' server's reply, and what is taken from them into the search or into a group.
''' </summary>
Public Class TopListTests

    Private Shared ReadOnly Anna As New IxsaLix.Types.User(7, "anna")

    ''' <summary>The top applicants as the server lists them (RN/topapp): atid, name, count[, total].</summary>
    Private Shared Function TopAppReply(ByVal ParamArray entries As Object()()) As String
        ' Builds the reply as one `topapp` element per entry inside `RN/topapp`. For example, `{1,
        ' "Pumps", 12}` adds `<topapp><atid>1</atid><nme>Pumps</nme><cnt>12</cnt></topapp>`, and
        ' `maxcnt` is added only when an entry has a fourth item. The values are concatenated
        ' without escaping, so the names used here must contain no XML markup characters.
        Dim sb As New Text.StringBuilder("<RN><topapp>")
        For Each e As Object() In entries
            sb.Append("<topapp><atid>" & e(0) & "</atid><nme>" & e(1) & "</nme><cnt>" & e(2) & "</cnt>")
            If e.Length > 3 Then sb.Append("<maxcnt>" & e(3) & "</maxcnt>")
            sb.Append("</topapp>")
        Next
        Return sb.Append("</topapp></RN>").ToString()
    End Function

    ''' <summary>The grid's rows as "rank|name|count".</summary>
    Private Shared Function TopAppRows(ByVal frm As Form) As String()
        Return InternServer.Find(Of SipExtendedView)(frm, "lstTopApp").RowsOrg.Cast(Of DataGridViewRow).Select(
            Function(r) String.Join("|", {r.Cells(1).Value, r.Cells(2).Value, r.Cells(3).Value})).ToArray()
    End Function

    ''' <summary>
    ''' The request arrives as one string; selecting its `par` table makes `ValNum` read the request
    ''' parameters from it.
    ''' </summary>
    Private Shared Function Par(ByVal req As String) As Manager
        Dim x As New Manager(req)
        x.SetTable("par")
        Return x
    End Function

    <Fact>
    Public Sub TopApplicantsAreListedAndAddedToTheSearch()
        ' Both applicants share the total 1849, and the reply lists the smaller count first, so
        ' the grid's sort by count has to reorder them.
        Dim svr As InternServer = InternServer.Register(
            Function(procNo, req) TopAppReply({8600028, "Non Salaried", 395, 1849}, {8600024, "Independent Means", 1361, 1849}),
            CInt(ServerObject.Type.AnlTopApp))
        Dim itf As New TopApplicants.Itf(Nothing)
        Dim added As Dictionary(Of Long, String) = Nothing
        ' The handler keeps the dictionary the form raises; if the event never fires, `added`
        ' stays `Nothing` and the last assert fails.
        AddHandler itf.addSipClsToSearch, Sub(lst) added = lst

        itf.start(Anna, 55, False)
        ' `Single` fails when a form from an earlier test is still open, which is why every test
        ' closes its form in `Finally`.
        Dim frm As Form = Application.OpenForms.OfType(Of TopApplicants.FormTopAppAutoClass).Single()
        Try
            Dim req As Manager = Par(svr.Requests.Last())
            Assert.Equal(55, req.ValNum("svrtabid"))
            Assert.Equal(7, req.ValNum("usrid"))
            Assert.Equal(0, req.ValNum("action"))
            Assert.Equal(100, req.ValNum("maxCnt"))
            ' by count; the rank is the server's order
            Assert.Equal({"2|Independent Means|1361", "1|Non Salaried|395"}, TopAppRows(frm))
            Dim lst As SipExtendedView = InternServer.Find(Of SipExtendedView)(frm, "lstTopApp")
            ' The percentage is count over total times 100, so 1361 / 1849 * 100 is written as
            ' 1361 / 18.49, about 73.61, compared to 6 decimal places.
            Assert.Equal(1361 / 18.49, CDbl(lst.RowsOrg(0).Cells(4).Value), 6)
            Assert.True(itf.isAutoClassVisible)

            ' Row 0 is Independent Means after the sort. The event carries the reply's `atid`
            ' (8600024) as the key, not the rank shown in the grid.
            lst.RowsOrg(0).Cells(0).Value = True
            InternServer.ClickControl(InternServer.Find(Of Control)(frm, "cmdAddToSrch"))
            Assert.Equal(New Dictionary(Of Long, String) From {{8600024, "Independent Means"}}, added)
        Finally
            frm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub TopUserClassesAreListedAndAddedToTheSearch()
        Dim svr As InternServer = InternServer.Register(
            Function(procNo, req) TopAppReply({1, "Pumps", 12}, {2, "Valves", 30}),
            CInt(ServerObject.Type.AnlTopApp))
        Dim itf As New TopApplicants.Itf(Nothing)
        Dim added As Dictionary(Of Long, String) = Nothing
        AddHandler itf.addUsrClsToSearch, Sub(lst) added = lst

        itf.start(Anna, 55, True)
        Dim frm As Form = Application.OpenForms.OfType(Of TopApplicants.FormTopAppUserClass).Single()
        Try
            ' `Single` also proves that opening the user-class list sends exactly one request.
            Assert.Equal(1, Par(svr.Requests.Single()).ValNum("action"))
            Assert.Equal({"2|Valves|30", "1|Pumps|12"}, TopAppRows(frm))

            ' After the sort by count, Valves (30) comes first, so row 1 is Pumps with id 1.
            InternServer.Find(Of SipExtendedView)(frm, "lstTopApp").RowsOrg(1).Cells(0).Value = True
            InternServer.ClickControl(InternServer.Find(Of Control)(frm, "cmdAddToSrch"))
            Assert.Equal(New Dictionary(Of Long, String) From {{1, "Pumps"}}, added)
        Finally
            frm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub TwoUserClassesOfOneNameKeepTheirOwnIds()
        ' Both rows are named "Pumps". The expected dictionary is keyed by id, so both entries
        ' must survive, in grid order: id 2 (count 30) first, then id 1.
        InternServer.Register(Function(procNo, req) TopAppReply({1, "Pumps", 12}, {2, "Pumps", 30}), CInt(ServerObject.Type.AnlTopApp))
        Dim itf As New TopApplicants.Itf(Nothing)
        Dim added As Dictionary(Of Long, String) = Nothing
        AddHandler itf.addUsrClsToSearch, Sub(lst) added = lst

        itf.start(Anna, 55, True)
        Dim frm As TopApplicants.FormTopAppUserClass = Application.OpenForms.OfType(Of TopApplicants.FormTopAppUserClass).Single()
        Try
            For Each r As DataGridViewRow In InternServer.Find(Of SipExtendedView)(frm, "lstTopApp").RowsOrg
                r.Cells(0).Value = True
            Next
            ' Calls the form's method directly instead of clicking `cmdAddToSrch`, so the same
            ' selection path is tested without the button.
            frm.AddSelectedToSearch()
            Assert.Equal(New Dictionary(Of Long, String) From {{2, "Pumps"}, {1, "Pumps"}}, added)
        Finally
            frm.Close()
        End Try
    End Sub

    ''' <summary>
    ''' The ticked top applicants go into the group picked in the group dialog (010).
    ''' </summary>
    <Fact>
    Public Sub TopApplicantsAreAssignedToAPickedGroup()
        ' The `UserAss` replies are held back until the group dialog's callback has run, or for at
        ' most 20 seconds.
        Dim shown As New Threading.ManualResetEvent(False)
        Dim svr As InternServer = InternServer.Register(
            Function(procNo, req)
                ' The one handler serves both registered procedures: `AnlTopApp` gets the
                ' applicant list, and every other request gets the group answer.
                If procNo = ServerObject.Type.AnlTopApp Then Return TopAppReply({8600028, "Non Salaried", 395, 1849}, {8600024, "Independent Means", 1361, 1849})
                shown.WaitOne(20000)
                Return ApplicantGroupTests.UserAssAnswer(req)
            End Function, CInt(ServerObject.Type.AnlTopApp), CInt(ServerObject.Type.UserAss))
        Dim itf As New TopApplicants.Itf(Nothing)
        itf.start(Anna, 55, False)
        Dim frm As TopApplicants.FormTopAppAutoClass = Application.OpenForms.OfType(Of TopApplicants.FormTopAppAutoClass).Single()
        ' the user ticks "Valves" (second row, by name) and confirms
        Dim tm As Timer = InternServer.Answering(Of ApplicantClass2.SelectUserAssGroupDialog)(
            Sub(f)
                shown.Set()
                Dim tree As SipControls2.Tree = ApplicantGroupTests.TreeIn(f, "panelAssGroups")
                If tree Is Nothing Then Return
                ' Invokes the protected `OnCellMouseClick` through reflection with a left click on
                ' row 1, column 0, which raises `CellMouseClick` without real mouse input.
                GetType(DataGridView).GetMethod("OnCellMouseClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(
                    ApplicantGroupTests.GridOf(tree), New Object() {New DataGridViewCellMouseEventArgs(0, 1, 5, 5, New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))})
                InternServer.Find(Of Button)(f, "cmdOK").PerformClick()
            End Sub)
        Try
            InternServer.Find(Of SipExtendedView)(frm, "lstTopApp").RowsOrg(0).Cells(0).Value = True
            frm.AssignSelectedToGroup()

            ' The assignment is the one request whose `info` table has action 7. Its `agid` is the
            ' picked group, and its `assterm` table carries the `atid` of the ticked row 0,
            ' Independent Means.
            Dim added As Manager = svr.RequestsWith("info", "action", "7").Single()
            Assert.Equal("2", added.ValStr("agid"))
            added.SetTable("assterm")
            Assert.Equal(8600024, added.ValNum("atid"))
        Finally
            ' The answering timer is stopped so it cannot act on dialogs opened by later tests.
            tm.Stop()
            frm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub AnEmptyReplyShowsAServerErrorAndNoList()
        ' An empty reply is what leads to the error dialog and to no list form.
        InternServer.Register(Function(procNo, req) "", CInt(ServerObject.Type.AnlTopApp))
        Dim shownText As String = Nothing
        Dim tm As Timer = InternServer.Answering(Of IxsaLix.Forms.DialogBox)(
            Sub(d)
                ' Joins the dialog's text with the texts of all its nested controls, so the
                ' message is found whichever child label holds it.
                shownText = String.Join(" ", AllTexts(d))
                d.Close()
            End Sub)
        Try
            Call New TopApplicants.Itf(Nothing).start(Anna, 55, False)
        Finally
            tm.Stop()
        End Try
        Assert.Contains("Server Error in Analyse", shownText)
        ' No list form may be left open after the error.
        Assert.Empty(Application.OpenForms.OfType(Of TopApplicants.FormTopAppAutoClass))
    End Sub

    Private Shared Function AllTexts(ByVal c As Control) As IEnumerable(Of String)
        ' Depth first: a control's own text, then each child's texts in `Controls` order.
        Return {c.Text}.Concat(c.Controls.Cast(Of Control).SelectMany(Function(ch) AllTexts(ch)))
    End Function

#Region "Top IPC and CPC"

    ''' <summary>The top classes as the server lists them (topcls): class id, count, total.</summary>
    Private Shared Function ClsReply(ByVal ParamArray rows As Object()()) As String
        Dim x As New Manager
        ' The `topcls` table has the columns `clsid`, `cnt` and `maxcnt`; `Source` gives the built
        ' XML as a string.
        InternServer.AddTable(x, "topcls", {"clsid", "cnt", "maxcnt"}, rows)
        Return x.Source
    End Function

    ''' <summary>Waits for the list of the form that shows, and gives its rows as "rank|class|text|count".</summary>
    Private Shared Function TopClassRows(ByRef frm As TopIpcClasses.FormTopIpc) As String()
        ' Waits for a visible list form and hands it back through `ByRef` so the caller can
        ' dispose it. It then waits until the list is visible and `lblLoading` is hidden, so the
        ' rows are read only after the fill.
        InternServer.WaitFor(Function() Application.OpenForms.OfType(Of TopIpcClasses.FormTopIpc).Any(Function(f) f.Visible))
        Dim shown As TopIpcClasses.FormTopIpc = Application.OpenForms.OfType(Of TopIpcClasses.FormTopIpc).First(Function(f) f.Visible)
        frm = shown
        Dim lst As SipExtendedView = InternServer.Find(Of SipExtendedView)(shown, "lstTopIpc")
        InternServer.WaitFor(Function() lst.Visible AndAlso Not InternServer.Find(Of Control)(shown, "lblLoading").Visible)
        Return lst.RowsOrg.Cast(Of DataGridViewRow).Select(
            Function(r) String.Join("|", {r.Cells(0).Value, r.Cells(1).Value, r.Cells(2).Value, r.Cells(3).Value})).ToArray()
    End Function

    <Fact>
    Public Sub TopIpcListIsBuiltAndAddedToTheSearch()
        ' The class codes and texts in the expected rows (`A01B 5/02` for 100005, `A01B 5/00` for
        ' 100004) depend on this data file.
        CreateIpcDataFile()
        Dim svr As InternServer = InternServer.Register(
            Function(procNo, req) ClsReply({100004, 25, 200}, {100005, 60, 200}),
            CInt(ServerObject.Type.AnlTopIpcNew))
        Dim itf As New TopIpcClasses.Itf(Nothing, Anna)
        Dim added() As Long = Nothing
        AddHandler itf.AddToSearch, Sub(lst, ecla, cpc, ico, ipc, smart) added = lst

        itf.CreateIpcLst(55, 100)
        Dim frm As TopIpcClasses.FormTopIpc = Nothing
        Dim rows() As String = TopClassRows(frm)
        Try
            Dim req As Manager = Par(svr.Requests.Single())
            Assert.Equal(55, req.ValNum("svrtabid"))
            Assert.Equal(7, req.ValNum("usrid"))
            Assert.Equal(0, req.ValNum("action"))
            ' `range` takes the second argument of `CreateIpcLst`.
            Assert.Equal(100, req.ValNum("range"))
            ' by count; the rank is the server's order; the text without its code
            Assert.Equal({"2|A01B 5/02| Ploughs with discs|60", "1|A01B 5/00| Ploughs with rolling non-driven tools|25"}, rows)
            Assert.True(itf.IpcIsVisible)

            Dim lst As SipExtendedView = InternServer.Find(Of SipExtendedView)(frm, "lstTopIpc")
            ' The search event receives class ids, so the selection is given as key 100005 rather
            ' than as a row.
            lst.SelectedKeys = New ArrayList From {100005}
            InternServer.ClickControl(InternServer.Find(Of Control)(frm, "cmdLstAddToSearch"))
            Assert.Equal(New Long() {100005}, added)
        Finally
            frm.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' The CPC list names the patents without a CPC class (id 0); a class the classification data
    ''' lacks keeps its id as its code and has no text.
    ''' </summary>
    <Fact>
    Public Sub UnclassifiedAndUnknownClassesAreListedByTheirId()
        CreateIpcDataFile()
        Dim svr As InternServer = InternServer.Register(
            Function(procNo, req)
                ' The CPC list sends action 1 and the IPC list action 0, so one handler can give
                ' each list its own reply.
                If Par(req).ValNum("action") = 1 Then Return ClsReply({0, 5, 100}, {100005, 20, 100})
                Return ClsReply({999999, 3, 100})
            End Function, CInt(ServerObject.Type.AnlTopIpcNew))
        Dim itf As New TopIpcClasses.Itf(Nothing, Anna)
        Dim frm As TopIpcClasses.FormTopIpc = Nothing

        itf.CreateCpcLst(55, 100)
        Try
            Assert.Equal({"2|A01B 5/02|Ploughs with discs|20", "1|0|Patents with no Cpc-Classification|5"}, TopClassRows(frm))
        Finally
            frm.Dispose()
        End Try

        itf.CreateIpcLst(55, 100)
        Try
            ' An id missing from the data file is shown as its own number, with an empty text.
            Assert.Equal({"1|999999||3"}, TopClassRows(frm))
        Finally
            frm.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' The percentage that each row's bar holds is its own class's share, also where the server
    ''' does not list the classes by count, in the IPC and in the CPC list.
    ''' </summary>
    <Fact>
    Public Sub EachRowKeepsItsOwnPercentageAfterTheSort()
        CreateIpcDataFile()
        InternServer.Register(Function(procNo, req) ClsReply({100004, 25, 200}, {100005, 60, 200}),
                              CInt(ServerObject.Type.AnlTopIpcNew))
        Dim itf As New TopIpcClasses.Itf(Nothing, Anna)
        Dim frm As TopIpcClasses.FormTopIpc = Nothing
        ' The same reply is used for both lists, so the IPC and the CPC path must give identical
        ' rows.
        For Each isCpc As Boolean In {False, True}
            If isCpc Then itf.CreateCpcLst(55, 100) Else itf.CreateIpcLst(55, 100)
            TopClassRows(frm)
            Try
                Dim rows() As DataGridViewRow = InternServer.Find(Of SipExtendedView)(frm, "lstTopIpc").RowsOrg.Cast(Of DataGridViewRow).ToArray()
                Assert.Equal({"A01B 5/02", "A01B 5/00"}, rows.Select(Function(r) CStr(r.Cells(1).Value)))
                ' 60 / 200 * 100 = 30 and 25 / 200 * 100 = 12.5. The reply lists 100004 first, so
                ' the percentages must move with their rows when the sort puts 100005 first.
                Assert.Equal({30.0, 12.5}, rows.Select(Function(r) CDbl(r.Cells(4).Value)))
            Finally
                frm.Dispose()
            End Try
        Next
    End Sub

#End Region

End Class
