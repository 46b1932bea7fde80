' Turns an XML segment report into segment lists, hands them to a shared ChartCreator for drawing,
' and passes the chart's segment events on to its own listeners. Each public start method clears
' its list, fills it from the XML, and passes it to the creator with a chart type. start builds
' entries with per-year counts, while the two simple variants build one flat row per segment. Only
' children of the RN root that are named topSegm are read, and their values are taken by child
' position, not by name.
Imports System.Xml

Public Class SegmentsAnalise
#Region "Declarations"
    Dim lst As New List(Of IxsaLix.Types.Analyse.SegmentEntry)
    Dim simpleLst As New List(Of IxsaLix.Types.Analyse.SegmentEntryWithRs)
    Private WithEvents crtr As New ChartCreator
#End Region
#Region "Implementation"
    Public Sub start(ByVal xml As String, ByVal dteType As IxsaLix.Types.Analyse.AnalyseDate)
        ' The list is cleared first so that a repeated call charts only this XML and not entries
        ' left from earlier calls.
        lst.Clear()
        readXML(xml)
        ' If the creator has been set to Nothing, a new one is made, and the WithEvents field
        ' links it to the Handles methods below.
        If crtr Is Nothing Then
            crtr = New ChartCreator
        End If
        crtr.CreateSegmAnlChart(lst, dteType, GlobalDeclarations.ChartType.MemPerSegPerYear)
    End Sub
    Public Sub startSimple(ByVal xml As String)
        simpleLst.Clear()
        readXMLsimple(xml)
        If crtr Is Nothing Then
            crtr = New ChartCreator
        End If
        crtr.CreateSegmAnlChartSimple(simpleLst, GlobalDeclarations.ChartType.MemPerSeg)
    End Sub
    Public Sub startSimplePie(ByVal xml As String)
        simpleLst.Clear()
        readXMLsimple(xml)
        If crtr Is Nothing Then
            crtr = New ChartCreator
        End If
        crtr.CreateSegmAnlChartSimplePie(simpleLst, GlobalDeclarations.ChartType.MemPerSegPie)
    End Sub
    Private Sub readXML(ByVal XML As String)
        Dim m As XmlNode, cnd As XmlNode
        Dim row As Integer = 0
        Dim xDoc As New Xml.XmlDocument
        ' With no resolver, the loaded XML cannot bring in external DTDs or entities.
        xDoc.XmlResolver = Nothing
        xDoc.LoadXml(XML)
        Dim xRoot As Xml.XmlElement = xDoc.SelectSingleNode("RN")

        ' Each topSegm element becomes one entry, and each of its children adds a year taken from
        ' the third child with a count taken from the last child. Id and name are overwritten on
        ' every child, so the values from the last child remain.
        For Each cnd In xRoot
                Dim ent As New IxsaLix.Types.Analyse.SegmentEntry
                If cnd.Name = "topSegm" Then
                    For Each m In cnd
                        Dim yearEnt As New IxsaLix.Types.Analyse.SegmentEntry.SegmentEntryYearCnt
                        yearEnt.year = m.ChildNodes(2).InnerText
                        yearEnt.cnt = m.LastChild.InnerText
                        ent.years.Add(yearEnt)
                    ent.sgtId = m.ChildNodes(1).InnerText
                    ent.sgtNme = m.FirstChild.InnerText
                Next
                    lst.Add(ent)
                End If
        Next  
    End Sub
    Private Sub readXMLsimple(ByVal XML As String)
        Dim m As XmlNode, cnd As XmlNode
        Dim row As Integer = 0
        Dim xDoc As New Xml.XmlDocument
        xDoc.XmlResolver = Nothing
        xDoc.LoadXml(XML)
        Dim xRoot As Xml.XmlElement = xDoc.SelectSingleNode("RN")

        ' Each child of topSegm becomes one row and needs seven children in the order name, id,
        ' count, dead, pub, granted, utility.
        For Each cnd In xRoot
            If cnd.Name = "topSegm" Then
                For Each m In cnd
                    Dim ent As New IxsaLix.Types.Analyse.SegmentEntryWithRs
                    ent.sgtNme = m.FirstChild.InnerText
                    ent.sgtId = m.ChildNodes(1).InnerText
                    ent.cnt = m.ChildNodes(2).InnerText
                    ent.dead = m.ChildNodes(3).InnerText
                    ent.pub = m.ChildNodes(4).InnerText
                    ent.granted = m.ChildNodes(5).InnerText
                    ent.utility = m.ChildNodes(6).InnerText
                    simpleLst.Add(ent)
                Next
            End If
        Next
    End Sub
#Region "events"
#Region "segments"
    Public Event segment(ByVal segmId As Integer)
    ''' <summary>
    ''' Passes a segment id from the chart on to this class's listeners unchanged; segmPerYearSearch
    ''' does the same and adds the year.
    ''' </summary>
    Private Sub segmSearch(ByVal segmId As Integer) Handles crtr.segment
        RaiseEvent segment(segmId)
    End Sub
#End Region
#Region "segmentsPerYear"
    Public Event segmentPerYear(ByVal segmId As Integer, ByVal year As Short)
    Private Sub segmPerYearSearch(ByVal segmId As Integer, ByVal year As Short) Handles crtr.segmentPerYear
        RaiseEvent segmentPerYear(segmId, year)
    End Sub
#End Region
#End Region
#End Region
End Class
