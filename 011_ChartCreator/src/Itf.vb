' Gives callers one entry point for chart analyses: each Create method makes sure its analysis
' object exists, then hands the data to it. Each analysis's drill-down event is caught here and
' raised again unchanged as a public event, so callers subscribe in one place. The owner window
' goes to Glob.Own. The user from the constructor supplies the Id for the legal-status,
' patents-per-year and countries analyses.
Imports System.Windows.Forms
Imports ChartCreator.Classification
Imports IxsaLix.Types
Imports SipServerComm.SpecificClasses

Public Class Itf
    ''' <summary>
    ''' There is one analysis object per chart kind, created with the instance and reused on every
    ''' later call. Repeated Create calls of one kind reach the same object, and its events keep
    ''' arriving through the handlers below.
    ''' </summary>
    Private WithEvents _ccCrt As New CountriesPerYearAnalise
    Private WithEvents _segmCrt As New SegmentsAnalise
    Private WithEvents _appPerYear As New ApplicantPerYearAnalise
    Private WithEvents _evAnlCrt As New EvaluationAnalise
    Private WithEvents _ipcAnl As New Classification.ClassificationAnalise
    Private WithEvents _chrtCreatr As New ChartCreator

    ''' <summary>
    ''' Each public event carries exactly the arguments of the source event it relays.
    ''' </summary>
    Public Event CcPerYear(ByVal ccId As Integer, ByVal year As Int16, ByVal svrTabId As Long)
    Public Event Segment(ByVal segmId As Integer)
    Public Event SegmentPerYear(ByVal segmId As Integer, ByVal year As Int16)
    Public Event MemPerYearSrch(ByVal year As Int16, ByVal svrTabId As Long)
    Public Event AppPerYearSrch(ByVal atId As Long, ByVal year As Int16, ByVal svrTabId As Long)
    Public Event RsSearch(ByVal rs As String, ByVal svrTabId As Long)
    Public Event EvalSearch(ByVal eval As String, ByVal svrTabId As Long)
    Public Event EvalPerYearSearch(ByVal eval As String, ByVal year As Int16, ByVal svrTabId As Long)

    Private WithEvents _topLegalStatus As New LegalStatusAnalyse
    Private WithEvents _topPatentsPerYear As New PatentsPerYearAnalyse
    Private WithEvents _topCountries As New CountriesAnalyse

    ''' <summary>
    ''' Set only by the constructor. CreateTopLegalStatus, CreateTopPatentsPerYear and
    ''' CreateTopCountries read _usr.Id, so a Nothing user makes those three throw; the IPC methods
    ''' take their user as a parameter instead.
    ''' </summary>
    Private _usr As User

    Public Sub New(ByVal owner As IWin32Window, ByVal usr As User)
        ' The owner window is kept outside this instance, in Glob.Own.
        Glob.Own = owner
        _usr = usr

    End Sub

    Public Sub Open(ByVal pth As String)
        ' The chart creator is re-created only if it was set to Nothing; otherwise the path goes
        ' to the one made at construction.
        If _chrtCreatr Is Nothing Then
            _chrtCreatr = New ChartCreator
        End If
        _chrtCreatr.Open(pth)
    End Sub

    Public Sub CreateCcPerYearAnl(ByVal xml As String, ByVal startYear As Int16, ByVal endYear As Int16, ByVal ccSelLst As List(Of String), ByVal svrTabId As Long, _
                                  ByVal anlType As Analyse.CountryAnalise, ByVal isMemberbased As Boolean, ByVal dteType As Analyse.AnalyseDate)
        ' An empty country selection ends the call with no chart and no message; a Nothing list
        ' would throw here instead.
        If ccSelLst.Count = 0 Then
            Return
        End If

        If _ccCrt Is Nothing Then
            _ccCrt = New CountriesPerYearAnalise
        End If
        ' svrTabId is passed last here, not where it sits in this method's parameters.
        _ccCrt.start(xml, startYear, endYear, ccSelLst, anlType, isMemberbased, dteType, svrTabId)
    End Sub

    Public Sub CreateSegAnl(ByVal xml As String, ByVal dteType As Analyse.AnalyseDate, Optional ByVal withoutYears As Boolean = False, Optional ByVal asPie As Boolean = False)
        If _segmCrt Is Nothing Then
            _segmCrt = New SegmentsAnalise
        End If
        ' withoutYears picks the yearless chart, and only then does asPie matter: (xml, d, True,
        ' True) calls startSimplePie and (xml, d, True, False) calls startSimple. Any call with
        ' withoutYears False uses start with dteType and ignores asPie.
        If withoutYears = True Then
            If asPie = True Then
                _segmCrt.startSimplePie(xml)
            Else
                _segmCrt.startSimple(xml)
            End If
        Else
            _segmCrt.start(xml, dteType)
        End If
    End Sub

    Public Sub CreateAppPerYearAnl(ByVal xml As String, ByVal svrTabId As Long, ByVal isMemberbased As Boolean, ByVal cummulated As Boolean, ByVal dteType As Analyse.AnalyseDate)
        If _appPerYear Is Nothing Then
            _appPerYear = New ApplicantPerYearAnalise
        End If
        ' This analysis takes svrTabId first and xml second, the reverse of this method's order.
        _appPerYear.start(svrTabId, xml, isMemberbased, cummulated, dteType)
    End Sub
    Public Sub CreateTopEval(ByVal xml As String, ByVal svrTabId As Long, yearChart As Boolean, ByVal dteType As Analyse.AnalyseDate)
        If _evAnlCrt Is Nothing Then
            _evAnlCrt = New EvaluationAnalise()
        End If
        _evAnlCrt.Start(xml, yearChart, dteType, svrTabId)
    End Sub

    ''' <summary>
    ''' Both IPC methods share _ipcAnl and use the usr argument, not the constructor's user.
    ''' </summary>
    Public Sub CreateTopIpcPerYear(ByVal usr As User, ByVal clsLst As Dictionary(Of Long, Analyse.ClassPerYearEty), ByVal svrTabId As Long, ByVal isMemberbased As Boolean, ByVal startYear As Int16, ByVal endYear As Int16, ByVal isIpc As Boolean, ByVal dteType As Analyse.AnalyseDate, ByVal memLst() As Long)
        If _ipcAnl Is Nothing Then
            _ipcAnl = New Classification.ClassificationAnalise
        End If
        _ipcAnl.StartPerYear(usr, clsLst, isMemberbased, startYear, endYear, isIpc, dteType, memLst, svrTabId)
    End Sub

    Public Sub CreateTopIpc(ByVal usr As User, ByVal svrTabId As Long, ByVal ipcLst As List(Of Analyse.ClassEty), ByVal isMemberbased As Boolean, ByVal isIpc As Boolean, ByVal memLst() As Long)
        If _ipcAnl Is Nothing Then
            _ipcAnl = New Classification.ClassificationAnalise
        End If
        _ipcAnl.Start(usr, ipcLst, isMemberbased, isIpc, memLst, svrTabId)
    End Sub

    ''' <summary>
    ''' Each handler below raises its source event again with identical arguments. MemPerYearSrch
    ''' comes from the patents-per-year analysis and RsSearch from the legal-status one, and both of
    ''' those relay their own chart creators' events.
    ''' </summary>
    Private Sub CcPerYearSearch(ByVal ccId As Integer, ByVal year As Int16, ByVal svrTabId As Long) Handles _ccCrt.ccPerYear
        RaiseEvent CcPerYear(ccId, year, svrTabId)
    End Sub

    Private Sub SegmSearch(ByVal segmId As Integer) Handles _segmCrt.segment
        RaiseEvent Segment(segmId)
    End Sub

    Private Sub SegmPerYearSearch(ByVal segmId As Integer, ByVal year As Int16) Handles _segmCrt.segmentPerYear
        RaiseEvent SegmentPerYear(segmId, year)
    End Sub

    Private Sub MemPerYearSearch(ByVal year As Int16, ByVal svrTabId As Long) Handles _topPatentsPerYear.MemPerYear
        RaiseEvent MemPerYearSrch(year, svrTabId)
    End Sub

    Private Sub AppPerYearSearch(ByVal atId As Long, ByVal year As Int16, ByVal svrTabId As Long) Handles _appPerYear.appPerYear
        RaiseEvent AppPerYearSrch(atId, year, svrTabId)
    End Sub

    Private Sub RsSrch(ByVal rs As String, ByVal svrTabId As Long) Handles _topLegalStatus.RsSearch
        RaiseEvent RsSearch(rs, svrTabId)
    End Sub

    Private Sub EvalSrch(ByVal eval As String, ByVal svrTabId As Long) Handles _evAnlCrt.evalSearch
        RaiseEvent EvalSearch(eval, svrTabId)
    End Sub

    Private Sub EvalPerYearSrch(ByVal eval As String, ByVal year As Int16, ByVal svrTabId As Long) Handles _evAnlCrt.evalPerYearSearch
        RaiseEvent EvalPerYearSearch(eval, year, svrTabId)
    End Sub

    Public Sub CreateTopLegalStatus(ByVal svrTabId As Long, ByVal isMemberbased As Boolean, Optional ByVal memLst() As Long = Nothing)
        If _topLegalStatus Is Nothing Then
            _topLegalStatus = New LegalStatusAnalyse
        End If
        ' memLst defaults to Nothing and is passed on as given; the two methods below do the same.
        _topLegalStatus.Start(_usr.Id, svrTabId, isMemberbased, memLst)
    End Sub

    Public Sub CreateTopPatentsPerYear(ByVal svrTabId As Long, ByVal startYear As Long, ByVal endYear As Long, ByVal isMemberbased As Boolean, ByVal dteType As Analyse.AnalyseDate, Optional ByVal memLst() As Long = Nothing)
        If _topPatentsPerYear Is Nothing Then
            _topPatentsPerYear = New PatentsPerYearAnalyse
        End If
        _topPatentsPerYear.Start(_usr.Id, svrTabId, startYear, endYear, isMemberbased, dteType, memLst)
    End Sub

    Public Sub CreateTopCountries(ByVal svrTabId As Long, ByVal anlType As Analyse.CountryAnalise, ByVal isMemberbased As Boolean, Optional ByVal memLst() As Long = Nothing)
        If _topCountries Is Nothing Then
            _topCountries = New CountriesAnalyse
        End If
        _topCountries.Start(_usr.Id, svrTabId, anlType, isMemberbased, memLst)
    End Sub
End Class
