Imports System.Windows.Forms.DataVisualization.Charting
Imports IxsaLix.Controls
Imports IxsaLix.Data.Database
Imports IxsaLix.Types.Analyse

''' <summary>
''' 011's charts as 034 opens them through ChartCreator.Itf: drawn from the server's analysis
''' reply, drilled down by a double click on a point, the top classes picked and charted, the
''' countries named from the local CountryCode table (Const.db beside the program).
''' </summary>
Public Class ChartTests

    Private Shared ReadOnly Anna As New IxsaLix.Types.User(7, "anna")

    ''' <summary>Segments per year as the server lists them (RN/topSegm): name, id, year, count.</summary>
    Private Const SegmentReply As String =
        "<RN><topSegm><s><n>Valves</n><id>8</id><y>2010</y><c>1</c></s><s><n>Valves</n><id>8</id><y>2011</y><c>2</c></s></topSegm>" &
        "<topSegm><s><n>Pumps</n><id>7</id><y>2010</y><c>3</c></s><s><n>Pumps</n><id>7</id><y>2011</y><c>4</c></s></topSegm></RN>"

    ''' <summary>Countries per year (RN/years, one per year): country id, count.</summary>
    Private Shared Function CountryReply(ByVal ParamArray years As Integer()()) As String
        Dim sb As New Text.StringBuilder("<RN>")
        For Each y As Integer() In years
            sb.Append("<years>")
            For i As Integer = 0 To y.Length - 1 Step 2
                sb.Append("<cc><id>" & y(i) & "</id><cnt>" & y(i + 1) & "</cnt></cc>")
            Next
            sb.Append("</years>")
        Next
        Return sb.Append("</RN>").ToString()
    End Function

    Private Shared Sub WaitFor(ByVal cond As Func(Of Boolean))
        Dim until As Date = Date.Now.AddSeconds(20)
        While Not cond() AndAlso Date.Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        End While
        Assert.True(cond(), "timed out")
    End Sub

    Private Shared Function Find(Of T As Control)(ByVal parent As Control, ByVal name As String) As T
        Return CType(parent.Controls.Find(name, True)(0), T)
    End Function

    Private Shared Function Charts() As Global.ChartCreator.ChartForm()
        Return Application.OpenForms.OfType(Of Global.ChartCreator.ChartForm).ToArray()
    End Function

    ''' <summary>Each series as "name:y;y;...".</summary>
    Private Shared Function Values(ByVal chrt As Chart) As String()
        Return chrt.Series.Select(Function(s) s.Name & ":" & String.Join(";", s.Points.Select(Function(p) p.YValues(0)))).ToArray()
    End Function

    ''' <summary>Double-clicks the drawn point of a series, found where the chart's HitTest finds it.</summary>
    Private Shared Sub DoubleClickPoint(ByVal chrt As Chart, ByVal series As String, ByVal index As Integer)
        Application.DoEvents()
        For x As Integer = 0 To chrt.Width - 1 Step 3
            For y As Integer = 0 To chrt.Height - 1 Step 3
                Dim hit As HitTestResult = chrt.HitTest(x, y)
                If hit.ChartElementType = ChartElementType.DataPoint AndAlso hit.Series.Name = series AndAlso hit.PointIndex = index Then
                    GetType(Control).GetMethod("OnDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(
                        chrt, New Object() {New MouseEventArgs(MouseButtons.Left, 2, x, y, 0)})
                    Return
                End If
            Next
        Next
        Assert.Fail("point " & series & "/" & index & " not drawn")
    End Sub

    <Fact>
    Public Sub SegmentsPerYearAreChartedAndDrilledDownToASegmentAndYear()
        Dim itf As New Global.ChartCreator.Itf(Nothing, Anna)
        Dim drilled As String = ""
        AddHandler itf.SegmentPerYear, Sub(segmId, year) drilled = segmId & "/" & year

        itf.CreateSegAnl(SegmentReply, AnalyseDate.ApplicationDate)
        Dim frm As Global.ChartCreator.ChartForm = Charts().Single()
        Try
            WaitFor(Function() frm.Visible)
            ' largest total first, counts run up over the years
            Assert.Equal({"Pumps:3;7", "Valves:1;3"}, Values(frm.Chart))
            Assert.Equal({"2010", "2011"}, frm.Chart.ChartAreas(0).AxisX.CustomLabels.Select(Function(l) l.Text).ToArray())

            DoubleClickPoint(frm.Chart, "Valves", 1)
            Assert.Equal("8/2011", drilled)
        Finally
            frm.Close()
        End Try
    End Sub

    ''' <summary>
    ''' The countries of the reply are named from the CountryCode table; only the selected ones are
    ''' charted, and a click gives the country's id and the year.
    ''' </summary>
    <Fact>
    Public Sub CountriesPerYearAreNamedFromTheCountryCodeTableAndDrilledDown()
        Dim itf As New Global.ChartCreator.Itf(Nothing, Anna)
        Dim drilled As String = ""
        AddHandler itf.CcPerYear, Sub(ccId, year, svrTabId) drilled = ccId & "/" & year & "/" & svrTabId

        ' Germany (7) and United States (21) in 2019 and 2020
        itf.CreateCcPerYearAnl(CountryReply({7, 3, 21, 5}, {7, 4, 21, 3}), 2019, 2020, New List(Of String) From {"United States"}, 55,
                               CountryAnalise.Ipr, False, AnalyseDate.ApplicationDate)
        Dim frm As Global.ChartCreator.ChartForm = Charts().Single()
        Try
            Assert.Equal({"United States:5;3"}, Values(frm.Chart))
            DoubleClickPoint(frm.Chart, "United States", 0)
            Assert.Equal("21/2019/55", drilled)
        Finally
            frm.Close()
        End Try
    End Sub

    ''' <summary>A second evaluation on the same Itf charts its own reply only, not the first one's counts again.</summary>
    <Fact>
    Public Sub ASecondEvaluationChartsOnlyItsOwnCounts()
        Const reply As String = "<RN><topEv><e><c>3</c><y>2010</y><n>A</n></e><e><c>4</c><y>2011</y><n>A</n></e></topEv></RN>"
        Dim itf As New Global.ChartCreator.Itf(Nothing, Anna)
        itf.CreateTopEval(reply, 55, False, AnalyseDate.ApplicationDate)
        Charts().Single().Close()
        itf.CreateTopEval(reply, 55, False, AnalyseDate.ApplicationDate)
        Dim frm As Global.ChartCreator.ChartForm = Charts().Single()
        Try
            Assert.Equal({"Evaluation:7"}, Values(frm.Chart))
        Finally
            frm.Close()
        End Try
    End Sub

