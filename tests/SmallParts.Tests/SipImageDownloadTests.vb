Imports SipImageDownload
Imports SIP.ImageServerInterface

''' <summary>
''' The PDF and figure download (035) from the image server (its stand-in on 127.0.0.1, reached
''' through the PatDownloadURL option) into the file cache.
''' </summary>
Public Class SipImageDownloadTests
    Implements IDisposable

    Private Shared ReadOnly Url As String = "http://127.0.0.1:18475/PatDownload"
    Private meServer As PatDownloadServer

    ''' <summary>
    ''' Mono's WCF leaves a transaction as Transaction.Current on a thread that opens a host or
    ''' makes a call, and SQLite connections opened on that thread later fail; so the test makes
    ''' those calls on a thread of their own.
    ''' </summary>
    Private Shared Function OnOwnThread(Of T)(ByVal f As Func(Of T)) As T
        Dim res As T = Nothing
        Dim err As Exception = Nothing
        Dim th As New Threading.Thread(Sub()
                                           Try
                                               res = f()
                                           Catch ex As Exception
                                               err = ex
                                           End Try
                                       End Sub)
        th.Start()
        th.Join()
        If err IsNot Nothing Then Throw err
        Return res
    End Function

    Public Sub New()
        meServer = OnOwnThread(Function() PatDownloadServer.Start(Url))
        ' 5 pages: bibliography 1, claims 2, description 3, figures 4-5
        meServer.AddDocument("EP", "1000001", "A1", 5, 0, 1, 0, 2, 3, 4)
        meServer.AddDocument("EP", "1000002", "B1", 5, 0, 1, 0, 2, 3, 4)
        ServerOptions.SetImageServerAddress(Url)
        ' the program's start creates the temp and image folders
        Dim tmp As New INavOptions.TempDirectory
        tmp.CreateDirectory()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        OnOwnThread(Function()
                        meServer.Stop()
                        Return True
                    End Function)
    End Sub

    Private Shared Sub WaitReady(ByVal dl As ImageDownload)
        Dim timeout As Date = Now.AddSeconds(60)
        While Not dl.Ready AndAlso Now < timeout
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        Assert.True(dl.Ready)
    End Sub

    <Fact>
    Public Sub PdfDownloadShowsProgressAndFillsTheCache()
        Dim pdfPath As String = IO.Path.Combine(IO.Path.GetTempPath(), "smallparts_ep1000001.pdf")
        If IO.File.Exists(pdfPath) Then IO.File.Delete(pdfPath)
        Dim dl As New ImageDownload("EP", "1000001", "A1")
        Dim windowShown As Boolean = False
        Dim pages As Integer = 0
        AddHandler dl.DocumentAvailable, Sub(ok) windowShown = Application.OpenForms.OfType(Of FormPDFProgress).Any(Function(f) f.Visible)
        AddHandler dl.PageLoaded, Sub(p, data) Threading.Interlocked.Increment(pages)

        dl.StartDownloadPDF(pdfPath, False)
        WaitReady(dl)

        Assert.False(dl.Failed)
        Assert.True(windowShown)
        Assert.Equal(5, pages)
        Assert.Equal("%PDF", Text.Encoding.ASCII.GetString(IO.File.ReadAllBytes(pdfPath), 0, 4))

        ' the pages are in the file cache; the figures are found there
        Dim doc As New Document("EP", "1000001", "A1")
        Assert.True(OnOwnThread(Function() doc.CheckAvailable("")))
        Assert.Equal(4, doc.Figure)
        Assert.Equal(2, doc.FigureCount)
        Assert.True(doc.AllFiguresComplete)
        Assert.Equal(210, FileCache.GetPageImage(doc, 5).Width)
        Assert.True(OnOwnThread(Function() doc.DownloadImage(4, Nothing)))
        Assert.False(FileCache.IsPageAvailable(New Document("EP", "1000002", "B1"), 1))
    End Sub

    <Fact>
    Public Sub UnknownDocumentAndCancelledDownloadGiveNoPdf()
        Dim pdfPath As String = IO.Path.Combine(IO.Path.GetTempPath(), "smallparts_none.pdf")
        If IO.File.Exists(pdfPath) Then IO.File.Delete(pdfPath)

        ' a document the server does not have
        Dim missing As New ImageDownload("EP", "9999999", "A1")
        Dim available As Boolean = True
        AddHandler missing.DocumentAvailable, Sub(ok) available = ok
        missing.StartDownloadPDF(pdfPath, False)
        WaitReady(missing)
        Assert.True(missing.Failed)
        Assert.False(available)

        ' the user cancels in the progress window as soon as the document is found
        Dim dl As New ImageDownload("EP", "1000002", "B1")
        Dim aborted As Boolean = False
        AddHandler dl.DocumentAbort, Sub(isCancel) aborted = isCancel
        AddHandler dl.DocumentAvailable, Sub(ok)
                                             Dim frm As FormPDFProgress = Application.OpenForms.OfType(Of FormPDFProgress).Last
                                             frm.Invoke(Sub() CType(frm.Controls("btnCancel"), Button).PerformClick())
                                         End Sub
        dl.StartDownloadPDF(pdfPath, False)
        WaitReady(dl)
        Assert.True(dl.Failed)
        Assert.True(aborted)
        Assert.False(IO.File.Exists(pdfPath))
        Assert.False(FileCache.IsPageAvailable(New Document("EP", "1000002", "B1"), 1))
    End Sub

End Class
