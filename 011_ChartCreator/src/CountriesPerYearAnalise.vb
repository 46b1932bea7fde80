' Builds a countries-per-year chart. start creates one CountriesPerYearsYear per year from
' startYear to endYear and fills each with country counts parsed from the XML. It then adds
' country names from the CountryCode table, marks the countries named in the selection list and
' passes the list to a ChartCreator. These steps depend on their order: readXML indexes the
' pre-built year list, and enableUsed matches on the names that getCcById sets. Selections
' reported by the chart creator are raised again as ccPerYear.
Imports System.Xml
Imports IxsaLix.Types.Analyse
Public Class CountriesPerYearAnalise
    Private lst As List(Of CountriesPerYearsYear) = New List(Of CountriesPerYearsYear)
    WithEvents crtr As ChartCreator = New ChartCreator
    Public Event ccPerYear(ByVal ccId As Integer, ByVal year As Short, ByVal svrTabId As Long)

    Public Sub start(ByVal xml As String, ByVal startYear As Integer, ByVal endYear As Integer, ByVal ccSelLst As List(Of String), ByVal anlType As CountryAnalise, ByVal isMemberbased As Boolean, ByVal dteType As AnalyseDate, ByVal svrTabId As Long)
        Dim index As Integer
        Dim year As CountriesPerYearsYear

        lst.Clear()

        ' The range is inclusive, so startYear 2010 and endYear 2012 give three entries; if
        ' endYear is below startYear the list stays empty.
        For index = startYear To endYear
            year = New CountriesPerYearsYear
            year.year = index
            lst.Add(year)
        Next

        If crtr Is Nothing Then
            crtr = New ChartCreator
        End If

        readXML(xml)
        getCcById()
        enableUsed(ccSelLst)
        crtr.CreateCountrysPerYearChart(lst, anlType, isMemberbased, dteType, svrTabId)
    End Sub
    Private Sub readXML(ByVal XML As String)
        Dim xChild As XmlNode
        Dim xParent As XmlNode
        Dim cnt As Integer = 0

        Dim xDoc As XmlDocument = New XmlDocument()
        xDoc.XmlResolver = Nothing
        xDoc.LoadXml(XML)

        Dim xElm As XmlElement = CType(xDoc.SelectSingleNode("RN"), XmlElement)
        Dim ccEntry As CountriesPerYearsYear.CountriesPerYearCountry

        ' Only 'years' elements are counted, and the nth one fills lst(n), so these elements must
        ' follow the same year order as the range. A 'years' element beyond the range makes the
        ' list index throw.
        For Each xParent In xElm
            If xParent.Name = "years" Then
                For Each xChild In xParent

                    ccEntry = New CountriesPerYearsYear.CountriesPerYearCountry

                    ' Within a country node, the first child holds the country id and the last
                    ' child holds the count.
                    ccEntry.ccId = CType(xChild.FirstChild.InnerText, Short)
                    ccEntry.cnt = CInt(xChild.LastChild.InnerText)
                    lst(cnt).ccLst.Add(ccEntry)
                Next
                cnt += 1
            End If

        Next
    End Sub
    Private Sub getCcById()
        Dim c As IxsaLix.Data.Database.Connector
        Dim rs As IxsaLix.Data.Database.RecordSet = Nothing
        Dim dbpath As String
        dbpath = INavOptions.ExtendedInterface.Default.ConstDbPath

        c = New IxsaLix.Data.Database.Connector
        ' If the connection fails, nothing is read and every country name stays unset.
        If c.Connect(dbpath, True) Then
            If GetRecordset(c, "Select * from CountryCode order by cc", rs) Then
                ' Every row is compared with every country entry of every year, and each entry
                ' whose id matches gets the row's Text as its name.
                While rs.ReadNext
                    For Each yearEntry As CountriesPerYearsYear In lst
                        For Each ccEntry As CountriesPerYearsYear.CountriesPerYearCountry In yearEntry.ccLst
                            If ccEntry.ccId = rs.ValNum("ccId") Then
                                ccEntry.ccNme = rs.ValStr("Text")

                            End If
                        Next
                    Next
                End While
            End If
            ' rs is only assigned when GetRecordset found rows; otherwise it is still Nothing.
            If Not rs Is Nothing Then
                rs.Close()
            End If
            c.Close()
        End If
    End Sub

    ''' <summary>
    ''' Returns True and hands out the recordset only when the query yields rows. An empty recordset
    ''' is closed here, and any exception is swallowed, leaving the result False and the ByRef
    ''' argument unchanged.
    ''' </summary>
    Public Function GetRecordset(ByVal inConnector As IxsaLix.Data.Database.Connector, ByVal inSQLQuery As String, ByRef outRecordset As IxsaLix.Data.Database.RecordSet) As Boolean
        Dim result As Boolean = False
        Try
            Dim recordset As IxsaLix.Data.Database.RecordSet
            recordset = inConnector.GetRecordSet(inSQLQuery)

            If recordset IsNot Nothing Then
                If recordset.HasRows Then
                    result = True
                    outRecordset = recordset
                Else
                    recordset.Close()
                End If
            End If
        Catch ex As Exception
            result = False
        End Try
        Return result
    End Function

    Private Sub enableUsed(ByVal ccSelLst As List(Of String))
        ' Exit For leaves only the innermost loop, so each selected name marks at most one entry
        ' per year; a name present in three years marks three entries.
        For Each Elem As String In ccSelLst
            For Each yearEntry As CountriesPerYearsYear In lst
                For Each ccEntry As CountriesPerYearsYear.CountriesPerYearCountry In yearEntry.ccLst

                    If ccEntry.ccNme = Elem Then
                        ccEntry.use = True
                        Exit For
                    End If
                Next
            Next


        Next
    End Sub
    ''' <summary>
    ''' Forwards the chart creator's event so callers subscribe to this class rather than to the
    ''' ChartCreator it owns.
    ''' </summary>
    Private Sub ccYearSearch(ByVal ccId As Integer, ByVal year As Short, ByVal svrTabId As Long) Handles crtr.ccPerYear
        RaiseEvent ccPerYear(ccId, year, svrTabId)
    End Sub


End Class
