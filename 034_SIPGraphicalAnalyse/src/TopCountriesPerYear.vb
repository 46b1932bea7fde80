' Fetches a per-year country analysis as XML from the server, parses it into one `years` entry per
' year of the requested range, and lists the countries in an overview grid. Each row has a
' checkbox, the country text and a count summed over all years. `Start` must run first, because it
' fills `lst` and `resStr`, which parsing, grid building, export and charting all read. The form's
' `okClicked` and `ExcelExport` events send the checked country texts, with the stored XML, to the
' chart creator or the exporter. Chart events come back out as `ccPerYear`.
Imports ChartCreator.Itf
Imports System.Xml
Imports INavOptions.ExtendedInterface
Imports IxsaLix.Data.Database
Imports IxsaLix.Diagnostics
Imports InExport.Analyse
Imports IxsaLix.Controls
Imports IxsaLix.Types.Analyse
Imports MeGlob.Glob

''' <summary>
''' creates the user view of countries per year
''' </summary>
''' <remarks>choice ist to excel export, get statistcs from server. Chartsearch created by ChartCreator.dll</remarks>
Partial Public Class TopCountriesPerYear
    ''' <summary>
    ''' Holds one entry per year from `startYear` to `endYear` inclusive, in ascending order;
    ''' `readXML` fills them by position, not by year value.
    ''' </summary>
    Private ReadOnly lst As New List(Of years)
    Private WithEvents crtr As ChartCreator.Itf = New ChartCreator.Itf(MeGlob.Glob.own, MeGlob.Glob.User)
    Private WithEvents yearOvView As New frmYearOverview
    Private startYear As Int16 = 0
    Private endYear As Int16 = 0

    ''' <summary>
    ''' The raw server XML, kept so export and chart can reuse it without another server call.
    ''' </summary>
    Private resStr As String
    Private m_DteType As AnalyseDate
    Private m_AnlType As CountryAnalise
    Private m_Memberbased As Boolean

    ''' <summary>
    ''' Raised again unchanged from the chart creator's `CcPerYear` event.
    ''' </summary>
    Event ccPerYear(ByVal ccId As Integer, ByVal year As Int16, ByVal svrTabId As Int64)

    Public Sub Start(ByVal strtYr As Int16, ByVal endYr As Int16, ByVal anlType As CountryAnalise,
                     ByVal isMemberbased As Boolean, ByVal dteType As AnalyseDate, ByVal memLst() As Long)

        m_DteType = dteType
        m_AnlType = anlType
        m_Memberbased = isMemberbased
        ' Cleared so that a repeated `Start` does not append to the previous run's years.
        lst.Clear()
        startYear = strtYr
        endYear = endYr

        ' An empty result counts as a failure just like a False return; the form is then not
        ' shown.
        If Not getAnlFromServer(resStr, strtYr, endYr, anlType, isMemberbased, dteType, memLst) Or resStr = "" Then
            Dim mess As New IxsaLix.Forms.DialogBox
            mess.ShowError("Server Error in Analyse")
            Exit Sub
        End If

        ' The user may have closed the form, which disposes it, so a fresh one is created before
        ' showing.
        If Me.yearOvView Is Nothing Then Me.yearOvView = New frmYearOverview
        If Me.yearOvView.IsDisposed Then
            Me.yearOvView = New frmYearOverview
        End If

        If Not Me.yearOvView.Visible Then Me.yearOvView.Show(MeGlob.Glob.own)

        ' For example, 2018 to 2020 adds three entries with years 2018, 2019 and 2020.
        For j As Integer = Me.startYear To Me.endYear
            Dim yr As New years
            yr.year = j
            Me.lst.Add(yr)
        Next

        readXML(resStr)
        buildOvView(anlType, isMemberbased)
    End Sub

    ''' <summary>
    ''' Each `years` element under the root `RN` fills the next `lst` entry in document order, so
    ''' the XML must list the years ascending and no more of them than the range holds. In each
    ''' country node the first child is the code and the last is the count; non-numeric text makes
    ''' the conversion throw.
    ''' </summary>
    Private Sub readXML(ByVal XML As String)
        Dim cnt As Int32 = 0
        Dim doc As New XmlDocument
        doc.LoadXml(XML)
        Dim SipElmt As XmlElement = doc.SelectSingleNode("RN")

        For Each xmlelm As XmlNode In SipElmt
            If xmlelm.Name = "years" Then
                For Each node As XmlNode In xmlelm
                    Dim cc As New CountryCount
                    cc.CountryCode = CType(node.FirstChild.InnerText, Short)
                    cc.cnt = CInt(node.LastChild.InnerText)
                    Me.lst(cnt).Countries.Add(cc)
                Next
                cnt += 1
            End If
        Next

    End Sub
    ''' <summary>
    ''' Rows come from the first year's country list, and each total adds the entry at the same
    ''' index in every other year, so every non-empty year must list the same countries in the same
    ''' order.
    ''' </summary>
    Private Sub buildOvView(ByVal anlType As CountryAnalise, ByVal isMemberbased As Boolean)

        Me.yearOvView.lstTopCc.Rows.Clear()
        Me.yearOvView.lstTopCc.Columns.Clear()

        Dim codeClm As New DataGridViewTextBoxColumn
        codeClm.Width = 100
        codeClm.SortMode = DataGridViewColumnSortMode.Automatic
        codeClm.HeaderText = "CC"
        codeClm.Name = "clmCC"

        Dim useClm As New DataGridViewCheckBoxColumn
        useClm.SortMode = DataGridViewColumnSortMode.Automatic
        useClm.HeaderText = LngSelect.LocalisationDb.GetLng(2778)
        useClm.Width = 75
        useClm.Name = "clmUse"

        Dim tolClm As New DataGridViewTextBoxColumn
        tolClm.Width = 100
        tolClm.SortMode = DataGridViewColumnSortMode.Automatic
        tolClm.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        tolClm.HeaderText = LngSelect.LocalisationDb.GetLng(4996)
        tolClm.Name = "clmCnt"

        ' Column order is checkbox at 0, country text at 1 and count at 2; the export, chart and
        ' form handlers read cells 0 and 1 by index.
        Me.yearOvView.lstTopCc.Columns.Add(useClm)
        Me.yearOvView.lstTopCc.Columns.Add(codeClm)
        Me.yearOvView.lstTopCc.Columns.Add(tolClm)

        ' Fills `txt` on every country before the texts go into cells.
        getCcById()
        Dim idx1 As Integer = 0
        For idx = 0 To Me.lst(0).Countries.Count - 1
            Dim row As New SipViewRow
            Dim cell As New DataGridViewCheckBoxCell
            Dim cnt1 As Integer = 0
            cell = New DataGridViewCheckBoxCell
            row.Cells.Add(cell)

            Dim cell1 As New DataGridViewTextBoxCell
            ' Stays Nothing when the code has no row in the CountryCode table.
            cell1.Value = Me.lst(0).Countries(idx).txt
            row.Cells.Add(cell1)
            For Each yr In Me.lst
                ' A year without countries adds nothing; later years are still counted.
                If yr.Countries.Count = 0 Then Continue For

                cnt1 += yr.Countries(idx).cnt
            Next

            cell1 = New DataGridViewTextBoxCell
            cell1.Value = cnt1
            row.Cells.Add(cell1)
            ' Countries whose total is zero get no row; for example, counts 0, 0, 0 are skipped,
            ' while 3, 0, 2 give a row showing 5.
            If cnt1 > 0 Then
                Me.yearOvView.lstTopCc.Rows.Add(idx1, row)
                idx1 += 1
            End If
        Next
        Me.yearOvView.lstTopCc.Columns(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        ' Sorted by total with the largest first.
        Me.yearOvView.lstTopCc.Sort(Me.yearOvView.lstTopCc.Columns("clmCnt"), System.ComponentModel.ListSortDirection.Descending)

        ' The window title depends on the member-based flag and the analysis type.
        If isMemberbased Then
            Select Case anlType
                Case CountryAnalise.eCC
                    Me.yearOvView.Text = LngSelect.LocalisationDb.GetLng(2790)
                Case CountryAnalise.eRegion
            End Select
        Else
            Select Case anlType
                Case CountryAnalise.eCC
                    Me.yearOvView.Text = LngSelect.LocalisationDb.GetLng(2781)
                Case CountryAnalise.eRegion
                    Me.yearOvView.Text = LngSelect.LocalisationDb.GetLng(2792)
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Reads every CountryCode row ordered by ccId and, for each row, sets `txt` on the first
    ''' matching country in each year. When the connection fails, no text is set.
    ''' </summary>
    Private Sub getCcById()
        Dim database As Connector = New Connector
        Dim recordset As RecordSet = Nothing
        Dim connectionString As String = [Default].ConstDbPath

        If database.Connect(connectionString, True) Then
            If GetRecordset(database, "Select * from CountryCode order by ccId", recordset) Then
                Do While recordset.ReadNext()
                    For Each year As years In Me.lst
                        For Each cc In year.Countries
                            If cc.CountryCode = recordset.ValNum("ccId") Then
                                cc.txt = recordset.ValStr("Text")
                                Exit For
                            End If
                        Next
                    Next
                Loop
            End If
            If recordset IsNot Nothing Then recordset.Close()
            database.Close()
        End If
    End Sub

    ''' <summary>
    ''' Returns True and sets `outRecordset` only when the query yields rows. An exception is
    ''' reported and gives False, leaving `outRecordset` as it was.
    ''' </summary>
    Public Function GetRecordset(ByVal inConnector As Connector, ByVal inSQLQuery As String, ByRef outRecordset As RecordSet) As Boolean
        Dim flag As Boolean = False

        Try
            Dim recordSet As RecordSet = inConnector.GetRecordSet(inSQLQuery)
            If (recordSet IsNot Nothing) AndAlso recordSet.HasRows Then
                flag = True
                outRecordset = recordSet
            End If
        Catch ex As Exception
            Call ErrorReporting.ReportError(ex)
            flag = False
        End Try
        Return flag
    End Function

    ''' <summary>
    ''' Collects cell 1 of each checked row, which holds the country text rather than the code, and
    ''' passes it with the stored XML and year range to the exporter.
    ''' </summary>
    Private Sub DoExcelExport() Handles yearOvView.ExcelExport

        Dim ccLst As New List(Of String)
        Dim msg As String = ""
        Dim crtExp As New CountryExport
        For Each row As SipViewRow In Me.yearOvView.lstTopCc.Rows
            If CBool(row.Cells(0).Value) Then ccLst.Add(Convert.ToString(row.Cells(1).Value))
        Next

        crtExp.Start(Me.resStr, ccLst, Me.startYear, Me.endYear, msg)
    End Sub

    ''' <summary>
    ''' Uses the same selection as the export and passes it to the chart creator with the settings
    ''' that `Start` saved.
    ''' </summary>
    Private Sub BuildChart() Handles yearOvView.okClicked

        Dim ccLst As New List(Of String)
        For Each row As SipViewRow In Me.yearOvView.lstTopCc.Rows
            If CBool(row.Cells(0).Value) Then ccLst.Add(Convert.ToString(row.Cells(1).Value))
        Next
        If Me.crtr Is Nothing Then Me.crtr = New ChartCreator.Itf(MeGlob.Glob.own, MeGlob.Glob.User)
        crtr.CreateCcPerYearAnl(Me.resStr, Me.startYear, Me.endYear, ccLst, MeGlob.Glob.serverTabId, m_AnlType, m_Memberbased, m_DteType)
    End Sub

    Private Sub CcPerYearSearch(ByVal ccId As Integer, ByVal year As Short, ByVal svrTabId As Long) Handles crtr.CcPerYear
        RaiseEvent ccPerYear(ccId, year, svrTabId)

    End Sub

    ''' <summary>
    ''' Closes the overview form if it is still open.
    ''' </summary>
    Public Sub dispose()
        If Not Me.yearOvView.IsDisposed Then Me.yearOvView.Close()
    End Sub
End Class

Public Class CountryCount
    Public CountryCode As Int16
    Public cnt As Integer
    Public txt As String

End Class

Public Class years
    Public year As Integer
    Public Countries As New List(Of CountryCount)

End Class
