' Fetches a top-applicants analysis from the server as XML, shows the applicants in a sortable
' grid on an overview form, and charts or exports the ones the user checks. Start keeps the
' analysis settings in fields, parses the reply into m_OverviewAppLst, builds the grid and shows
' the form. The form's OkClicked and ExcelExport events map checked rows back to applicant ids
' through that list, then request a per-year analysis and pass it to the chart creator or the
' exporter. Start must run first, because both handlers read the list it fills. Search requests
' raised by the chart creator are passed on as appPerYear.
Imports System.Text
Imports System.Xml
Imports LngSelect
Imports System.Windows
Imports System.Windows.Forms
Imports IxsaLix.Data
Imports IxsaLix.Types
Imports ChartCreator

''' <summary>
''' One applicant parsed from the server XML. maxCnt is filled only for IsAtt analyses and stays 0
''' otherwise.
''' </summary>
Public Class ApplicantEntry
    Public Name As String
    Public ApplicantId As Long
    Public cnt As Long
    Public maxCnt As Long

    Public Sub New()

    End Sub
End Class

Partial Public Class TopApplicantsPerYear

    ''' <summary>
    ''' Declared WithEvents so that its AppPerYearSrch event reaches appPerYearSearch.
    ''' </summary>
    Private WithEvents myCreator As New ChartCreator.Itf(MeGlob.Glob.own, MeGlob.Glob.User)
    ''' <summary>
    ''' Declared WithEvents, so assigning a new form in Start also moves the OkClicked and
    ''' ExcelExport handlers onto it.
    ''' </summary>
    Private WithEvents myAppOverview As New ApplicantsOverviewForm

    ''' <summary>
    ''' Filled by readXMLForOverview in server order. It is the only link from a grid row's name
    ''' back to its applicant id.
    ''' </summary>
    Private ReadOnly m_OverviewAppLst As New List(Of ApplicantEntry)
    ''' <summary>
    ''' The settings below are kept from the latest Start call. Ok_Clicked reuses m_Memberbased and
    ''' m_DteType when it builds the chart.
    ''' </summary>
    Private m_StartYear, m_EndYear As Short
    Private m_AnlType As IxsaLix.Types.Analyse.ApplicantAnalise
    Private m_Memberbased As Boolean
    Private m_DteType As IxsaLix.Types.Analyse.AnalyseDate

    ''' <summary>
    ''' Re-raised unchanged from the chart creator's AppPerYearSrch event.
    ''' </summary>
    Public Event appPerYear(ByVal atId As Long, ByVal year As Short, ByVal svrTabId As Long)

    Public Sub Start(ByVal startYear As Short, ByVal endYear As Short, ByVal anlType As IxsaLix.Types.Analyse.ApplicantAnalise, ByVal isMemberbased As Boolean, ByVal dteType As IxsaLix.Types.Analyse.AnalyseDate, ByVal memLst() As Long)

        Dim XML As String = ""

        m_Memberbased = isMemberbased
        m_StartYear = startYear
        m_EndYear = endYear
        m_AnlType = anlType
        m_DteType = dteType

        ' Or evaluates both sides, and an empty reply counts as a failure. On failure the list and
        ' the form are left as they were.
        If getAnlFromServer(XML, startYear, endYear, anlType, isMemberbased, dteType, memLst) = False Or XML = "" Then
            'Error here
            Dim dia As New IxsaLix.Forms.DialogBox
            dia.ShowError("Server Error in Analyse")
            Exit Sub
        End If

        ' A closed form is disposed and cannot be shown again, so a fresh one replaces it.
        If myAppOverview Is Nothing Or myAppOverview.IsDisposed Then
            myAppOverview = New ApplicantsOverviewForm
        End If

        ' Cleared so that entries from an earlier run do not pile up with the new ones.
        m_OverviewAppLst.Clear()
        readXMLForOverview(XML, anlType)
        buildAppOverview(anlType, isMemberbased)
        myAppOverview.Show()
    End Sub

    ''' <summary>
    ''' Reads each child of RN/topapp by position: id, name, count, and for IsAtt a fourth value for
    ''' the maximum count. Names have entities converted, and "&lt;BR&gt;" and ";" replaced by
    ''' spaces.
    ''' </summary>
    Private Sub readXMLForOverview(ByVal XML As String, ByVal anlType As IxsaLix.Types.Analyse.ApplicantAnalise)

        Dim node As XmlNode
        Dim SR As New XmlDocument()
        SR.LoadXml(XML)

        Dim rChild As XmlElement = CType(SR.SelectSingleNode("RN/topapp"), XmlElement)

        ' Enumerating an XmlElement walks its child nodes, one applicant per node.
        For Each node In rChild

            Dim appEntry As New ApplicantEntry
            appEntry.ApplicantId = CLng(node.ChildNodes.Item(0).InnerText)
            appEntry.Name = node.ChildNodes.Item(1).InnerText
            appEntry.Name = IxsaLix.Data.XML.EntityConverter.Convert(appEntry.Name, True)
            appEntry.Name = Replace(appEntry.Name, "<BR>", " ")
            appEntry.Name = Replace(appEntry.Name, ";", " ")
            appEntry.cnt = CLng(node.ChildNodes.Item(2).InnerText)
            If anlType = IxsaLix.Types.Analyse.ApplicantAnalise.IsAtt Then
                appEntry.maxCnt = CLng(node.ChildNodes.Item(3).InnerText)
            End If

            m_OverviewAppLst.Add(appEntry)
        Next

    End Sub

    ''' <summary>
    ''' Rebuilds the grid from scratch. The column order is check (0), rank (1), name (2), count
    ''' (3). The click handlers read cells 0 and 2 by index, so that order must be kept.
    ''' </summary>
    Private Sub buildAppOverview(ByVal anlType As IxsaLix.Types.Analyse.ApplicantAnalise, ByVal isMemberbased As Boolean)

        Dim appCol As DataGridViewColumn
        Dim checkCol As DataGridViewCheckBoxColumn
        Dim countCol, rankCol As DataGridViewColumn
        Dim idx As Integer = 0
        myAppOverview.lstTopApp.Rows.Clear()
        myAppOverview.lstTopApp.Columns.Clear()

        checkCol = New DataGridViewCheckBoxColumn
        checkCol.Width = 75
        checkCol.HeaderText = LocalisationDb.GetLng(2778)
        checkCol.Name = "clmCheck"


        rankCol = New DataGridViewTextBoxColumn
        rankCol.HeaderCell = New IxsaLix.Controls.SipSortArrowColumnHeaderCell
        rankCol.Width = 55
        rankCol.SortMode = DataGridViewColumnSortMode.Automatic
        rankCol.HeaderText = LocalisationDb.GetLng(1021)
        rankCol.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        rankCol.Name = "clmRank"

        appCol = New DataGridViewTextBoxColumn
        appCol.HeaderCell = New IxsaLix.Controls.SipSortArrowColumnHeaderCell
        appCol.SortMode = DataGridViewColumnSortMode.Automatic
        appCol.HeaderText = LocalisationDb.GetLng(78)
        appCol.Name = "clmApp"

        countCol = New DataGridViewTextBoxColumn
        countCol.HeaderCell = New IxsaLix.Controls.SipSortArrowColumnHeaderCell
        countCol.Width = 90
        countCol.SortMode = DataGridViewColumnSortMode.Automatic
        countCol.HeaderText = LocalisationDb.GetLng(1050)
        countCol.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        countCol.Name = "clmCount"

        'header
        myAppOverview.lstTopApp.Columns.Add(checkCol)
        myAppOverview.lstTopApp.Columns.Add(rankCol)
        myAppOverview.lstTopApp.Columns.Add(appCol)
        myAppOverview.lstTopApp.Columns.Add(countCol)

        'body 

        For Each appEntry As ApplicantEntry In m_OverviewAppLst
            Dim row As New IxsaLix.Controls.SipViewRow
            Dim nameCell As DataGridViewTextBoxCell
            Dim countCell As DataGridViewTextBoxCell
            Dim rankCell As DataGridViewTextBoxCell
            Dim checkCell As DataGridViewCheckBoxCell

            checkCell = New DataGridViewCheckBoxCell
            checkCell.Value = False
            row.Cells.Add(checkCell)
            rankCell = New DataGridViewTextBoxCell
            ' The rank is the 1-based position in server order, so the third entry gets 3. It is
            ' stored in the cell, so it stays with its row after sorting.
            rankCell.Value = idx + 1
            row.Cells.Add(rankCell)
            nameCell = New DataGridViewTextBoxCell
            nameCell.Value = appEntry.Name
            row.Cells.Add(nameCell)
            countCell = New DataGridViewTextBoxCell
            countCell.Value = appEntry.cnt
            row.Cells.Add(countCell)
            myAppOverview.lstTopApp.Rows.Add(idx, row)
            idx += 1
        Next

        ' Shows the highest counts first. The user can re-sort later through the automatic sort
        ' mode.
        myAppOverview.lstTopApp.Sort(myAppOverview.lstTopApp.Columns("clmCount"), System.ComponentModel.ListSortDirection.Descending)

        ' The name column takes the remaining width, and the rank column keeps its fixed width of
        ' 55.
        myAppOverview.lstTopApp.Columns(2).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        myAppOverview.lstTopApp.Columns(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.None

        ' The names of all entries feed the form's smart text box item list.
        Dim smartList As New List(Of String)
        For Each ae As ApplicantEntry In m_OverviewAppLst
            smartList.Add(ae.Name)
        Next

        myAppOverview.textBoxSmrt.ItemList = smartList

        ' The title depends only on isMemberbased, because both analysis types get the same text.
        ' For any other analysis type the title is left unchanged.
        If isMemberbased = True Then

            If anlType = IxsaLix.Types.Analyse.ApplicantAnalise.IsAtt Then
                myAppOverview.Text = LocalisationDb.GetLng(2785)
            ElseIf anlType = IxsaLix.Types.Analyse.ApplicantAnalise.IsLimt Then
                myAppOverview.Text = LocalisationDb.GetLng(2785)
            End If
        Else

            If anlType = IxsaLix.Types.Analyse.ApplicantAnalise.IsAtt Then
                myAppOverview.Text = LocalisationDb.GetLng(2784)
            ElseIf anlType = IxsaLix.Types.Analyse.ApplicantAnalise.IsLimt Then
                myAppOverview.Text = LocalisationDb.GetLng(2784)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Collects the ids of checked rows by matching the displayed name against the list. If two
    ''' entries share a name, both ids are added. The chart uses the stored settings plus the form's
    ''' cumulated checkbox.
    ''' </summary>
    Private Sub Ok_Clicked() Handles myAppOverview.OkClicked

        Dim XML As String = ""
        Dim selApps As New List(Of Long)

        For Each rw As IxsaLix.Controls.SipViewRow In myAppOverview.lstTopApp.Rows
            ' Check cells start as False, so unchecked rows are skipped.
            If CBool(rw.Cells(0).Value) = True Then
                For Each ae As ApplicantEntry In m_OverviewAppLst
                    If ae.Name = CStr(rw.Cells(2).Value) Then
                        selApps.Add(ae.ApplicantId)
                    End If
                Next
            End If
        Next

        If getGraphicalAnlFromServer(selApps, XML) = False Or XML = "" Then
            'Error here
            Dim dia As New IxsaLix.Forms.DialogBox
            dia.ShowError("Server Error in Analyse")
            Exit Sub
        End If

        ' Recreates the chart creator if the field has been cleared. The WithEvents assignment
        ' rehooks appPerYearSearch.
        If myCreator Is Nothing Then
            myCreator = New ChartCreator.Itf(MeGlob.Glob.own, MeGlob.Glob.User)
        End If

        myCreator.CreateAppPerYearAnl(XML, MeGlob.Glob.serverTabId, m_Memberbased, myAppOverview.chkCummulated.Checked, m_DteType)

    End Sub

    ''' <summary>
    ''' Uses the same selection and server request as Ok_Clicked, but hands the reply to the
    ''' applicant exporter instead of the chart creator.
    ''' </summary>
    Private Sub ExcelExport() Handles myAppOverview.ExcelExport

        Dim XML As String = ""
        Dim fName As String = ""
        Dim selApps As New List(Of Long)
        Dim Exl As New InExport.Analyse.ApplicantExport

        For Each rw As IxsaLix.Controls.SipViewRow In myAppOverview.lstTopApp.Rows
            If CBool(rw.Cells(0).Value) = True Then
                For Each ae As ApplicantEntry In m_OverviewAppLst
                    If ae.Name = CStr(rw.Cells(2).Value) Then
                        selApps.Add(ae.ApplicantId)
                    End If
                Next
            End If
        Next

        If getGraphicalAnlFromServer(selApps, XML) = False Or XML = "" Then
            ' Error here
            Dim dia As New IxsaLix.Forms.DialogBox
            dia.ShowError("Server Error in Analyse")
            Exit Sub
        End If

        Exl.Start(XML, fName)

    End Sub

    ''' <summary>
    ''' Passes the chart creator's search request on to this class's listeners unchanged.
    ''' </summary>
    Private Sub appPerYearSearch(ByVal atId As Long, ByVal year As Short, ByVal svrTabId As Long) Handles myCreator.AppPerYearSrch
        RaiseEvent appPerYear(atId, year, svrTabId)
    End Sub

    ''' <summary>
    ''' Closes the overview form if it is still open. A form that is already disposed is left alone.
    ''' </summary>
    Public Sub Dispose()

        If myAppOverview.IsDisposed = False Then
            myAppOverview.Close()
        End If

    End Sub

End Class
