' Asks an image server over WCF for a patent's page count and section start pages, and fetches
' single page images. Both public functions first go through GetClient, which opens one shared
' channel on its first call and maps country, number and kind to a server-side patent id. The id
' is cached in a shared dictionary, so CreatePatent runs only once per key. DocumentInquiry packs
' the page data into a one-row "ImageInfo" XML table, and ISNEWReader reads that table back by the
' same field names.
Imports SIP.ImageServerInterface
Imports System.ServiceModel
Imports IxsaLix.Data.XML

Namespace Download.ISNEW
Public Class ISNEWClient
    ''' <summary>
    ''' Response template in the world-patent-data shape. It has {CC}, {DOCNO}, {KD} and {COUNT}
    ''' placeholders, plus one placeholder for the start page of each section.
    ''' </summary>
    Const OPS_XML As String = "<world-patent-data xx='http://www.epo.org/exchange' ops='http://ops.epo.org' xlink='http://www.w3.org/1999/xlink'>" &
             "    <meta name='elapsed-time' value='73'/>" &
             "    <document-inquiry>" &
             "        <publication-reference>" &
             "            <document-id document-id-type='epodoc'>" &
             "                <doc-number>{CC}{DOCNO}</doc-number>" &
             "                <kind>{KD}</kind>" &
             "            </document-id>" &
             "        </publication-reference>" &
             "        <inquiry-result>" &
             "            <publication-reference>" &
             "                <document-id document-id-type='docdb'>" &
             "                    <country>{CC}</country>" &
             "                    <doc-number>{DOCNO}</doc-number>" &
             "                    <kind>{KD}</kind>" &
             "                </document-id>" &
             "            </publication-reference>" &
             "            <document-instance system='ops.epo.org' number-of-pages='{COUNT}' desc='Drawing' link='published-data/images/{CC}/{DOCNO}/{KD}/thumbnail'>" &
             "                <document-format-options>" &
             "                    <document-format>application/pdf</document-format>" &
             "                    <document-format>application/tiff</document-format>" &
             "                </document-format-options>" &
             "                <document-section name='DRAWINGS' start-page='1'/>" &
             "            </document-instance>" &
             "            <document-instance system='ops.epo.org' number-of-pages='{COUNT}' desc='FullDocument' link='published-data/images/{CC}/{DOCNO}/{KD}/fullimage'>" &
             "                <document-format-options>" &
             "                    <document-format>application/pdf</document-format>" &
             "                    <document-format>application/tiff</document-format>" &
             "                </document-format-options>" &
             "                <document-section name='ABSTRACT' start-page='{ABST}'/>" &
             "                <document-section name='BIBLIOGRAPHY' start-page='{BIB}'/>" &
             "                <document-section name='CLAIMS' start-page='{CLAIMS}'/>" &
             "                <document-section name='DESCRIPTION' start-page='{DESC}'/>" &
             "                <document-section name='DRAWINGS' start-page='{FIG}'/>" &
             "                <document-section name='SEARCH_REPORT' start-page='{REPORT}'/>" &
             "            </document-instance>" &
             "        </inquiry-result>" &
             "    </document-inquiry>" &
             "</world-patent-data>"

    ''' <summary>
    ''' Channel shared by every caller. It is created on first use in GetClient and reused
    ''' afterwards.
    ''' </summary>
    Private Shared mClient As IPatDownload = Nothing
    ''' <summary>
    ''' Maps cc &amp; docNo &amp; kd, joined without a separator, to the id returned by
    ''' CreatePatent, so a repeated document reuses its id.
    ''' </summary>
    Private Shared mIdList As New Dictionary(Of String, Integer)

    ''' <summary>
    ''' Returns the result of GetImageInfo. On True, outResult holds the ImageInfo XML built from
    ''' the counters as they stand after the call. On False, outResult is an empty string.
    ''' </summary>
    Public Shared Function DocumentInquiry(ByVal cc As String, ByVal docNo As String, ByVal kd As String, ByRef outResult As String) As Boolean
        Dim patId As Integer = 0
        Dim cl As IPatDownload = GetClient(cc, docNo, kd, patId)
        Dim pgCount, rep, bib, abst, clm, dsc, fig As Integer
        pgCount = 0
        rep = 0
        bib = 0
        abst = 0
        clm = 0
        dsc = 0
        fig = 0

        ' All counters start at 0. They are passed to GetImageInfo, and CreateXML takes whatever
        ' values they hold once the call returns.
        Dim res As Boolean = cl.GetImageInfo(patId, pgCount, rep, bib, abst, clm, dsc, fig, "")

        If res Then
            outResult = CreateXML(cc, docNo, kd, pgCount, rep, bib, abst, clm, dsc, fig)
        Else
            outResult = ""
        End If

        Return res
    End Function

    ''' <summary>
    ''' On failure a new zero-length array is returned, not whatever img holds, so the caller can
    ''' test Length to see whether a page arrived.
    ''' </summary>
    Public Shared Function DocumentRetrieval(ByVal cc As String, ByVal docNo As String, ByVal kd As String, ByVal pageNo As Integer) As Byte()
        Dim patId As Integer = 0
        Dim cl As IPatDownload = GetClient(cc, docNo, kd, patId)
        ' img(-1) declares an array with no elements, the value passed to GetImagePage before it
        ' runs.
        Dim img(-1) As Byte

        If cl.GetImagePage(patId, pageNo, img, "") Then
            Return img
        Else
            Return New Byte() {}
        End If
    End Function

    Private Shared Function GetClient(ByVal cc As String, ByVal docNo As String, ByVal kd As String, ByRef outPatId As Integer) As IPatDownload
        ' The channel uses the HTTP binding from IxsaLix.WCF.Tools. NewImageServerURL is read only
        ' while mClient is Nothing, so a URL changed after the first call has no effect here.
        If mClient Is Nothing Then mClient = ChannelFactory(Of IPatDownload).CreateChannel(IxsaLix.WCF.Tools.GetHTTPBinding(), New EndpointAddress(DorviRenGlob.NewImageServerURL))

        ' On a cache miss the server is asked once through CreatePatent and the returned id is
        ' stored. Later calls for the same key skip the server round trip.
        If mIdList.ContainsKey(cc & docNo & kd) Then
            outPatId = mIdList.Item(cc & docNo & kd)
        Else
            outPatId = mClient.CreatePatent(cc, docNo, kd)
            mIdList.Add(cc & docNo & kd, outPatId)
        End If

        Return mClient
    End Function

    Private Shared Function CreateXML(ByVal cc As String, ByVal docNo As String, ByVal kd As String, ByVal count As Integer, ByVal rep As Integer, ByVal bib As Integer, ByVal abst As Integer, _
                                      ByVal clm As Integer, ByVal dsc As Integer, ByVal fig As Integer) As String
        ' Builds a table named "ImageInfo" with eight fields and one row. ISNEWReader looks up
        ' these exact field names, so a rename must be made in both files.
        Dim xml As New Manager

        xml.AddTable("ImageInfo")
        xml.AddField("opslink")
        xml.AddField("count")
        xml.AddField("report")
        xml.AddField("bib")
        xml.AddField("abst")
        xml.AddField("clm")
        xml.AddField("dsc")
        xml.AddField("fig")

        ' AddNew must come before the Val assignments, since they write into the new current row.
        xml.AddNew()

        ' No OPS link exists for this source, so the field is left empty. For example, count=12
        ' and fig=9 give a row with count 12 and fig 9.
        xml.ValStr("opslink") = ""
        xml.ValNum("count") = count
        xml.ValNum("report") = rep
        xml.ValNum("bib") = bib
        xml.ValNum("abst") = abst
        xml.ValNum("clm") = clm
        xml.ValNum("dsc") = dsc
        xml.ValNum("fig") = fig

        Return xml.Source
    End Function
End Class
End Namespace
