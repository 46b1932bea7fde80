' Stands in for the new image server (the maker's, absent): serves IPatDownload over the
' client's binding (WSHttpBinding without security) at a URL on this machine, for the documents
' added to it, and answers each page with a PNG image that it draws (document number and page).
Imports System.Drawing
Imports System.ServiceModel

Namespace SIP.ImageServerInterface

    <ServiceBehavior(InstanceContextMode:=InstanceContextMode.Single, ConcurrencyMode:=ConcurrencyMode.Multiple)> _
    Public Class PatDownloadServer
        Implements IPatDownload

        Private Class PatentEntry
            Public Name As String
            Public PageCount As Integer
            Public Sections() As Integer
        End Class

        Private meHost As ServiceHost
        Private mePatents As New List(Of PatentEntry)
        Private meKnown As New Dictionary(Of String, PatentEntry)

        ''' <summary>Hosts a new server at url, e.g. http://127.0.0.1:8095/PatDownload.</summary>
        Public Shared Function Start(ByVal url As String) As PatDownloadServer
            Dim svr As New PatDownloadServer()
            Dim binding As New WSHttpBinding()
            binding.Security.Mode = SecurityMode.None
            binding.TransactionFlow = False
            binding.MaxReceivedMessageSize = Int32.MaxValue
            binding.ReaderQuotas.MaxArrayLength = Int32.MaxValue
            svr.meHost = New ServiceHost(svr, New Uri(url))
            svr.meHost.AddServiceEndpoint(GetType(IPatDownload), binding, "")
            svr.meHost.Open()
            Return svr
        End Function

        Public Sub [Stop]()
            meHost.Close()
        End Sub

        ''' <summary>
        ''' Makes a document available: pageCount pages, the sections' first pages in the order
        ''' report, bibliography, abstract, claims, description, figures (0: none).
        ''' </summary>
        Public Sub AddDocument(ByVal cc As String, ByVal docNo As String, ByVal kd As String, _
                               ByVal pageCount As Integer, ByVal ParamArray sections() As Integer)
            Dim e As New PatentEntry
            e.Name = (cc & docNo & kd).ToUpper
            e.PageCount = pageCount
            ReDim e.Sections(5)
            Array.Copy(sections, e.Sections, Math.Min(6, sections.Length))
            SyncLock meKnown
                meKnown(e.Name) = e
            End SyncLock
        End Sub

        Public Function CreatePatent(ByVal cc As String, ByVal docNo As String, ByVal kd As String) As Integer Implements IPatDownload.CreatePatent
            SyncLock meKnown
                Dim e As PatentEntry = Nothing
                Dim name As String = (cc & docNo & kd).ToUpper
                If Not meKnown.TryGetValue(name, e) Then
                    ' an unknown document gets an id with no pages
                    e = New PatentEntry
                    e.Name = name
                    ReDim e.Sections(5)
                End If
                mePatents.Add(e)
                Return mePatents.Count
            End SyncLock
        End Function

        Public Function GetImageInfo(ByVal patId As Integer, ByRef pgCount As Integer, ByRef rep As Integer, _
                                     ByRef bib As Integer, ByRef abst As Integer, ByRef clm As Integer, _
                                     ByRef dsc As Integer, ByRef fig As Integer, ByVal par As String) As Boolean Implements IPatDownload.GetImageInfo
            Dim e As PatentEntry = GetEntry(patId)
            If e Is Nothing OrElse e.PageCount = 0 Then Return False
            pgCount = e.PageCount
            rep = e.Sections(0)
            bib = e.Sections(1)
            abst = e.Sections(2)
            clm = e.Sections(3)
            dsc = e.Sections(4)
            fig = e.Sections(5)
            Return True
        End Function

        Public Function GetImagePage(ByVal patId As Integer, ByVal pageNo As Integer, ByRef img() As Byte, _
                                     ByVal par As String) As Boolean Implements IPatDownload.GetImagePage
            Dim e As PatentEntry = GetEntry(patId)
            If e Is Nothing OrElse pageNo < 1 OrElse pageNo > e.PageCount Then Return False
            Using bmp As New Bitmap(210, 297)
                Using g As Graphics = Graphics.FromImage(bmp)
                    g.Clear(Color.White)
                    g.DrawString(e.Name & " " & pageNo.ToString, SystemFonts.DefaultFont, Brushes.Black, 10, 10)
                End Using
                Using ms As New IO.MemoryStream
                    bmp.Save(ms, Imaging.ImageFormat.Png)
                    img = ms.ToArray
                End Using
            End Using
            Return True
        End Function

        Private Function GetEntry(ByVal patId As Integer) As PatentEntry
            SyncLock meKnown
                If patId < 1 OrElse patId > mePatents.Count Then Return Nothing
                Return mePatents(patId - 1)
            End SyncLock
        End Function

    End Class

End Namespace