#Region "Top classes"

    ''' <summary>
    ''' The top IPC classes of the server's reply are listed in its order with their names; the
    ''' ticked ones are charted.
    ''' </summary>
    <Fact>
    Public Sub TopIpcClassesAreListedAndTheTickedOnesCharted()
        CreateIpcDataFile()
        Dim itf As New Global.ChartCreator.Itf(Nothing, Anna)
        itf.CreateTopIpc(Anna, 55, New List(Of ClassEty) From {New ClassEty With {.IpcId = 100005, .Cnt = 60}, New ClassEty With {.IpcId = 100004, .Cnt = 25}}, False, True, Nothing)

        WaitFor(Function() Application.OpenForms.OfType(Of Global.ChartCreator.Classification.FormTopClass).Any(Function(f) f.Visible))
        Dim frm As Global.ChartCreator.Classification.FormTopClass = Application.OpenForms.OfType(Of Global.ChartCreator.Classification.FormTopClass).Single()
        Dim lst As SipExtendedView = Find(Of SipExtendedView)(frm, "lstClass")
        Try
            WaitFor(Function() lst.Visible AndAlso Not Find(Of Control)(frm, "lblLoading").Visible)
            Dim rows As String() = lst.RowsOrg.Cast(Of DataGridViewRow).Select(
                Function(r) String.Join("|", {r.Cells(1).Value, r.Cells(2).Value, CStr(r.Cells(3).Value).Trim(), r.Cells(4).Value})).ToArray()
            Assert.Equal({"1|A01B 5/02|Ploughs with discs|60", "2|A01B 5/00|Ploughs with rolling non-driven tools|25"}, rows)

            lst.RowsOrg(1).Cells(0).Value = True
            GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(
                Find(Of Control)(frm, "cmdOk"), New Object() {New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)})
            Dim chrt As Global.ChartCreator.ChartForm = Charts().Single()
            Try
                Assert.Equal({"IPC:25"}, Values(chrt.Chart))
                Assert.Equal({"A01B 5/00"}, chrt.Chart.ChartAreas(0).AxisX.CustomLabels.Select(Function(l) l.Text).ToArray())
            Finally
                chrt.Close()
            End Try
        Finally
            frm.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Apply, clicked as soon as the first rows show and the button takes a click, reloads the list
    ''' once, from the server's new reply, without a second fill running into the first.
    ''' </summary>
    <Fact>
    Public Sub ApplyWhileTheListFillsReloadsItOnce()
        CreateIpcDataFile()
        Dim reply As New IxsaLix.Data.XML.Manager
        InternServer.AddTable(reply, "topcls", {"clsid", "cnt", "maxcnt"}, New Object() {"100004", "25", "25"})
        Dim svr As InternServer = InternServer.Register(Function(p, req) reply.Source, SipServerComm.ServerObject.Type.AnlTopIpcNew)
        Dim itf As New Global.ChartCreator.Itf(Nothing, Anna)
        itf.CreateTopIpc(Anna, 55, Enumerable.Range(1, 300).Select(Function(i) New ClassEty With {.IpcId = i, .Cnt = 1}).ToList(), False, True, Nothing)

        WaitFor(Function() Application.OpenForms.OfType(Of Global.ChartCreator.Classification.FormTopClass).Any(Function(f) f.Visible))
        Dim frm As Global.ChartCreator.Classification.FormTopClass = Application.OpenForms.OfType(Of Global.ChartCreator.Classification.FormTopClass).Single()
        Dim lst As SipExtendedView = Find(Of SipExtendedView)(frm, "lstClass")
        Dim apply As Control = Find(Of Control)(frm, "cmdChange")
        Dim tm As New Timer With {.Interval = 1}
        AddHandler tm.Tick, Sub()
                                If lst.RowsOrg.Count > 0 AndAlso apply.Enabled Then
                                    tm.Stop()
                                    InternServer.ClickControl(apply)
                                End If
                            End Sub
        tm.Start()
        Try
            WaitFor(Function() svr.Requests.Count = 1 AndAlso lst.Visible AndAlso Not Find(Of Control)(frm, "lblLoading").Visible)
            Assert.Equal(5, lst.Columns.Count)
            Assert.Equal({"1|A01B 5/00|25"}, lst.RowsOrg.Cast(Of DataGridViewRow).Select(
                         Function(r) String.Join("|", {r.Cells(1).Value, r.Cells(2).Value, r.Cells(4).Value})).ToArray())
        Finally
            tm.Stop()
            frm.Close()
        End Try
    End Sub

