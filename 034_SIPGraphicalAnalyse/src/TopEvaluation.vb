' Runs the top-evaluation analysis. Each public entry point asks the server for the evaluation
' result as one string and passes that string to the chart creator. The two Get functions only
' relay family lists and family years from the server. Every server call first recreates svrTopEv
' if it is Nothing, so the calls need no order among themselves. The chart creator is rebuilt for
' every chart, and its click events are raised again as this class's own events.
Option Strict On
Option Explicit On
Imports ChartCreator
Imports IxsaLix.Types.Analyse
Imports IxsaLix.Forms
Public Class TopEvaluation
    Private svrTopEv As New SipServerComm.ServerTopEvaluation(New SipServerComm.SimpleInterface)

    ''' <summary>
    ''' Raised when a non-yearly chart reports an evaluation, passing the server table id the chart
    ''' was built with.
    ''' </summary>
    Public Event evalSearch(ByVal eval As String, ByVal svrTabId As Long)
    Public Event evalPerYearSearch(ByVal eval As String, ByVal year As Short, ByVal svrTabId As Long)
    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below stay bound to whichever instance is
    ''' assigned here later.
    ''' </summary>
    Private WithEvents chrtCreatr As New Itf(MeGlob.Glob.own, MeGlob.Glob.User)

    ''' <summary>
    ''' startYear and endYear are used only when isYearChart is True and must fit in a Short, or
    ''' CShort throws an OverflowException.
    ''' </summary>
    Public Sub Start(ByVal treeId As Long, ByVal isYearChart As Boolean, ByVal dteType As AnalyseDate, ByVal memLst As Long(), Optional ByVal startYear As Long = 0, Optional ByVal endYear As Long = 0)
        Dim strEvals As String = ""
        Dim getOk As Boolean
        If svrTopEv Is Nothing Then svrTopEv = New SipServerComm.ServerTopEvaluation(New SipServerComm.SimpleInterface)
        If isYearChart Then
            getOk = svrTopEv.GetServerEvaluationsPerYear(MeGlob.Glob.serverTabId, MeGlob.Glob.User.Id, treeId, CShort(startYear), CShort(endYear), strEvals, dteType, memLst)
            ' strEvals stays empty unless the server call fills it, so an empty result counts as a
            ' failure just like a False return. Either way no chart is drawn.
            If Not getOk Or strEvals = "" Then
                Dim meldForm As New IxsaLix.Forms.DialogBox
                meldForm.ShowError("Server Error in Analyse")
                Exit Sub
            End If
        Else
            getOk = svrTopEv.GetServerEvaluations(MeGlob.Glob.serverTabId, MeGlob.Glob.User.Id, treeId, strEvals, memLst)
            If Not getOk Or strEvals = "" Then
                Dim meldForm As New IxsaLix.Forms.DialogBox
                meldForm.ShowError("Server Error in Analyse")
                Exit Sub
            End If
        End If
        ' Assigning a new instance moves the WithEvents handlers from the old chart creator to
        ' this one, so only the newest chart raises evalSearch and evalPerYearSearch.
        chrtCreatr = New Itf(MeGlob.Glob.own, MeGlob.Glob.User)
        chrtCreatr.CreateTopEval(strEvals, MeGlob.Glob.serverTabId, isYearChart, dteType)
    End Sub

    Public Function GetFamYear(ByVal startYear As Short, ByVal endYear As Short, ByVal dteType As AnalyseDate, ByVal memLst As Long()) As FamYear()
        'Gibt von allen Familien die Jahre aus (aus bestimmtem Yearlimit und Chart)
        If svrTopEv Is Nothing Then svrTopEv = New SipServerComm.ServerTopEvaluation(New SipServerComm.SimpleInterface)
        Return svrTopEv.GetFamYear(MeGlob.Glob.serverTabId, MeGlob.Glob.User.Id, startYear, endYear, dteType, memLst)
    End Function

    Public Function GetFam(ByVal memLst As Long()) As Long()
        If svrTopEv Is Nothing Then svrTopEv = New SipServerComm.ServerTopEvaluation(New SipServerComm.SimpleInterface)
        Return svrTopEv.GetFam(MeGlob.Glob.serverTabId, MeGlob.Glob.User.Id, memLst)
    End Function

    ''' <summary>
    ''' Unlike Start, the year range and date type are not passed here, so the chart is always drawn
    ''' as a yearly chart with AnalyseDate.currentDate.
    ''' </summary>
    Public Sub StartUserServerPerYear(ByVal famPrio As FamYear())
        Dim strEvals As String = ""
        Dim getOk As Boolean
        If svrTopEv Is Nothing Then svrTopEv = New SipServerComm.ServerTopEvaluation(New SipServerComm.SimpleInterface)
        getOk = svrTopEv.GetUserServerEvaluationsPerYear(MeGlob.Glob.User.Id, famPrio, strEvals)
        If Not getOk Or strEvals = "" Then
            Dim meldForm As New IxsaLix.Forms.DialogBox
            meldForm.ShowError("Server Error in Analyse")
            Exit Sub
        End If
        chrtCreatr = New Itf(MeGlob.Glob.own, MeGlob.Glob.User)
        chrtCreatr.CreateTopEval(strEvals, MeGlob.Glob.serverTabId, True, AnalyseDate.currentDate)
    End Sub

    ''' <summary>
    ''' This is the non-yearly counterpart of StartUserServerPerYear. It is driven by a list of
    ''' family ids instead of a tree and year range.
    ''' </summary>
    Public Sub StartUserServer(ByVal fam As Long())
        Dim strEvals As String = ""
        Dim getOk As Boolean
        If svrTopEv Is Nothing Then svrTopEv = New SipServerComm.ServerTopEvaluation(New SipServerComm.SimpleInterface)
        getOk = svrTopEv.GetUserServerEvaluations(MeGlob.Glob.User.Id, fam, strEvals)
        If Not getOk Or strEvals = "" Then
            Dim meldForm As New IxsaLix.Forms.DialogBox
            meldForm.ShowError("Server Error in Analyse")
            Exit Sub
        End If
        chrtCreatr = New Itf(MeGlob.Glob.own, MeGlob.Glob.User)
        chrtCreatr.CreateTopEval(strEvals, MeGlob.Glob.serverTabId, False, AnalyseDate.currentDate)
    End Sub

    ''' <summary>
    ''' Relays the chart's event so callers subscribe to this class and never to the chart creator
    ''' itself.
    ''' </summary>
    Private Sub evalSrch(ByVal eval As String, ByVal svrTabId As Long) Handles chrtCreatr.EvalSearch
        RaiseEvent evalSearch(eval, svrTabId)
    End Sub

    Private Sub evalPerYearSrch(ByVal eval As String, ByVal year As Short, ByVal svrTabId As Long) Handles chrtCreatr.EvalPerYearSearch
        RaiseEvent evalPerYearSearch(eval, year, svrTabId)
    End Sub

End Class
