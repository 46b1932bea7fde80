' Fetches legal-status entries from the server for a user and table, then draws them as a pie
' chart. The chart creator's rsSearch event is relayed unchanged as RsSearch.
Imports SipServerComm.SpecificClasses.Analyse
Imports IxsaLix.Types.Analyse

Public Class LegalStatusAnalyse
    Public Event RsSearch(ByVal rs As String, ByVal svrTabId As Long)

    Private WithEvents _chrtCreatr As New ChartCreator
    Private ReadOnly _svrTopLs As New ServerTopLegalStatus

    Public Sub Start(ByVal usrId As Int64, ByVal svrTabId As Long, ByVal isMemberbased As Boolean, Optional ByVal memLst() As Long = Nothing)
        Dim rsEtys As New List(Of LegalStatusEntry)
        ' The server call fills rsEtys. If the call fails, an error box is shown and no chart is
        ' drawn.
        If Not _svrTopLs.GetLegalStatus(usrId, svrTabId, isMemberbased, rsEtys, memLst) Then
            Dim db As New IxsaLix.Forms.DialogBox
            db.ShowError("Server Error in Analyse")
            Return
        End If

        If _chrtCreatr Is Nothing Then
            _chrtCreatr = New ChartCreator
        End If
        _chrtCreatr.CreateRsPie(rsEtys, isMemberbased, svrTabId)
    End Sub

    Private Sub LsSearch(ByVal rs As String, ByVal svrTabId As Long) Handles _chrtCreatr.rsSearch
        RaiseEvent RsSearch(rs, svrTabId)
    End Sub
End Class