#End Region

#Region "Error paths"

    ''' <summary>
    ''' An empty country selection opens no chart; a segment reply without segments opens an empty
    ''' chart; a country the CountryCode table lacks has no name, so no selection can chart it.
    ''' </summary>
    <Fact>
    Public Sub EmptyRepliesAndUnknownCountriesChartNothing()
        Dim itf As New Global.ChartCreator.Itf(Nothing, Anna)
        itf.CreateCcPerYearAnl(CountryReply({7, 3}), 2019, 2019, New List(Of String), 55, CountryAnalise.Ipr, False, AnalyseDate.ApplicationDate)
        Assert.Empty(Charts())

        itf.CreateSegAnl("<RN/>", AnalyseDate.ApplicationDate)
        Dim frm As Global.ChartCreator.ChartForm = Charts().Single()
        Try
            Assert.Empty(frm.Chart.Series)
        Finally
            frm.Close()
        End Try

        ' 999 is no country of the table
        itf.CreateCcPerYearAnl(CountryReply({999, 9, 7, 3}), 2019, 2019, New List(Of String) From {"Germany"}, 55, CountryAnalise.Ipr, False, AnalyseDate.ApplicationDate)
        frm = Charts().Single()
        Try
            Assert.Equal({"Germany:3"}, Values(frm.Chart))
        Finally
            frm.Close()
        End Try
    End Sub

#End Region

End Class
