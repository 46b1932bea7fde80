' Parses an XML result of per-applicant yearly counts into a list of AppPerYearAppEntry objects
' and hands that list to a ChartCreator, which draws an applicant-per-year chart. start is the
' entry point: it clears the list, fills it through readXML and then calls the chart creator. Year
' selections reported by the chart creator come back out through the appPerYear event with the
' same arguments.
Imports System.Xml
Imports IxsaLix.Types.Analyse
Imports IxsaLix.Data.XML

Public Class ApplicantPerYearAnalise
    Private lst As List(Of AppPerYearAppEntry) = New List(Of AppPerYearAppEntry)
    ''' <summary>
    ''' Declared WithEvents so the Handles clause below stays attached even when start assigns a new
    ''' instance to the field.
    ''' </summary>
    WithEvents crtr As ChartCreator = New ChartCreator
    Public Event appPerYear(ByVal atId As Long, ByVal year As Short, ByVal svrTabId As Long)

    Public Sub start(ByVal svrTabId As Long, ByVal xml As String, ByVal isMemberbased As Boolean, ByVal cummulated As Boolean, ByVal dteType As AnalyseDate)
        lst.Clear()
        readXML(xml)

        If crtr Is Nothing Then
            crtr = New ChartCreator
        End If
        crtr.CreateAppPerYearChart(svrTabId, lst, isMemberbased, cummulated, dteType)
    End Sub

    Private Sub readXML(ByVal XML As String)
        Dim xChild As XmlNode
        Dim xParent As XmlNode
        Dim cnt As Integer = 0

        Dim xDoc As XmlDocument = New XmlDocument()
        xDoc.XmlResolver = Nothing
        xDoc.LoadXml(XML)

        Dim xElm As XmlElement = CType(xDoc.SelectSingleNode("RN"), XmlElement)
        Dim appEntry As AppPerYearAppEntry
        Dim appYearEntry As AppPerYearAppEntry.AppPerYearYearEntry
        ' Each child of the RN root is one applicant, and each of its children is one year row
        ' read by position: 0 name, 1 id, 2 year, 3 count. Name and id are assigned on every row,
        ' so the last row's values are the ones kept.
        For Each xParent In xElm
            appEntry = New AppPerYearAppEntry
            For Each xChild In xParent

                appYearEntry = New AppPerYearAppEntry.AppPerYearYearEntry
                appYearEntry.year = CLng(xChild.ChildNodes.Item(2).InnerText)
                appYearEntry.cnt = CLng(xChild.ChildNodes.Item(3).InnerText)
                appEntry.years.Add(appYearEntry)
                appEntry.nme = EntityConverter.Convert(xChild.ChildNodes.Item(0).InnerText, True)

                appEntry.atid = CLng(xChild.ChildNodes.Item(1).InnerText)

            Next
            lst.Add(appEntry)
        Next
    End Sub

    Private Sub appPerYearSearch(ByVal atId As Long, ByVal year As Short, ByVal svrtabid As Long) Handles crtr.appPerYear
        RaiseEvent appPerYear(atId, year, svrtabid)
    End Sub
End Class
