Imports IxsaLix.Controls
Imports IxsaLix.Data.XML
Imports IxsaLix.Types.Analyse
Imports SipServerComm

''' <summary>
''' The graphical analyses (034, and the applicants per year that stand in 047): the list drawn from
''' the server's reply, the chart (011) of the ticked rows, and their Excel export (022).
''' </summary>
Public Class AnalysisTests

    ''' <summary>
    ''' Shared test user; its id 7 is the value the countries request must carry as usrid.
    ''' </summary>
    Private Shared ReadOnly Anna As New IxsaLix.Types.User(7, "anna")

    ''' <summary>
    ''' Fallback reply for every request that no test-specific branch matches: two applicants, ids
    ''' 11 and 12, with counts 3 and 6 and the same maxcnt of 9. The applicants list in the per-year
    ''' test shows them by count, so the row with 6 comes first.
    ''' </summary>
    Private Shared Function TopAppReply() As String
        Return "<RN><topapp>" &
               "<topapp><atid>11</atid><nme>ACME</nme><cnt>3</cnt><maxcnt>9</maxcnt></topapp>" &
               "<topapp><atid>12</atid><nme>Umbrella</nme><cnt>6</cnt><maxcnt>9</maxcnt></topapp>" &
               "</topapp></RN>"
    End Function

    ''' <summary>Applicants per year: one element per applicant, one child per year (name, id, year, count).</summary>
    Private Shared Function AppPerYearReply() As String
        ' One applicant, id 11, with count 2 in 2019 and 1 in 2020; their sum of 3 is the ALL cell
        ' the export must write.
        Return "<RN><app>" &
               "<y><nme>ACME</nme><atid>11</atid><year>2019</year><cnt>2</cnt></y>" &
               "<y><nme>ACME</nme><atid>11</atid><year>2020</year><cnt>1</cnt></y>" &
               "</app></RN>"
    End Function

    ''' <summary>Countries per year 2019 and 2020: Germany (7) 3 and 4, United States (21) 5 and 3.</summary>
    Private Shared Function CcPerYearReply() As String
        ' Each years element is one year, taken in order from the start year, and each c child
        ' holds a country id and its count. Summed, id 7 gives 3+4=7 and id 21 gives 5+3=8, so the
        ' list names United States before Germany.
        Return "<RN>" &
               "<years><c><id>7</id><cnt>3</cnt></c><c><id>21</id><cnt>5</cnt></c></years>" &
               "<years><c><id>7</id><cnt>4</cnt></c><c><id>21</id><cnt>3</cnt></c></years>" &
               "</RN>"
    End Function

    ''' <summary>
    ''' The analyses read the owner, user and result set that the top applicants' Itf (047) keeps;
    ''' the client opens that list first.
    ''' </summary>
    Private Shared Sub OpenTopApplicants()
        ' Table 55 is the svrtabid that the analysis requests later carry. The open forms are
        ' copied with ToArray before closing because closing a form removes it from
        ' Application.OpenForms.
        Call New TopApplicants.Itf(Nothing).start(Anna, 55, False)
        For Each f As Form In Application.OpenForms.OfType(Of TopApplicants.FormTopAppAutoClass).ToArray()
            f.Close()
        Next
    End Sub

    ''' <summary>
    ''' Joins the chosen column values of each row in RowsOrg with "|", giving one string per row in
    ''' list order, so a whole list is checked with one Equal.
    ''' </summary>
    Private Shared Function Rows(ByVal lst As SipExtendedView, ByVal ParamArray cols() As Integer) As String()
        Return lst.RowsOrg.Cast(Of DataGridViewRow).Select(
            Function(r) String.Join("|", cols.Select(Function(c) r.Cells(c).Value))).ToArray()
    End Function

    ''' <summary>
    ''' Puts a tick in column 0 of the row whose name column matches. Single throws when no row or
    ''' several rows match, so a missing or doubled name fails here.
    ''' </summary>
    Private Shared Sub Tick(ByVal lst As SipExtendedView, ByVal nameCol As Integer, ByVal name As String)
        lst.RowsOrg.Cast(Of DataGridViewRow).Single(Function(r) CStr(r.Cells(nameCol).Value) = name).Cells(0).Value = True
    End Sub

    ''' <summary>
    ''' Takes the most recently opened chart form, which is the one just opened by OK, and returns
    ''' its series names, one per charted row.
    ''' </summary>
    Private Shared Function ChartSeries() As String()
        Dim chrt As ChartCreator.ChartForm = Application.OpenForms.OfType(Of ChartCreator.ChartForm).Last()
        Return chrt.Chart.Series.Select(Function(s) s.Name).ToArray()
    End Function

    ''' <summary>
    ''' Breadth-first search over the form's menu strips. Each level is checked for the name, then
    ''' only the drop-down items of menu items form the next level. ToList materialises each level
    ''' so the lazy query does not grow with every pass. Returns Nothing when no level holds the
    ''' name.
    ''' </summary>
    Private Shared Function MenuItem(ByVal frm As Form, ByVal name As String) As ToolStripMenuItem
        Dim items As IEnumerable(Of ToolStripItem) = frm.Controls.OfType(Of MenuStrip).SelectMany(Function(m) m.Items.Cast(Of ToolStripItem))
        While items.Any()
            Dim found As ToolStripItem = items.FirstOrDefault(Function(i) i.Name = name)
            If found IsNot Nothing Then Return CType(found, ToolStripMenuItem)
            items = items.OfType(Of ToolStripMenuItem).SelectMany(Function(i) i.DropDownItems.Cast(Of ToolStripItem)).ToList()
        End While
        Return Nothing
    End Function

    ''' <summary>
    ''' Copies the form list first, since closing changes Application.OpenForms; the tests call it
    ''' last so no form is left over for the next test.
    ''' </summary>
    Private Shared Sub CloseAll()
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
            f.Close()
        Next
    End Sub

    <Fact>
    Public Sub CountriesPerYearAreListedChartedAndExported()
        ' The handler gets the request type and returns the countries reply only for AnlTopCc; the
        ' top-applicants request gets TopAppReply.
        Dim svr As InternServer = InternServer.Register(
            Function(p, req) If(p = ServerObject.Type.AnlTopCc, CcPerYearReply(), TopAppReply()),
            ServerObject.Type.AnlTopApp, ServerObject.Type.AnlTopCc)
        ' Must come before Start, because the analysis reads the state this list leaves behind.
        OpenTopApplicants()
        ' TempFile removes an earlier file, so ReadSheet can only see this run's export.
        Dim path As String = ExcelExportTests.TempFile("exports_countries.xlsx")
        Dim anl As New SIPGraphicalAnalyse.TopCountriesPerYear
        Try
            anl.Start(2019, 2020, CountryAnalise.eCC, False, AnalyseDate.Published, Nothing)

            ' Single asserts that Start sent exactly one countries request.
            Dim req As Manager = svr.RequestsFor(ServerObject.Type.AnlTopCc).Single()
            req.SetTable("par")
            ' Expected values: svrtabid 55 from OpenTopApplicants, usrid 7 from the user, and the
            ' 2019 to 2020 range from Start.
            Assert.Equal({"55", "7", "1", "2019", "2020"}, {"svrtabid", "usrid", "actionId", "startYear", "endYear"}.Select(Function(f) req.ValStr(f)))
            Dim frm As SIPGraphicalAnalyse.frmYearOverview = Application.OpenForms.OfType(Of SIPGraphicalAnalyse.frmYearOverview).Single()
            Dim lst As SipExtendedView = InternServer.Find(Of SipExtendedView)(frm, "lstTopCc")
            ' names from the local CountryCode table, totals over the years, highest first
            Assert.Equal({"United States|8", "Germany|7"}, Rows(lst, 1, 2))

            ' Only Germany is ticked, so the export and the chart must leave out United States.
            Tick(lst, 1, "Germany")
            ' The returned timer answers the save dialog that the button opens. It is stopped in
            ' Finally, so it cannot answer a later dialog.
            Dim tm As Timer = FileDialogs.SavingAs(path)
            Try
                InternServer.Find(Of Button)(frm, "btnExport").PerformClick()
            Finally
                tm.Stop()
            End Try
            ' Header row: an empty corner cell, the years, then ALL. Germany's row holds 3 and 4
            ' and their sum 7. A count of 2 shows the unticked row was not exported.
            Dim sheet As List(Of String()) = ExcelExportTests.ReadSheet(path)
            Assert.Equal({"", "2019", "2020", "ALL"}, sheet(0))
            Assert.Equal({"Germany", "3", "4", "7"}, sheet(1))
            Assert.Equal(2, sheet.Count)

            ' This form's OK button is cmdOk; the applicants form uses btnOk.
            InternServer.Find(Of Button)(frm, "cmdOk").PerformClick()
            Assert.Equal({"Germany"}, ChartSeries())

            ' the chart's own Excel export (022's ChartExport) writes the points it shows
            Dim chartPath As String = ExcelExportTests.TempFile("exports_chart.xlsx")
            ' The same variable now answers the chart export's own save dialog.
            tm = FileDialogs.SavingAs(chartPath)
            Try
                ' The export item is found by search because it can sit inside a drop-down rather
                ' than on the strip itself.
                MenuItem(Application.OpenForms.OfType(Of ChartCreator.ChartForm).Last(), "ExportToCSVToolStripMenuItem").PerformClick()
            Finally
                tm.Stop()
            End Try
            sheet = ExcelExportTests.ReadSheet(chartPath)
            Assert.Equal({"", "2019", "2020", "ALL"}, sheet(0))
            Assert.Equal({"Germany", "3", "4", "7"}, sheet(1))
        Finally
            CloseAll()
        End Try
    End Sub

    <Fact>
    Public Sub ApplicantsPerYearAreListedChartedAndExported()
        ' Only the per-year request gets the applicants-per-year reply; the top-applicants request
        ' gets TopAppReply as before.
        Dim svr As InternServer = InternServer.Register(
            Function(p, req) If(p = ServerObject.Type.AnlGraphAppPerYear, AppPerYearReply(), TopAppReply()),
            ServerObject.Type.AnlTopApp, ServerObject.Type.AnlGraphAppPerYear)
        OpenTopApplicants()
        Dim path As String = ExcelExportTests.TempFile("exports_applicants.xlsx")
        Dim anl As New TopApplicants.TopApplicantsPerYear
        Try
            anl.Start(2019, 2020, ApplicantAnalise.IsAtt, False, AnalyseDate.Published, Nothing)

            Dim frm As TopApplicants.ApplicantsOverviewForm = Application.OpenForms.OfType(Of TopApplicants.ApplicantsOverviewForm).Single()
            Dim lst As SipExtendedView = InternServer.Find(Of SipExtendedView)(frm, "lstTopApp")
            ' by count; the rank is the server's order
            Assert.Equal({"2|Umbrella|6", "1|ACME|3"}, Rows(lst, 1, 2, 3))

            ' The name is in column 2 here, not column 1 as in the countries list.
            Tick(lst, 2, "ACME")
            Dim tm As Timer = FileDialogs.SavingAs(path)
            Try
                InternServer.Find(Of Button)(frm, "btnExport").PerformClick()
            Finally
                tm.Stop()
            End Try
            ' Read after the export click: by then exactly one per-year request has been sent.
            Dim req As Manager = svr.RequestsFor(ServerObject.Type.AnlGraphAppPerYear).Single()
            req.SetTable("par")
            ' appCnt 1 matches the single ticked row, and the selApp table below carries that
            ' row's id, 11.
            Assert.Equal({"55", "0", "2019", "2020", "1"}, {"svrtabid", "action", "startYear", "endYear", "appCnt"}.Select(Function(f) req.ValStr(f)))
            req.SetTable("selApp")
            Assert.Equal("11", req.ValStr("atid"))
            Dim sheet As List(Of String()) = ExcelExportTests.ReadSheet(path)
            Assert.Equal({"", "2019", "2020", "ALL"}, sheet(0))
            ' The counts 2 and 1 come from the reply, and ALL is their sum, 3.
            Assert.Equal({"ACME", "2", "1", "3"}, sheet(1))

            InternServer.Find(Of Button)(frm, "btnOk").PerformClick()
            Assert.Equal({"ACME"}, ChartSeries())
        Finally
            CloseAll()
        End Try
    End Sub

    ''' <summary>
    ''' An empty reply is a server error: it is shown and no list opens.
    ''' </summary>
    <Fact>
    Public Sub AnEmptyReplyIsShownAsAServerError()
        ' The empty string is the reply that the analysis must treat as a server error.
        Dim reply As String = ""
        InternServer.Register(Function(p, req) If(p = ServerObject.Type.AnlTopCc, reply, TopAppReply()),
                              ServerObject.Type.AnlTopApp, ServerObject.Type.AnlTopCc)
        OpenTopApplicants()
        Dim shownText As String = Nothing
        ' Matches the program's dialog box, gathers every text in it through AllTexts, and closes
        ' it so that Start can return.
        Dim tm As Timer = InternServer.Answering(Function(f) TypeOf f Is IxsaLix.Forms.DialogBox,
                                                 Sub(d)
                                                     shownText = String.Join(" ", AllTexts(d))
                                                     d.Close()
                                                 End Sub)
        Try
            Call New SIPGraphicalAnalyse.TopCountriesPerYear().Start(2019, 2020, CountryAnalise.eCC, False, AnalyseDate.Published, Nothing)
        Finally
            tm.Stop()
        End Try
        Assert.Contains("Server Error in Analyse", shownText)
        ' The overview form may exist but be hidden; only a visible one would be a wrong result.
        Assert.Empty(Application.OpenForms.OfType(Of SIPGraphicalAnalyse.frmYearOverview).Where(Function(f) f.Visible))

        CloseAll()
    End Sub

    ''' <summary>
    ''' A year without countries in the middle of the range adds nothing to the totals; the years
    ''' after it still count.
    ''' </summary>
    <Fact>
    Public Sub AYearWithoutCountriesLeavesTheLaterYearsInTheTotals()
        ' Three years for 2019 to 2021, with the middle one empty. The totals are 3+4=7 for id 7
        ' and 0+2=2 for id 21, so Germany is listed first.
        InternServer.Register(
            Function(p, req) If(p = ServerObject.Type.AnlTopCc,
                "<RN><years><c><id>7</id><cnt>3</cnt></c><c><id>21</id><cnt>0</cnt></c></years><years></years>" &
                "<years><c><id>7</id><cnt>4</cnt></c><c><id>21</id><cnt>2</cnt></c></years></RN>", TopAppReply()),
            ServerObject.Type.AnlTopApp, ServerObject.Type.AnlTopCc)
        OpenTopApplicants()
        Try
            Call New SIPGraphicalAnalyse.TopCountriesPerYear().Start(2019, 2021, CountryAnalise.eCC, False, AnalyseDate.Published, Nothing)

            Dim frm As SIPGraphicalAnalyse.frmYearOverview = Application.OpenForms.OfType(Of SIPGraphicalAnalyse.frmYearOverview).Single()
            Assert.Equal({"Germany|7", "United States|2"}, Rows(InternServer.Find(Of SipExtendedView)(frm, "lstTopCc"), 1, 2))
        Finally
            CloseAll()
        End Try
    End Sub

    ''' <summary>
    ''' Depth-first: a control's own text comes first, then its children's texts, recursively.
    ''' </summary>
    Private Shared Function AllTexts(ByVal c As Control) As IEnumerable(Of String)
        Return {c.Text}.Concat(c.Controls.Cast(Of Control).SelectMany(Function(ch) AllTexts(ch)))
    End Function

End Class
