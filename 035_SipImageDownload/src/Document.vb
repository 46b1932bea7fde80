Option Explicit On

Imports System.ServiceModel
Imports SIP.ImageServerInterface
Imports PdfSharp.Pdf
Imports PdfSharp.Drawing

''' <summary>
''' Page loader of one document: asks the image server (ServerOptions.PatDownloadURL) for the
''' page count and the sections, loads pages through the FileCache and writes them to a PDF.
''' </summary>
Public Class Document
    Private meCC As String = ""
    Private meDocNo As String = ""
    Private meKD As String = ""
    Private meCount As Integer = 0
    Private meFigure As Integer = -1
    Private meSections As New List(Of Integer)
    Private mePatId As Integer = 0
    Private meClient As IPatDownload = Nothing

    Public Sub New(ByVal inCC As String, ByVal inDocNo As String, ByVal inKD As String)
        meCC = inCC
        meDocNo = inDocNo
        meKD = inKD
    End Sub

    Public ReadOnly Property CC() As String
        Get
            Return meCC
        End Get
    End Property

    Public ReadOnly Property DocNo() As String
        Get
            Return meDocNo
        End Get
    End Property

    Public ReadOnly Property KD() As String
        Get
            Return meKD
        End Get
    End Property

    ''' <summary>
    ''' Number of pages; 0 until CheckAvailable has found the document.
    ''' </summary>
    Public ReadOnly Property Count() As Integer
        Get
            Return meCount
        End Get
    End Property

    ''' <summary>
    ''' First page of the figures, -1 when the document has none.
    ''' </summary>
    Public ReadOnly Property Figure() As Integer
        Get
            Return meFigure
        End Get
    End Property

    Public ReadOnly Property FigureCount() As Integer
        Get
            If meFigure < 1 Then Return 0
            Return GetEndOfSection(meFigure) - meFigure + 1
        End Get
    End Property

    Public ReadOnly Property AllPagesComplete() As Boolean
        Get
            Return meCount > 0 AndAlso FileCache.PagesAvailable(Me, 1, meCount)
        End Get
    End Property

    Public ReadOnly Property AllFiguresComplete() As Boolean
        Get
            Return meFigure > 0 AndAlso FileCache.PagesAvailable(Me, meFigure, GetEndOfSection(meFigure))
        End Get
    End Property

    ''' <summary>
    ''' Asks the image server for the document. False when the server does not know it; on an
    ''' error outErr holds its message.
    ''' </summary>
    Public Function CheckAvailable(ByRef outErr As String) As Boolean
        Try
            Dim pgCount, rep, bib, abst, clm, dsc, fig As Integer
            If Not GetClient().GetImageInfo(mePatId, pgCount, rep, bib, abst, clm, dsc, fig, "") Then Return False
            meCount = pgCount
            meSections.Clear()
            For Each p As Integer In New Integer() {rep, bib, abst, clm, dsc, fig}
                If p > 0 Then meSections.Add(p)
            Next
            If fig > 0 Then meFigure = fig Else meFigure = -1
            Return meCount > 0
        Catch ex As Exception
            IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
            outErr = ex.Message
            Close()
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Last page of the section that starts at pgStart: the page before the next section, or the
    ''' last page.
    ''' </summary>
    Public Function GetEndOfSection(ByVal pgStart As Integer) As Integer
        Dim pgEnd As Integer = meCount
        For Each p As Integer In meSections
            If p > pgStart AndAlso p - 1 < pgEnd Then pgEnd = p - 1
        Next
        Return pgEnd
    End Function

    ''' <summary>
    ''' Pages pgFrom to pgTo, from the FileCache or else from the server (and then cached).
    ''' Nothing when a page cannot be had.
    ''' </summary>
    Public Function DownloadPages(ByVal pgFrom As Integer, ByVal pgTo As Integer) As Byte()()
        Dim lstPages As New List(Of Byte())
        Try
            For i As Integer = pgFrom To pgTo
                If FileCache.IsPageAvailable(Me, i) Then
                    lstPages.Add(FileCache.GetPage(Me, i))
                Else
                    Dim img() As Byte = Nothing
                    If Not GetClient().GetImagePage(mePatId, i, img, "") OrElse img Is Nothing OrElse img.Length = 0 Then Return Nothing
                    FileCache.AddPage(Me, i, img)
                    lstPages.Add(img)
                End If
            Next i
        Catch ex As Exception
            IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
            Close()
            Return Nothing
        End Try
        Return lstPages.ToArray
    End Function

    Public Function DownloadImage(ByVal page As Integer, ByRef outImage As Image) As Boolean
        Dim data()() As Byte = DownloadPages(page, page)
        If data Is Nothing Then Return False
        Try
            outImage = Image.FromStream(New System.IO.MemoryStream(data(0)))
            Return True
        Catch ex As Exception
            IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Writes all pages from the FileCache to a PDF, one page per image.
    ''' </summary>
    Public Sub CreatePDF(ByVal pdfPath As String)
        Dim pdf As New PdfDocument
        For i As Integer = 1 To meCount
            Dim img As XImage = XImage.FromStream(New System.IO.MemoryStream(FileCache.GetPage(Me, i)))
            Dim pg As PdfPage = pdf.AddPage()
            pg.Width = XUnit.FromPoint(img.PointWidth)
            pg.Height = XUnit.FromPoint(img.PointHeight)
            Using gfx As XGraphics = XGraphics.FromPdfPage(pg)
                gfx.DrawImage(img, 0, 0)
            End Using
        Next i
        pdf.Save(pdfPath)
    End Sub

    ''' <summary>
    ''' Drops the connection to the image server; the next request opens a new one.
    ''' </summary>
    Public Sub Close()
        If meClient IsNot Nothing Then
            CType(meClient, ICommunicationObject).Abort()
            meClient = Nothing
        End If
    End Sub

    Private Function GetClient() As IPatDownload
        If meClient Is Nothing Then
            Dim cl As IPatDownload = ChannelFactory(Of IPatDownload).CreateChannel(WCF.GetHTTPBinding(), New EndpointAddress(ServerOptions.PatDownloadURL))
            mePatId = cl.CreatePatent(meCC, meDocNo, meKD)
            meClient = cl
        End If
        Return meClient
    End Function

End Class
