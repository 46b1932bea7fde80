' Requests per-year entries from the server for the given year range and date type, then draws
' them with the chart creator. The creator's memPerYear event is relayed unchanged as MemPerYear.
Imports SipServerComm.SpecificClasses.Analyse
Imports IxsaLix.Types.Analyse

Public Class PatentsPerYearAnalyse
    Public Event MemPerYear(ByVal year As Int16, ByVal svrTabId As Long)

    Private ReadOnly _svrTopPatents As New ServerTopPatentsPerYear
    Private WithEvents _chrtCreatr As New ChartCreator

    Public Sub Start(ByVal usrId As Int64, ByVal svrTabId As Long, ByVal startYear As Long, ByVal endYear As Long, ByVal isMemberbased As Boolean, ByVal dteType As AnalyseDate, Optional ByVal memLst() As Long = Nothing)
        Dim pPyEtys As New List(Of YearAnaliseEntry)
        ' The server call takes svrTabId before usrId, the reverse of Start's order. On failure an
        ' error box appears and no chart is drawn.
        If Not _svrTopPatents.GetPatentsPerYear(svrTabId, usrId, isMemberbased, startYear, endYear, pPyEtys, dteType, memLst) Then
            Dim db As New IxsaLix.Forms.DialogBox
            db.ShowError("Server Error in Analyse")
            Return
        End If

        If _chrtCreatr Is Nothing Then
            _chrtCreatr = New ChartCreator
        End If
        _chrtCreatr.CreateMemPerYearChart(pPyEtys, isMemberbased, dteType, svrTabId)
    End Sub

    Private Sub MemPerYearSearch(ByVal year As Int16, ByVal svrTabId As Long) Handles _chrtCreatr.memPerYear
        RaiseEvent MemPerYear(year, svrTabId)
    End Sub
End Class
