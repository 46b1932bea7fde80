Imports System.IO
Imports System.Text.RegularExpressions
Imports QualeVo.Common

''' <summary>
''' The image download COM server (036) driven as its host drives it: document lists downloaded
''' from the image server's stand-in into the file cache, the "Image Download" window and its
''' menus, the cache queries, the patent number parser, and the error paths.
''' </summary>
Public Class QualeVoTests
    Implements IClassFixture(Of HostFixture)

    Private ReadOnly h As HostFixture

    Public Sub New(ByVal fixture As HostFixture)
        h = fixture
    End Sub

    Private Function Window() As Form
        Return Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Controls.Find("lvPatents", True).Length > 0)
    End Function

    Private Function MenuItem(ByVal button As String, ByVal item As String) As ToolStripMenuItem
        Dim bar As ToolStrip = CType(Window().Controls.Find("ToolStrip1", True)(0), ToolStrip)
        Return CType(CType(bar.Items(button), ToolStripDropDownItem).DropDownItems(item), ToolStripMenuItem)
    End Function

    Private Sub ClickMenu(ByVal button As String, ByVal item As String)
        h.Host(Sub() MenuItem(button, item).PerformClick())
    End Sub

    ''' <summary>Sets a check item of the View menu by clicking it; its start value comes from the options.</summary>
    Private Sub SetViewOption(ByVal item As String, ByVal value As Boolean)
        If h.Host(Function() MenuItem("menView", item).Checked) <> value Then ClickMenu("menView", item)
        Assert.Equal(value, h.Host(Function() MenuItem("menView", item).Checked))
    End Sub

    Private Function ListRows() As List(Of String)
        Return h.Host(Function()
                          Dim lv As ListView = CType(Window().Controls.Find("lvPatents", True)(0), ListView)
                          Return lv.Items.Cast(Of ListViewItem).Select(Function(i) (i.SubItems(0).Text & i.SubItems(1).Text).Replace(" ", "")).ToList()
                      End Function)
    End Function

    Private Function Done(ByVal doc As String) As Boolean
        Return h.EventCount("doc " & doc & " 7") > 0
    End Function

    <Fact>
    Public Sub DownloadedListFillsTheCacheAndTheWindowShowsProgress()
        h.Host(Sub() h.Com.startDwnld(HostFixture.DocList("EP 1000001 A1", "EP 1000002 B1")))
        Assert.True(HostFixture.WaitFor(Function() Done("EP1000001A1") AndAlso Done("EP1000002B1")))

        Assert.Equal(3, Directory.GetFiles(h.CacheFolder, "EP1000001-A1-*.tif").Length)
        Assert.Equal(2, Directory.GetFiles(h.CacheFolder, "EP1000002-B1-*.tif").Length)
        Assert.Equal(1, h.EventCount("page EP1000001A1 3/3"))
        Assert.True(HostFixture.WaitFor(Function() Not h.Host(Function() h.Com.isWorking())))

        ' the window: shown, the progress bar full, all documents of the list counted as loaded
        Assert.True(h.Host(Function() h.Com.formVisible()))
        Dim frm As Form = Window()
        Dim prg As ProgressBar = CType(frm.Controls.Find("prgAllDocs", True)(0), ProgressBar)
        Assert.Equal(prg.Maximum, h.Host(Function() prg.Value))
        Dim status As StatusStrip = CType(frm.Controls.Find("StatusStrip1", True)(0), StatusStrip)
        Dim m As Match = Regex.Match(h.Host(Function() status.Items("lblDcs").Text), "(\d+)/(\d+)$")
        Assert.True(m.Success)
        Assert.Equal(m.Groups(2).Value, m.Groups(1).Value)
    End Sub

    <Fact>
    Public Sub CacheStatusAndPageQueries()
        h.Host(Sub() h.Com.startDwnldWithoutForm(HostFixture.DocList("EP 1000003 A1")))
        Assert.True(HostFixture.WaitFor(Function() Done("EP1000003A1")))

        Dim c As QualeVo.ComInterface = h.Com
        Assert.Equal(1, h.Host(Function() c.getCachestatus()))
        Assert.Equal(7, h.Host(Function() c.getLcDocStatus("EP", "1000003", "A1")))

        Dim pgCnt, bib, dsc, clm, fig, rep As Integer
        Assert.True(h.Host(Function() c.getCachedDocInfo("EP", "1000003", "A1", pgCnt, bib, dsc, clm, fig, rep)))
        Assert.Equal({4, 1, 2, 2, 3, 4}, {pgCnt, bib, dsc, clm, fig, rep})

        ' the kind code found among those the parser knows for EP
        Dim kd As String = ""
        Assert.True(h.Host(Function() c.getCachedDocInfoWithoutKd("EP", "1000003", kd, pgCnt, bib, dsc, clm, fig, rep)))
        Assert.Equal("A1", kd)

        ' the file cache keeps each page as a file that the host reads; it hands no page back
        Using img As Image = Image.FromFile(Path.Combine(h.CacheFolder, "EP1000003-A1-2.tif"))
            Assert.Equal(New Size(210, 297), img.Size)
        End Using
        Dim data() As Byte = Nothing
        Dim rot, zoom As Integer
        Assert.False(h.Host(Function() c.getCachedPage("EP", "1000003", "A1", 2, 0, data, rot, zoom)))

        ' a page missing from the cache: getPage answers False and, with auto-load set, has it loaded
        File.Delete(Path.Combine(h.CacheFolder, "EP1000003-A1-4.tif"))
        Assert.Equal(3, h.Host(Function() c.getLcDocStatus("EP", "1000003", "A1")))
        h.Host(Sub() c.setFlags(QualeVo.ComInterface.eFlags.OM_AUTOLOAD))
        Try
            Assert.False(h.Host(Function() c.getPage("EP", "1000003", "A1", 4, 0, data, rot, zoom)))
            Assert.True(HostFixture.WaitFor(Function() File.Exists(Path.Combine(h.CacheFolder, "EP1000003-A1-4.tif")), 20))
        Finally
            h.Host(Sub() c.unsetFlags(QualeVo.ComInterface.eFlags.OM_AUTOLOAD))
        End Try

        Assert.Equal(0, h.Host(Function() c.deleteDocument("EP", "1000003", "A1")))
        Assert.Equal(10, h.Host(Function() c.getLcDocStatus("EP", "1000003", "A1")))
        Assert.Empty(Directory.GetFiles(h.CacheFolder, "EP1000003-A1*"))
    End Sub

    <Fact>
    Public Sub PatListParserReadsFreeText()
        Dim p As New PatListParser(PatListParser.eOpMode.NB_PARSE)
        Dim docs As List(Of String) = p.parseList("EP 1 000 001 A1, US 5 123 204 B1;" & vbCrLf & "WO 98/12345 A1" & vbCrLf & "de 0019511833 c") _
            .Select(Function(d) d.cc & "|" & d.docno & "|" & d.kd).ToList()
        Assert.Equal({"EP|1000001|A1", "US|5123204|B1", "WO|9812345|A1", "DE|19511833|C"}, docs)

        ' without a kind code: every kind the table knows for the country
        Dim kinds As List(Of String) = New PatListParser(PatListParser.eOpMode.KD_EXTEND).parseList("EP 1000001").Select(Function(d) d.kd).ToList()
        Assert.Contains("A1", kinds)
        Assert.Contains("B1", kinds)

        ' no country code, and a kind code required but missing
        Assert.Throws(Of ParseException)(Function() p.parseList("1000001 A1"))
        Assert.Throws(Of ParseException)(Function() New PatListParser(PatListParser.eOpMode.KD_REQUIRED).parseList("EP 1000001"))
    End Sub

    <Fact>
    Public Sub PauseContinueCancelAndRemoveFromTheWindow()
        Dim first As String() = Enumerable.Range(1, 6).Select(Function(i) "DE " & (2000000 + i) & " A1").ToArray()
        Dim second As String() = Enumerable.Range(7, 6).Select(Function(i) "DE " & (2000000 + i) & " A1").ToArray()
        Dim key As Func(Of String, String) = Function(d) d.Replace(" ", "")

        h.Host(Sub() h.Com.startDwnld(HostFixture.DocList(first)))
        Assert.True(HostFixture.WaitFor(Function() first.Any(Function(d) Done(key(d)))))
        ClickMenu("menControl", "menPause")
        Threading.Thread.Sleep(2000)
        Assert.False(first.All(Function(d) Done(key(d))))
        ClickMenu("menControl", "menContinue")
        Assert.True(HostFixture.WaitFor(Function() first.All(Function(d) Done(key(d)))))

        SetViewOption("menAutoRemCanceled", False)
        h.Host(Sub() h.Com.startDwnld(HostFixture.DocList(second)))
        Assert.True(HostFixture.WaitFor(Function() second.Any(Function(d) Done(key(d)))))
        ClickMenu("menControl", "menStop")
        Assert.True(HostFixture.WaitFor(Function() Not h.Host(Function() h.Com.isWorking())))
        Dim canceled As List(Of String) = second.Select(key).Where(Function(d) Not Done(d)).ToList()
        Assert.NotEmpty(canceled)

        ' canceled documents stay listed until removed through the list's context menu (right-click, Remove)
        Assert.True(HostFixture.WaitFor(Function() canceled.All(Function(d) ListRows().Contains(d)), 10))
        h.Host(Sub()
                   Dim lv As ListView = CType(Window().Controls.Find("lvPatents", True)(0), ListView)
                   Dim r As Rectangle = lv.Items.Cast(Of ListViewItem).First(Function(i) (i.SubItems(0).Text & i.SubItems(1).Text).Replace(" ", "") = canceled(0)).Bounds
                   GetType(Control).GetMethod("OnMouseUp", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance) _
                       .Invoke(lv, New Object() {New MouseEventArgs(MouseButtons.Right, 1, r.X + 5, r.Y + r.Height \ 2, 0)})
                   Dim cm As ContextMenuStrip = lv.ContextMenuStrip
                   ' a canceled row is no longer loading: it can be retried, not paused
                   Assert.Null(cm.Items("cmItemPause"))
                   Assert.NotNull(cm.Items("cmItemReload"))
                   GetType(ToolStrip).GetMethod("OnItemClicked", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance) _
                       .Invoke(cm, New Object() {New ToolStripItemClickedEventArgs(cm.Items("cmItemRemove"))})
               End Sub)
        Assert.True(HostFixture.WaitFor(Function() Not ListRows().Contains(canceled(0)), 10))
        Assert.Contains(canceled.Last(), ListRows())
    End Sub

    <Fact>
    Public Sub UnknownDocumentAndUnreachableServerFailAndRetryLoads()
        ' a document the server does not have: status 1001 (not found), nothing cached
        h.Host(Sub() h.Com.startDwnldWithoutForm(HostFixture.DocList("EP 9999999 A1")))
        Assert.True(HostFixture.WaitFor(Function() h.EventCount("doc EP9999999A1 1001") > 0))
        Assert.Empty(Directory.GetFiles(h.CacheFolder, "EP9999999*"))

        ' the server not reachable: the document fails and, with failed ones kept in the list,
        ' Retry loads it once the server is back
        h.Host(Sub() h.Com.showForm())
        SetViewOption("menAutoRemFailed", False)
        h.Server.Stop()
        Try
            h.Host(Sub() h.Com.startDwnld(HostFixture.DocList("EP 1000004 A1")))
            Assert.True(HostFixture.WaitFor(Function() h.EventCount("doc EP1000004A1 1001") > 0))
            Assert.True(HostFixture.WaitFor(Function() ListRows().Contains("EP1000004A1"), 10))
        Finally
            h.StartServer()
        End Try
        ' Retry once the failed load has ended, so the retry does not meet the failure's own list updates
        Assert.True(HostFixture.WaitFor(Function() Not h.Host(Function() h.Com.isWorking())))
        ClickMenu("menRetry", "menRetryFailed")
        Assert.True(HostFixture.WaitFor(Function() Done("EP1000004A1")))
        Assert.Equal(2, Directory.GetFiles(h.CacheFolder, "EP1000004-A1-*.tif").Length)
    End Sub

End Class
