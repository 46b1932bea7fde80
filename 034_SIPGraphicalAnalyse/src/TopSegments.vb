' Builds the segment analysis chart. Build fetches the analysis string through getAnlFromServer,
' treats a failed or empty result as a server error, and then picks the chart mode from
' withoutYears and asPie. Segment clicks in the chart are raised again as this class's own events.
Option Strict On
Option Explicit On

Imports System.Windows.Forms
Imports ChartCreator
Imports IxsaLix.Types.Analyse
Imports IxsaLix.Forms.DialogBox
Partial Public Class TopSegments
    Private WithEvents chrtCreatr As New Itf(MeGlob.Glob.own, MeGlob.Glob.User)
    Private startYear As Short = 0
    Private endYear As Short = 0

    Public Event segment(ByVal segmId As Integer)
    Public Event segmentPerYear(ByVal segmId As Integer, ByVal year As Short)

    ''' <summary>
    ''' asPie only matters when withoutYears is True. For example, withoutYears False with asPie
    ''' True still produces CreateSegAnl(..., False, False).
    ''' </summary>
    Public Sub Build(ByVal segmentId As Long, ByVal strtYr As Short, ByVal endYr As Short, _
      ByVal withoutYears As Boolean, ByVal asPie As Boolean, Optional ByVal dteType As AnalyseDate = AnalyseDate.currentDate)
        Dim strSegmAnl As String = ""
        ' The year bounds are kept in fields before the fetch and are not passed to
        ' getAnlFromServer or CreateSegAnl here.
        startYear = strtYr
        endYear = endYr
        If Not getAnlFromServer(segmentId, withoutYears, strSegmAnl, dteType) Or strSegmAnl = "" Then
            Dim meldForm As New IxsaLix.Forms.DialogBox
            meldForm.ShowError("Server Error in Analyse")
            Exit Sub
        End If
        If withoutYears Then
            ' Unlike TopEvaluation, the existing chart creator is reused and only created when it
            ' is Nothing.
            If chrtCreatr Is Nothing Then chrtCreatr = New Itf(MeGlob.Glob.own, MeGlob.Glob.User)
            If asPie Then
                chrtCreatr.CreateSegAnl(strSegmAnl, dteType, True, True)
            Else
                chrtCreatr.CreateSegAnl(strSegmAnl, dteType, True, False)
            End If

        Else
            If chrtCreatr Is Nothing Then chrtCreatr = New Itf(MeGlob.Glob.own, MeGlob.Glob.User)
            chrtCreatr.CreateSegAnl(strSegmAnl, dteType, False, False)
        End If
    End Sub

    Private Sub segmSearch(ByVal segmId As Integer) Handles chrtCreatr.Segment
        RaiseEvent segment(segmId)
    End Sub

    Private Sub segmPerYearSearch(ByVal segmId As Integer, ByVal year As Short) Handles chrtCreatr.SegmentPerYear
        RaiseEvent segmentPerYear(segmId, year)
    End Sub

End Class
