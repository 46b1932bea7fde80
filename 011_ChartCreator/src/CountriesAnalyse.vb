' Runs a top-countries analysis. It asks the server for per-country counts, fills in each
' country's display name from the local CountryCode table, shows the countries in a
' CountriesOverviewForm for the user to pick, and passes the kept countries to ChartCreator. Start
' drives this sequence. Names must be filled in before the form is built, because the form shows
' them and unchecked rows are later matched back to countries by that name.
Imports SipServerComm.SpecificClasses
Imports SipServerComm.SpecificClasses.Analyse
Imports IxsaLix.Types
Imports IxsaLix.Types.Analyse
Imports System.Data.OleDb
Imports IxsaLix.Data.Database
Imports IxsaLix.Forms
Imports IxsaLix.Controls
Imports LngSelect
Imports INavOptions

Public Class CountriesAnalyse

  Private WithEvents _chrtCreatr As New ChartCreator
  Private ReadOnly _svrTopCountries As New ServerTopCountries

  '-------------------------------------------------------------------------------
  'Start a top countries analysis
  '-------------------------------------------------------------------------------
  Public Sub Start(usrId As Long, svrTabId As Long, anlType As CountryAnalise, isMemberbased As Boolean, Optional memLst() As Long = Nothing)

    'Get data
    Dim lstCountries As New List(Of CountrySimple)
    ' GetCountries fills lstCountries in place; on failure an error box is shown and no form or
    ' chart follows.
    If Not _svrTopCountries.GetCountries(lstCountries, svrTabId, usrId, anlType, isMemberbased, memLst) Then
      Dim dlg As New DialogBox
      dlg.ShowError("Server Error in Analyse")
      Exit Sub
    End If
    GetCountryCodesForIds(lstCountries)
    Dim frmOv As New CountriesOverviewForm
    BuildFormOverview(frmOv, anlType, isMemberbased, lstCountries)
    ' The chart is built only when the dialog returns OK, which the form's OK button sets; closing
    ' it any other way discards the selection.
    If frmOv.ShowDialog() = Windows.Forms.DialogResult.OK Then
      'Build up final list of countries

      'Make copy because else we are working with reference
      Dim lstFinal As New List(Of CountrySimple)
      For Each c In lstCountries
        lstFinal.Add(c)
      Next

      ' Column 0 holds the checkbox and column 1 the country name, following the column order set
      ' in BuildFormOverview.
      For Each r As SipViewRow In frmOv.lstTopCc.Rows
        If r.Cells(0).Value = False Then
          'Remove country
          Dim delCc As CountrySimple = Nothing
          ' The scan runs to the end, so if several entries share a name the last one is removed,
          ' and only one entry per unchecked row.
          For Each c In lstFinal
            If c.ccNme = r.Cells(1).Value Then delCc = c
          Next
          lstFinal.Remove(delCc)
        End If
      Next

      _chrtCreatr.CreateCountrysChart(lstFinal, anlType, isMemberbased, svrTabId)
    End If

  End Sub

  '-------------------------------------------------------------------------------
  ' Locate the country codes text for the ID
  '-------------------------------------------------------------------------------
  Private Sub GetCountryCodesForIds(ByRef lst As List(Of CountrySimple))

    Dim oConnector As New IxsaLix.Data.Database.Connector
    Dim oRs As RecordSet = Nothing
    Dim dbStr As String = INavOptions.ExtendedInterface.Default.ConstDbPath
    ' If the connection fails, the list is left unchanged.
    If oConnector.Connect(dbStr, True) Then
      If GetRecordset(oConnector, "Select * from CountryCode order by cc", oRs) Then
        ' Each table row is compared against every list entry, so an entry whose ccId has no
        ' matching row keeps its previous name.
        Do While oRs.ReadNext
          For Each c In lst
            If c.ccId = oRs.ValNum("ccId") Then
              c.ccNme = CType(oRs.Value("Text"), String)
            End If
          Next
        Loop
      End If
      ' oRs stays Nothing when GetRecordset finds no rows or fails, so it is closed only when one
      ' was handed out.
      If Not oRs Is Nothing Then oRs.Close()
      oConnector.Close()
    End If

  End Sub

  #Region "Do Update....."
  '---------------------------------------------------------------------------
  ' load recordset
  '---------------------------------------------------------------------------
  Public Function GetRecordset(ByVal inConnector As IxsaLix.Data.Database.Connector, ByVal inSqlQuery As String, ByRef outRecordset As IxsaLix.Data.Database.RecordSet) As Boolean
    ' Returns True and hands out the recordset only when it has rows. An empty recordset is closed
    ' here and outRecordset is left untouched, and any exception yields False. The caller owns a
    ' returned recordset and must close it.
    Dim results As Boolean = False
    Try
      Dim recSet As RecordSet = inConnector.GetRecordSet(inSqlQuery)
      If ((recSet IsNot Nothing) AndAlso recSet.HasRows()) Then
        results = True
        outRecordset = recSet
      ElseIf recSet IsNot Nothing Then
        recSet.Close()
      End If
    Catch ex As Exception
      results = False
    End Try
    Return results
  End Function
  #End Region

  '-------------------------------------------------------------------------------
  'Build initial form with all available countires
  '-------------------------------------------------------------------------------
  Private Sub BuildFormOverview(ByRef frm As CountriesOverviewForm, anlType As CountryAnalise, isMemberbased As Boolean, lst As List(Of CountrySimple))
    Dim cnt As Integer = 0

    frm.lstTopCc.Rows.Clear()
    frm.lstTopCc.Columns.Clear()
    'Create columns
    Dim clmCc As New DataGridViewTextBoxColumn
    clmCc.Width = 100
    clmCc.SortMode = DataGridViewColumnSortMode.Automatic
    clmCc.HeaderText = "CC"
    clmCc.Name = "clmCC"
    Dim clmUse As New DataGridViewCheckBoxColumn
    clmUse.SortMode = DataGridViewColumnSortMode.Automatic
    clmUse.HeaderText = LocalisationDb.GetLng(2778)
    clmUse.Width = 75
    clmUse.Name = "clmUse"
    Dim clmCnt As New DataGridViewTextBoxColumn
    clmCnt.Width = 100
    clmCnt.SortMode = DataGridViewColumnSortMode.Automatic
    clmCnt.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
    clmCnt.HeaderText = LocalisationDb.GetLng(4996)
    clmCnt.Name = "clmCnt"
    'Add columns
    frm.lstTopCc.Columns.Add(clmUse)
    frm.lstTopCc.Columns.Add(clmCc)
    frm.lstTopCc.Columns.Add(clmCnt)

    For Each c In lst
      ' Countries with a count of zero or less get no row, so the user cannot deselect them.
      If c.cnt > 0 Then
        Dim r As New SipViewRow
        Dim ch As New DataGridViewCheckBoxCell
        Dim col As Integer = 0
        'Checkbox
        ch = New DataGridViewCheckBoxCell
        r.Cells.Add(ch)
        'CC
        Dim cel As New DataGridViewTextBoxCell
        cel.Value = c.ccNme
        r.Cells.Add(cel)
        'Cnt
        cel = New DataGridViewTextBoxCell
        cel.Value = c.cnt
        r.Cells.Add(cel)
        frm.lstTopCc.Rows.Add(cnt, r)
        cnt += 1
      End If
    Next
    ' Column 1 is the name column; it takes up the remaining width.
    frm.lstTopCc.Columns(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
    'Sort accordingly
    frm.lstTopCc.Sort(frm.lstTopCc.Columns("clmCnt"), System.ComponentModel.ListSortDirection.Descending)

    'Form text
    If isMemberbased Then
      'Memberbase 
      If anlType = CountryAnalise.Total Then 
        ' Member-based analyses get a title only for Total; any other combination keeps the title
        ' set in the form's constructor.
        frm.Text = LocalisationDb.GetLng(2791)
      End If
    Else
      'Applicant based
      If anlType = CountryAnalise.Total Then 'Top countries
        frm.Text = LocalisationDb.GetLng(2782)
      ElseIf anlType = CountryAnalise.Count Then
        frm.Text = LocalisationDb.GetLng(2795)
      End If
    End If

  End Sub

End Class
