' Builds charts from analysis result lists, shows each one in a new ChartForm, and passes the
' form's search requests on as its own events. Every public Create method follows the same order:
' create a ChartForm, CreateArea to set up the single 3D chart area, an Insert method to add
' x-axis labels, series and points, CreateTitle, ModifyArea for axis fonts, a scan of the input
' for its largest value, and ChangeInterval to pick a y-axis step from that value. Each Create
' method then calls Show and setInterval. The chrtFrm field is the shared state that all private
' helpers draw into, so they always act on the most recently created form. Points use X positions
' 1, 2, 3 and so on, and each custom axis label spans 0.8 to 1.2 around its point.
Imports System.Windows.Forms.DataVisualization.Charting
Imports GlobModule
Imports GlobalDeclarations
Imports ChartCreatorICompare
Imports LngSelect.LocalisationDb
Imports IxsaLix.Types.Analyse
Imports IPCSelect


''' <summary>
''' One instance can open several chart windows one after another. The helpers draw only into the
''' form last assigned to chrtFrm, and only that form's events are forwarded.
''' </summary>
Public Class ChartCreator
    ''' <summary>
    ''' Because this field is WithEvents, assigning a new form detaches the Handles methods in the
    ''' Search Events region from the old form and attaches them to the new one. Older chart windows
    ''' that are still open no longer have their search clicks forwarded.
    ''' </summary>
    Dim WithEvents chrtFrm As ChartForm
    Private chart As New Chart
    Private m_Rnd As New Random
    '####################################################################################################################
    Public Event ccPerYear(ccId As Integer, year As Int16, svrTabId As Long)
    Public Event segment(segmId As Integer)
    Public Event segmentPerYear(segmId As Integer, year As Int16)
    Public Event memPerYear(year As Int16, svrTabId As Long)
    Public Event appPerYear(atId As Long, year As Int16, svrTabId As Long)
    Public Event rsSearch(rs As String, svrTabId As Long)
    Public Event evalSearch(eval As String, svrTabId As Long)
    Public Event evalPerYearSearch(eval As String, year As Int16, svrTabId As Long)
    '####################################################################################################################
    Public Sub Open(pth As String)
        ' A saved chart is not bound to a server table, so 0 is passed as the table id.
        chrtFrm = New ChartForm(0, ChartType.SavedChart)
        CreateArea()
        ModifyArea()
        ' CreateArea and ModifyArea run first, so the chart area and axis fonts already exist when
        ' the serializer applies the saved file to the same chart.
        chrtFrm.Chart.Serializer.Load(pth)
        ' Glob.Own is passed as the owner window. As in every Create method, setInterval is called
        ' only after the form has been shown.
        chrtFrm.Show(Glob.Own)
        chrtFrm.setInterval()

    End Sub

    '####################################################################################################################
    Public Sub CreateAppPerYearChart(svrTabId As Long, lst As List(Of AppPerYearAppEntry), isMemberbased As Boolean, cummulated As Boolean, dteType As AnalyseDate)
        ' maxVal holds the largest value the chart will plot and is what ChangeInterval uses to
        ' choose the y-axis step; localMaxVal is the per-entry value.
        Dim maxVal As Long = 0
        Dim localMaxVal As Long = 0
        Dim dteTypeStr As String = ""
        ' Picks the localised caption for the date basis that is appended to the title in
        ' brackets. A value not listed here leaves the string empty, and the title then ends in "
        ' ()".
        If dteType = AnalyseDate.ApplicationDate Then
            dteTypeStr = GetLng(2419) 'Anmeldedatum
        ElseIf dteType = AnalyseDate.OpeningDate Then
            dteTypeStr = GetLng(1862) 'Eröffnungsdatum
        ElseIf dteType = AnalyseDate.DeadDate Then
            dteTypeStr = GetLng(2228) 'Datum Endstatus
        ElseIf dteType = AnalyseDate.PublishedDate Then
            dteTypeStr = GetLng(190) 'Publikationsdatum
        ElseIf dteType = AnalyseDate.GrantDate Then
            dteTypeStr = GetLng(2420) 'Erteilungsdatum
        End If

        ' Sorting happens before InsertAppAnlValues because that method creates one series per
        ' entry in list order, and it then fills the series by that same index.
        lst.Sort(New AppEtyComparer)
        chrtFrm = New ChartForm(svrTabId, ChartType.AppPerYear)
        chrtFrm.CummulatedChart = cummulated
        CreateArea()
        ' Must follow CreateArea, because the insert writes custom labels into ChartAreas(0),
        ' which CreateArea has just recreated.
        InsertAppAnlValues(lst, cummulated)
        If isMemberbased Then
            ' The member-based flag only switches the title text; the data and chart type are the
            ' same either way.
            CreateTitle(GetLng(2785) & " (" & dteTypeStr & ")")
        Else
            CreateTitle(GetLng(2784) & " (" & dteTypeStr & ")")
        End If
        ModifyArea()

        'get max count from all
        For Each appEty As AppPerYearAppEntry In lst
            ' A cumulated chart ends each series at the entry's total, so the maximum is the
            ' largest per-entry sum. For example, years 2, 5 and 1 give a top of 8. A plain column
            ' chart peaks at its largest single year, which is 5 for the same data.
            If cummulated = True Then
                localMaxVal = 0
                For Each yearEty As AppPerYearAppEntry.AppPerYearYearEntry In appEty.years
                    localMaxVal += yearEty.cnt
                Next
                If localMaxVal > maxVal Then
                    maxVal = localMaxVal
                End If
            Else
                localMaxVal = 0
                For Each yearEty As AppPerYearAppEntry.AppPerYearYearEntry In appEty.years
                    If localMaxVal < yearEty.cnt Then
                        localMaxVal = yearEty.cnt
                    End If
                Next
                If localMaxVal > maxVal Then
                    maxVal = localMaxVal
                End If
            End If
        Next

        ' The y-axis step is chosen from the overall maximum across all entries, not from any
        ' single series.
        ChangeInterval(maxVal)

        chrtFrm.Show(Glob.Own)
        chrtFrm.setInterval()


    End Sub

    '####################################################################################################################
    Public Sub CreateMemPerYearChart(lst As List(Of YearAnaliseEntry), isMembased As Boolean, dteType As AnalyseDate, svrTabId As Long)
        Dim maxVal As Long = 0
        Dim datetypeStr As String = ""
        ' These are separate Ifs rather than an ElseIf chain, but AnalyseDate has one value at a
        ' time, so at most one assignment applies.
        If dteType = AnalyseDate.ApplicationDate Then datetypeStr = GetLng(2419) 'Anmeldedatum
        If dteType = AnalyseDate.OpeningDate Then datetypeStr = GetLng(1862) 'Eröffnungsdatum
        If dteType = AnalyseDate.DeadDate Then datetypeStr = GetLng(2228) 'Datum Endstatus
        If dteType = AnalyseDate.PublishedDate Then datetypeStr = GetLng(190) 'Publikationsdatum
        If dteType = AnalyseDate.GrantDate Then datetypeStr = GetLng(2420) 'Erteilungsdatum
        chrtFrm = New ChartForm(svrTabId, ChartType.MemPerYear)
        CreateArea()
        InsertMemPerYearAnlValues(lst)
        If isMembased = True Then
            CreateTitle(GetLng(2793) & " (" & datetypeStr & ")") 'Mitgliederanzahl per Jahr
        Else
            CreateTitle(GetLng(2794) & " (" & datetypeStr & ")") 'Mitglieder-Chance Anzahl per Jahr
        End If
        ModifyArea()

        'get max count from all
        For Each yearEty As YearAnaliseEntry In lst
            ' The maximum is the largest single year count, which matches the one Count column
            ' series that InsertMemPerYearAnlValues draws.
            If yearEty.cnt > maxVal Then
                maxVal = yearEty.cnt
            End If
        Next

        ChangeInterval(maxVal)
        chrtFrm.Show(Glob.Own)
        chrtFrm.setInterval()

    End Sub

    '####################################################################################################################
    Public Sub CreateSegmAnlChart(lst As List(Of SegmentEntry), dteType As AnalyseDate, chrtType As ChartType)
        Dim maxVal As Integer = 0
        Dim datetypeStr As String = ""
        Dim localMaxVal As Integer = 0

        If dteType = AnalyseDate.ApplicationDate Then
            datetypeStr = GetLng(2419) 'Anmeldedatum
        ElseIf dteType = AnalyseDate.OpeningDate Then
            datetypeStr = GetLng(1862) 'Eröffnungsdatum
        ElseIf dteType = AnalyseDate.DeadDate Then
            datetypeStr = GetLng(2228) 'Datum Endstatus
        ElseIf dteType = AnalyseDate.PublishedDate Then
            datetypeStr = GetLng(190) 'Publikationsdatum
        ElseIf dteType = AnalyseDate.GrantDate Then
            datetypeStr = GetLng(2420) 'Erteilungsdatum
        End If

        ' Sorting with SegmentEntryComparer fixes the order in which series are created and
        ' coloured, because SetColors assigns colours by series position.
        lst.Sort(New SegmentEntryComparer)
        chrtFrm = New ChartForm(0, chrtType)
        ' Segment charts are always drawn as running totals, so the form is marked as cumulated
        ' whatever chart type the caller passes in.
        chrtFrm.CummulatedChart = True
        CreateArea()
        InsertSegmAnlValues(lst)
        CreateTitle(GetLng(2659) & " (" & datetypeStr & ")") 'Segmente per Jahr

        ModifyArea()

        'get max count from all
        For Each sgtEty As SegmentEntry In lst
            ' The sum of a segment's year counts equals its last cumulative point. For example,
            ' years 3, 5 and 2 plot as 3, 8 and 10, so 10 is the candidate maximum.
            localMaxVal = 0
            For Each yearEty As SegmentEntry.SegmentEntryYearCnt In sgtEty.years
                localMaxVal += yearEty.cnt
            Next
            If localMaxVal > maxVal Then
                maxVal = localMaxVal
            End If
        Next

        ' The SplineArea series are set to a LineTension of 0 on every point, so the running
        ' totals are joined by straight segments instead of curves. This runs after
        ' InsertSegmAnlValues because the points must already exist.
        For Each ser As Series In chrtFrm.Chart.Series
            For Each dp As DataPoint In ser.Points
                dp("LineTension") = "0.0"
            Next
        Next
        ChangeInterval(maxVal)
        chrtFrm.Show(Glob.Own)
        chrtFrm.setInterval()
    End Sub

    '####################################################################################################################
    Public Sub CreateSegmAnlChartSimple(lst As List(Of SegmentEntryWithRs), chrtTyp As ChartType)
        Dim maxVal As Long = 0
        ' The filtered segment list is stored in the shared Glob object before the form is built,
        ' so it stays reachable from code outside this class after the call returns.
        Glob.SimpleSegmIdLst = lst
        chrtFrm = New ChartForm(0, chrtTyp)
        CreateArea()
        InserSegmAnlValuesSimple(lst)

        CreateTitle(GetLng(2665)) 'Segmente (gefiltert)
        ModifyArea()

        ' The y-axis step is based on each segment's cnt value, not on the height of its four
        ' stacked columns.
        For Each sgtEty As SegmentEntryWithRs In lst
            If sgtEty.cnt > maxVal Then
                maxVal = sgtEty.cnt
            End If
        Next

        ChangeInterval(maxVal)
        chrtFrm.Show(Glob.Own)
        chrtFrm.setInterval()

    End Sub

    '####################################################################################################################
    Public Sub CreateRsPie(lst As List(Of LegalStatusEntry), isMemberbased As Boolean, svrTabId As Long)
        Dim maxVal As Long = 0

        chrtFrm = New ChartForm(svrTabId, ChartType.RsPie)
        CreateArea()
        InsertRsAnlValuesPie(lst)
        If isMemberbased = True Then
            CreateTitle(GetLng(2787)) 'Mitgliederanzahl RS-Status
        Else
            CreateTitle(GetLng(2786)) 'Erfindungsanzahl RS-Status
        End If
        ModifyArea()

        ' The maximum is taken over all four status counts of every entry. For example, Dead 40,
        ' Published 120, Granted 75 and Utility 3 give 120, so ChangeInterval picks a step of 50.
        For Each lStsEty As LegalStatusEntry In lst
            If lStsEty.Dead > maxVal Then
                maxVal = lStsEty.Dead
            End If
            If lStsEty.Published > maxVal Then
                maxVal = lStsEty.Published
            End If
            If lStsEty.Granted > maxVal Then
                maxVal = lStsEty.Granted
            End If
            If lStsEty.Utility > maxVal Then
                maxVal = lStsEty.Utility
            End If

        Next
        ChangeInterval(maxVal)
        chrtFrm.Show(Glob.Own)
        chrtFrm.setInterval()

    End Sub

    '####################################################################################################################
    Public Sub CreateSegmAnlChartSimplePie(lst As List(Of SegmentEntryWithRs), chrtTyp As ChartType)
        Dim maxVal As Long = 0

        ' The same shared list is stored as in the column variant, so both chart types leave
        ' Glob.SimpleSegmIdLst set to the list now shown.
        Glob.SimpleSegmIdLst = lst
        chrtFrm = New ChartForm(0, chrtTyp)
        CreateArea()
        InsertSegmAnlValuesSimplePie(lst)
        CreateTitle(GetLng(2665)) 'Segmente (gefiltert)
        ModifyArea()
        For Each sgtEty As SegmentEntryWithRs In lst
            If sgtEty.cnt > maxVal Then
                maxVal = sgtEty.cnt
            End If
        Next
        ChangeInterval(maxVal)

        chrtFrm.Show(Glob.Own)
        chrtFrm.setInterval()


    End Sub

    '####################################################################################################################
    Public Sub CreateEvAnlChartPie(lst As List(Of EvEntry), svrTabId As Long)
        Dim maxVal As Long = 0

        chrtFrm = New ChartForm(svrTabId, ChartType.EvalPie)
        CreateArea()
        InsertEvAnlValuesPie(lst)
        CreateTitle(GetLng(2789)) 'Wertung
        ModifyArea()
        ' The largest single evaluation count sets the y-axis step, even though the chart is drawn
        ' as a pie.
        For Each evEty As EvEntry In lst
            If evEty.cnt > maxVal Then
                maxVal = evEty.cnt
            End If
        Next
        ChangeInterval(maxVal)

        chrtFrm.Show(Glob.Own)
        chrtFrm.setInterval()

    End Sub

    '####################################################################################################################
    Public Sub CreateEvAnlChartYears(lst As List(Of EvEntry), dteType As AnalyseDate, svrTabId As Long)
        Dim maxVal As Long = 0
        Dim dteTypeStr As String = ""
        ' Same date caption lookup as the other per-year charts; an unlisted date type gives an
        ' empty caption.
        If dteType = AnalyseDate.ApplicationDate Then dteTypeStr = GetLng(2419)
        If dteType = AnalyseDate.OpeningDate Then dteTypeStr = GetLng(1862)
        If dteType = AnalyseDate.DeadDate Then dteTypeStr = GetLng(2228)
        If dteType = AnalyseDate.PublishedDate Then dteTypeStr = GetLng(190)
        If dteType = AnalyseDate.GrantDate Then dteTypeStr = GetLng(2420)

        chrtFrm = New ChartForm(svrTabId, ChartType.EvalPerYear)
        ' Evaluation year charts are always drawn as running totals, which is why the maximum
        ' below uses GetAllYearsCummulated rather than a single year count.
        chrtFrm.CummulatedChart = True
        CreateArea()
        InsertEvAnlValuesYears(lst)
        CreateTitle(GetLng(2788) & " (" & dteTypeStr & ")")
        ModifyArea()
        For Each evEty As EvEntry In lst
            ' Each evaluation's GetAllYearsCummulated value is compared, and the largest one
            ' becomes the y-axis maximum.
            If evEty.GetAllYearsCummulated > maxVal Then
                maxVal = evEty.GetAllYearsCummulated
            End If
        Next
        ChangeInterval(maxVal)

        chrtFrm.Show(Glob.Own)
        chrtFrm.setInterval()

    End Sub

    '####################################################################################################################
    Public Sub CreateCountrysPerYearChart(lst As List(Of CountriesPerYearsYear), anlType As CountryAnalise, isMemberbased As Boolean, dteType As AnalyseDate, svrTabId As Long)
        Dim maxVal As Integer = 0
        Dim datetypeStr As String = ""
        If dteType = AnalyseDate.ApplicationDate Then datetypeStr = GetLng(2419) 'Anmeldedatum
        If dteType = AnalyseDate.OpeningDate Then datetypeStr = GetLng(1862) 'Eröffnungsdatum
        If dteType = AnalyseDate.DeadDate Then datetypeStr = GetLng(2228) 'Datum Endstatus
        If dteType = AnalyseDate.PublishedDate Then datetypeStr = GetLng(190) 'Publikationsdatum
        If dteType = AnalyseDate.GrantDate Then datetypeStr = GetLng(2420) 'Erteilungsdatum
        chrtFrm = New ChartForm(svrTabId, ChartType.MemPerCcPerYear)

        CreateArea()
        InsertCountryPerYearValues(lst)
        If isMemberbased = True Then
            ' The title is set only for the combinations of member basis and analysis type that
            ' are listed here.
            If anlType = CountryAnalise.Ipr Then CreateTitle(GetLng(2790) & " (" & datetypeStr & ")") 'Mitglieder per Land per Jahr
        Else
            If anlType = CountryAnalise.Ipr Then CreateTitle(GetLng(2781) & " (" & datetypeStr & ")") 'Erfindungen per Land per Jahr
            If anlType = CountryAnalise.Src Then CreateTitle(GetLng(2792) & " (" & datetypeStr & ")")  'Referenzen per Land per Jahr
        End If
        ModifyArea()
        ' InsertCountryPerYearValues already gives every series the cylinder style; this line sets
        ' it on the first series again.
        chrtFrm.Chart.Series(0)("DrawingStyle") = "Cylinder"

        For Each yearEty As CountriesPerYearsYear In lst
            For Each ctryEty As CountriesPerYearsYear.CountriesPerYearCountry In yearEty.ccLst
                ' Only countries flagged use are counted, because only those received a series in
                ' InsertCountryPerYearValues. Skipped countries cannot push the y-axis step up.
                If ctryEty.use = True Then
                    If ctryEty.cnt > maxVal Then
                        maxVal = ctryEty.cnt
                    End If
                End If
            Next
        Next

        ChangeInterval(maxVal)

        chrtFrm.Show(Glob.Own)
        chrtFrm.setInterval()

    End Sub

    '####################################################################################################################
    Public Sub CreateCountrysChart(lst As List(Of CountrySimple), anlType As CountryAnalise, isMemberbased As Boolean, svrTabId As Long)
        Dim maxVal As Long = 0

        chrtFrm = New ChartForm(svrTabId, ChartType.CountryPie)
        CreateArea()
        InsertCountryPieValues(lst)
        If isMemberbased = True Then
            If anlType = CountryAnalise.Ipr Then CreateTitle(GetLng(2791)) 'Mitgliederanzahl Länder
        Else
            If anlType = CountryAnalise.Ipr Then CreateTitle(GetLng(2782)) 'Erfindungsanzahl Länder
            If anlType = CountryAnalise.Src Then CreateTitle(GetLng(2795)) 'Referenzanzahl Länder
        End If
        ModifyArea()

        For Each ccEty As CountrySimple In lst
            If ccEty.cnt > maxVal Then
                maxVal = ccEty.cnt
            End If
        Next
        ChangeInterval(maxVal)

        chrtFrm.Show(Glob.Own)
        chrtFrm.setInterval()

    End Sub

    '####################################################################################################################
    Public Sub CreateIpcClassesPerYearChart(lst As Dictionary(Of Long, ClassPerYearEty), isMemberbased As Boolean, isIpc As Boolean, isCummulated As Boolean, dteType As AnalyseDate, svrTabId As Long)
        Dim maxVal As Integer = 0
        Dim dateTypeStr As String = ""
        If dteType = AnalyseDate.ApplicationDate Then dateTypeStr = GetLng(2419) 'Anmeldedatum
        If dteType = AnalyseDate.OpeningDate Then dateTypeStr = GetLng(1862) 'Eröffnungsdatum
        If dteType = AnalyseDate.DeadDate Then dateTypeStr = GetLng(2228) 'Datum Endstatus
        If dteType = AnalyseDate.PublishedDate Then dateTypeStr = GetLng(190) 'Publikationsdatum
        If dteType = AnalyseDate.GrantDate Then dateTypeStr = GetLng(2420) 'Erteilungsdatum

        chrtFrm = New ChartForm(svrTabId, ChartType.ClassifPerYear)
        ' The cumulated flag controls both the form property and the chart type chosen in
        ' InsertIpcPerYearValues: SplineArea when cumulated, cylinder columns otherwise.
        chrtFrm.CummulatedChart = isCummulated
        CreateArea()
        InsertIpcPerYearValues(lst, isCummulated)
        If isIpc = True Then
            If isMemberbased = True Then
                CreateTitle("Ipc-Klassen (" & dateTypeStr & ")")
            Else
                CreateTitle("Ipc-Klassen (" & dateTypeStr & ")")
            End If
        Else
            If isMemberbased = True Then
                CreateTitle("Cpc-Klassen (" & dateTypeStr & ")")
            Else
                CreateTitle("Cpc-Klassen (" & dateTypeStr & ")")
            End If
        End If
        ModifyArea()
        ' Cylinder drawing applies to column series only, so the style is set here just for the
        ' non-cumulated case.
        If isCummulated = False Then
            chrtFrm.Chart.Series(0)("DrawingStyle") = "Cylinder"
        End If


        ' Every class entry's GetAllYearsCummulated value is compared, including entries whose use
        ' flag is off and which therefore have no series.
        For Each cEty As ClassPerYearEty In lst.Values
            If cEty.GetAllYearsCummulated > maxVal Then
                maxVal = cEty.GetAllYearsCummulated
            End If
        Next
        ChangeInterval(maxVal)

        chrtFrm.Show(Glob.Own)
        chrtFrm.setInterval()

    End Sub

    '####################################################################################################################
    Public Sub CreateIpcClassesChart(lst As List(Of ClassEty), isMemberbased As Boolean, isIpc As Boolean, svrTabId As Long)
        Dim maxVal As Integer = 0

        chrtFrm = New ChartForm(svrTabId, ChartType.Classif)
        ' A class count chart is never cumulated; it has one column per used class.
        chrtFrm.CummulatedChart = False
        CreateArea()
        InsertIpcValues(lst, isIpc)
        If isIpc = True Then
            If isMemberbased = True Then
                CreateTitle("IPC")
            Else
                CreateTitle("IPC")
            End If
        Else
            If isMemberbased = True Then
                CreateTitle("CPC")
            Else
                CreateTitle("CPC")
            End If
        End If

        ModifyArea()
        ' InsertIpcValues already sets the cylinder style on this single series, so this line
        ' repeats that setting.
        chrtFrm.Chart.Series(0)("DrawingStyle") = "Cylinder"

        ' Cnt is compared for all entries, whether or not their Use flag gave them a column.
        For Each iEty As ClassEty In lst
            If iEty.Cnt > maxVal Then
                maxVal = iEty.Cnt
            End If
        Next
        ChangeInterval(maxVal)

        chrtFrm.Show(Glob.Own)
        chrtFrm.setInterval()


    End Sub

    '####################################################################################################################
    Public Sub CreateChart()
        ' This method does not create a form. It reuses whatever form chrtFrm currently holds, so
        ' it depends on an earlier Open or Create call having assigned one.
        chrtFrm.Chart.BackColor = Color.WhiteSmoke
        CreateArea()
        ModifyArea()
        chrtFrm.Show(Glob.Own)
        chrtFrm.setInterval()
    End Sub

    '####################################################################################################################
    Private Sub CreateArea()
        ' Rebuilds the chart with exactly one area. Every later ChartAreas(0) access in the insert
        ' methods, ModifyArea and ChangeInterval relies on that area being index 0.
        Dim carea As New ChartArea()
        chrtFrm.Chart.ChartAreas.Clear()

        ' The two named check-box images are added only when missing, so calling CreateArea twice
        ' on the same chart, as Open or CreateChart can, never adds duplicates.
        If chrtFrm.Chart.Images.FindByName("CheckBoxChecked") Is Nothing Then
            chrtFrm.Chart.Images.Add(
                New NamedImage("CheckBoxChecked", My.Resources.check_box_checked))
        End If
        If chrtFrm.Chart.Images.FindByName("CheckBoxUnchecked") Is Nothing Then
            chrtFrm.Chart.Images.Add(
                New NamedImage("CheckBoxUnchecked", My.Resources.check_box_unchecked))
        End If


        chrtFrm.Chart.BackColor = Color.WhiteSmoke
        ' The area is drawn in 3D with a slight tilt and rotation. Pie slices and cylinder columns
        ' are therefore shown with depth.
        carea.Area3DStyle.Enable3D = True
        carea.Area3DStyle.LightStyle = LightStyle.Realistic
        carea.Area3DStyle.Perspective = 1
        carea.Area3DStyle.Inclination = 15
        carea.Area3DStyle.Rotation = 12
        carea.BackColor = Color.Transparent
        ' User cursors and range selection are enabled on both axes, so the user can select an
        ' area of the chart with the mouse.
        carea.CursorX.IsUserEnabled = True
        carea.CursorX.IsUserSelectionEnabled = True
        carea.CursorY.IsUserEnabled = True
        carea.CursorY.IsUserSelectionEnabled = True
        chrtFrm.Chart.ChartAreas.Add(carea)

    End Sub

    '####################################################################################################################
    Private Sub ModifyArea()
        ' Must run after CreateArea because it writes to ChartAreas(0). It sets an x-axis step of
        ' 2, 13-pixel Arial labels on the X, Y and secondary Y axes, and tilts x labels 45 degrees
        ' so long year or name labels do not overlap.
        chrtFrm.Chart.ChartAreas(0).AxisX.Interval = 2
        chrtFrm.Chart.ChartAreas(0).AxisX.LabelStyle.Font = New Font("Arial", 13, FontStyle.Regular, GraphicsUnit.Pixel)
        chrtFrm.Chart.ChartAreas(0).AxisY.LabelStyle.Font = New Font("Arial", 13, FontStyle.Regular, GraphicsUnit.Pixel)
        chrtFrm.Chart.ChartAreas(0).AxisX.LabelStyle.Angle = 45
        chrtFrm.Chart.ChartAreas(0).AxisY2.LabelStyle.Font = New Font("Arial", 13, FontStyle.Regular, GraphicsUnit.Pixel)

    End Sub

    '####################################################################################################################
    Private Sub CreateTitle(ByVal titleStr As String)
        ' Clears existing titles first, so a chart always carries exactly one title, docked at the
        ' top.
        Dim titleChart As New Title()
        chrtFrm.Chart.Titles.Clear()
        titleChart.BackColor = Color.Transparent
        titleChart.BorderColor = Color.Maroon
        titleChart.BorderDashStyle = ChartDashStyle.Dash
        titleChart.BorderWidth = 1
        titleChart.Docking = Docking.Top
        titleChart.Font = New Font("Verdana", 16, FontStyle.Bold, GraphicsUnit.Pixel)
        titleChart.TextStyle = TextStyle.Shadow
        titleChart.ForeColor = Color.Black
        titleChart.Text = titleStr
        chrtFrm.Chart.Titles.Add(titleChart)
        ' The same text becomes the window caption, so the form's title bar matches the chart
        ' heading.
        chrtFrm.Text = titleStr
    End Sub

    '####################################################################################################################
    Private Sub SetColors(Optional isDataPoint As Boolean = False)
        ' Colours come from a fixed palette of nine, used in order. With isDataPoint set, the
        ' points of the first series are coloured, which gives each pie slice its own colour;
        ' otherwise each series is coloured.
        Dim colorList As New List(Of Color)
        Dim loopCounter As Integer = 0
        colorList.Add(Color.FromArgb(&HFF0080FF))
        colorList.Add(Color.OrangeRed)
        colorList.Add(Color.Yellow)
        colorList.Add(Color.FromArgb(&HFF18D134))
        colorList.Add(Color.Orange)
        colorList.Add(Color.FromArgb(&HFF55CDF4))
        colorList.Add(Color.FromArgb(&HFF8365B4))
        colorList.Add(Color.GreenYellow)
        colorList.Add(Color.LimeGreen)



        If isDataPoint = True Then
            For Each dp As DataPoint In chrtFrm.Chart.Series(0).Points
                ' The counter wraps to 0 at nine, matching the palette size. With 11 series, the
                ' 10th and 11th reuse the first two colours.
                If loopCounter = 9 Then loopCounter = 0
                dp.Color = colorList.Item(loopCounter)
                loopCounter += 1
            Next

        Else

            For Each serie As Series In chrtFrm.Chart.Series
                If loopCounter = 9 Then loopCounter = 0
                serie.Color = colorList.Item(loopCounter)
                loopCounter += 1
            Next
        End If

    End Sub

    '####################################################################################################################
    Private Function RandomRGBColor() As Color
        Return Color.FromArgb( _
          225, _
          m_Rnd.Next(0, 255), _
          m_Rnd.Next(0, 255), _
          m_Rnd.Next(0, 255))
    End Function

    '####################################################################################################################
    Private Sub InsertMemPerYearAnlValues(lst As List(Of YearAnaliseEntry))
        Dim loopCount As Integer = 0
        Dim hCount As Integer = 0
        Dim chrtReg As Series
        Dim x As Integer = 0
        Dim startPos As Double
        Dim stopPos As Double

        ' put in x-axis labels
        For Each yearEty As YearAnaliseEntry In lst
            ' Each label covers 0.8 to 1.2 around the point's X value. The third year, with
            ' loopCount 2, gets 2.8 to 3.2, centred on X = 3, where the third column is placed.
            startPos = 0.8
            stopPos = 1.2
            startPos = startPos + loopCount
            stopPos = stopPos + loopCount
            ' The Int16 year is passed where CustomLabels.Add expects text, so it is converted
            ' implicitly to its decimal string.
            chrtFrm.Chart.ChartAreas(0).AxisX.CustomLabels.Add(startPos, stopPos, yearEty.year)
            loopCount += 1
        Next

        ' Member counts use one series named Count; every year becomes one column in it.
        chrtReg = New Series
        chrtReg.Name = "Count"
        chrtReg.AxisLabel = "Count"
        chrtFrm.Chart.Series.Add(chrtReg)

        For Each ser As Series In chrtFrm.Chart.Series
            ser.ChartType = SeriesChartType.Column
        Next

        hCount = 0
        loopCount = 0

        For Each yearEty As YearAnaliseEntry In lst
            hCount += 1
            ' hCount starts at 1, so the n-th year sits at X = n under the label built for it in
            ' the first loop.
            chrtFrm.Chart.Series(0).Points.AddXY(hCount, yearEty.cnt)
            loopCount += 1
        Next

        SetColors(False)

    End Sub

    '####################################################################################################################
    Private Sub InsertSegmAnlValues(lst As List(Of SegmentEntry))
        Dim loopCount As Integer = 0
        Dim hCount As Integer = 0
        Dim cumultaedCount As Integer = 0
        Dim chrtReg As Series
        Dim startPos As Double
        Dim stopPos As Double

        ' An empty list exits before any label is read from lst(0), leaving the chart without
        ' series.
        If lst.Count < 1 Then Exit Sub

        ' put in x-axis labels
        For Each yearEty As SegmentEntry.SegmentEntryYearCnt In lst(0).years
            startPos = 0.8
            stopPos = 1.2
            startPos = startPos + loopCount
            stopPos = stopPos + loopCount
            chrtFrm.Chart.ChartAreas(0).AxisX.CustomLabels.Add(startPos, stopPos, yearEty.year)
            loopCount += 1
        Next

        ' One series per segment: the name is shown in the legend, and AxisLabel carries the
        ' segment id as text.
        For Each sgt As SegmentEntry In lst
            chrtReg = New Series
            chrtReg.Name = sgt.sgtNme
            chrtReg.AxisLabel = sgt.sgtId.ToString
            chrtFrm.Chart.Series.Add(chrtReg)
        Next

        For Each ser As Series In chrtFrm.Chart.Series
            ' Every series is drawn as SplineArea. The running totals fill the space below them,
            ' and CreateSegmAnlChart later flattens the curves.
            ser.ChartType = SeriesChartType.SplineArea
        Next

        'Fill chart
        loopCount = 0

        For Each sgt As SegmentEntry In lst
            hCount = 0
            cumultaedCount = 0
            For Each yearty As SegmentEntry.SegmentEntryYearCnt In sgt.years
                hCount += 1
                cumultaedCount += yearty.cnt
                ' The Y value is the running total, not the yearly count. Counts 4, 0 and 6 give
                ' points (1, 4), (2, 4) and (3, 10).
                chrtFrm.Chart.Series(loopCount).Points.AddXY(hCount, cumultaedCount)
            Next
            loopCount += 1
        Next

        SetColors(False)

    End Sub

    '####################################################################################################################
    Private Sub InsertRsAnlValuesPie(lst As List(Of LegalStatusEntry))
        ' Builds a single pie from the four legal status counts of each entry. One entry gives
        ' four slices at X 1 to 4, a second entry adds X 5 to 8, and so on.
        Dim loopCount As Integer = 0
        Dim hCount As Integer = 0
        Dim chrtReg As Series
        Dim x As Integer = 0
        Dim startPos As Double
        Dim stopPos As Double

        ' put in x-axis labels
        For Each loopEty As LegalStatusEntry In lst

            ' Four labels are written per entry, in the same order as the slices below: Utility,
            ' Dead, Published, Granted.
            startPos = 0.8
            stopPos = 1.2

            startPos = startPos + loopCount
            stopPos = stopPos + loopCount
            chrtFrm.Chart.ChartAreas(0).AxisX.CustomLabels.Add(startPos, stopPos, "Utility")

            startPos += 1
            stopPos += 1
            chrtFrm.Chart.ChartAreas(0).AxisX.CustomLabels.Add(startPos, stopPos, "Dead")

            startPos += 1
            stopPos += 1
            chrtFrm.Chart.ChartAreas(0).AxisX.CustomLabels.Add(startPos, stopPos, "Published")

            startPos += 1
            stopPos += 1
            chrtFrm.Chart.ChartAreas(0).AxisX.CustomLabels.Add(startPos, stopPos, "Granted")

        Next

        chrtReg = New Series
        chrtReg.Name = "Rs"
        chrtReg.AxisLabel = "Rs"

        chrtFrm.Chart.Series.Add(chrtReg)
        For Each ser As Series In chrtFrm.Chart.Series
            ' Pie is set on every series, but only the new Rs series exists at this point because
            ' CreateArea does not add any.
            ser.ChartType = SeriesChartType.Pie
        Next


        hCount = 0
        loopCount = 0

        For Each loopEty As LegalStatusEntry In lst

            ' Each slice gets its X from the running hCount, a label naming its status, an outside
            ' label with a black leader line, no explosion and an 18-pixel Verdana font.
            Dim sliceFour As New DataPoint

            hCount += 1
            sliceFour.XValue = hCount
            sliceFour.SetValueY(loopEty.Utility)
            sliceFour.AxisLabel = "Utility"
            sliceFour("PieLabelStyle") = "Outside"
            sliceFour("PieLineColor") = "Black"
            sliceFour("Exploded") = "False"
            sliceFour.Font = New Font("Verdana", 18, FontStyle.Regular, GraphicsUnit.Pixel)
            chrtFrm.Chart.Series(0).Points.Add(sliceFour)

            hCount += 1
            Dim slicethree As New DataPoint

            slicethree.XValue = hCount
            slicethree.SetValueY(loopEty.Dead)
            slicethree.AxisLabel = "Dead"
            slicethree("PieLabelStyle") = "Outside"
            slicethree("PieLineColor") = "Black"
            slicethree("Exploded") = "False"
            slicethree.Font = New Font("Verdana", 18, FontStyle.Regular, GraphicsUnit.Pixel)
            chrtFrm.Chart.Series(0).Points.Add(slicethree)

            hCount += 1
            Dim slicetwo As New DataPoint

            slicetwo.XValue = hCount
            slicetwo.SetValueY(loopEty.Published)
            slicetwo.AxisLabel = "Published"
            slicetwo("PieLabelStyle") = "Outside"
            slicetwo("PieLineColor") = "Black"
            slicetwo("Exploded") = "False"
            slicetwo.Font = New Font("Verdana", 18, FontStyle.Regular, GraphicsUnit.Pixel)
            chrtFrm.Chart.Series(0).Points.Add(slicetwo)

            hCount += 1
            Dim sliceOne As New DataPoint

            sliceOne.XValue = hCount
            sliceOne.SetValueY(loopEty.Granted)
            sliceOne.AxisLabel = "Granted"
            sliceOne("PieLabelStyle") = "Outside"
            sliceOne("PieLineColor") = "Black"
            sliceOne("Exploded") = "False"
            sliceOne.Font = New Font("Verdana", 18, FontStyle.Regular, GraphicsUnit.Pixel)
            chrtFrm.Chart.Series(0).Points.Add(sliceOne)

        Next

        ' SetColors(True) colours the slices of the first series. The four statuses of one entry
        ' therefore get consecutive palette colours.
        SetColors(True)


        For Each ser As Series In chrtFrm.Chart.Series
            chrtReg.CustomProperties = "3DLabelLineSize=30"
        Next

    End Sub

    '####################################################################################################################
    Private Sub InsertSegmAnlValuesSimplePie(lst As List(Of SegmentEntryWithRs))
        Dim loopCount As Integer = 0
        Dim hCount As Integer = 0
        Dim chrtReg As Series
        Dim x As Integer = 0
        Dim startPos As Double
        Dim stopPos As Double

        ' put in x-axis labels
        For Each sgt As SegmentEntryWithRs In lst

            startPos = 0.8
            stopPos = 1.2

            startPos = startPos + loopCount
            stopPos = stopPos + loopCount
            chrtFrm.Chart.ChartAreas(0).AxisX.CustomLabels.Add(startPos, stopPos, sgt.sgtNme)

            loopCount += 1
        Next
        ' A single pie series holds one slice per segment, sized by the segment's cnt.
        chrtReg = New Series
        chrtReg.Name = "Segmente"
        chrtReg.AxisLabel = "Segmente"

        chrtFrm.Chart.Series.Add(chrtReg)

        For Each ser As Series In chrtFrm.Chart.Series
            ser.ChartType = SeriesChartType.Pie
        Next

        hCount = 0
        loopCount = 0

        For Each sgt As SegmentEntryWithRs In lst

            Dim slice As New DataPoint

            ' The slice X runs from 1 in list order, matching the label order built above.
            hCount += 1
            slice.XValue = hCount

            slice.SetValueY(sgt.cnt)
            slice.AxisLabel = sgt.sgtNme
            slice("PieLabelStyle") = "Outside"
            slice("PieLineColor") = "Black"
            slice("Exploded") = "False"

            slice.Font = New Font("Verdana", 18, FontStyle.Regular, GraphicsUnit.Pixel)
            chrtFrm.Chart.Series(0).Points.Add(slice)

            loopCount += 1

        Next

        SetColors(True)


        For Each serie As Series In chrtFrm.Chart.Series
            chrtReg("3DLabelLineSize") = "30"
        Next

    End Sub

    '####################################################################################################################
    Private Sub InsertEvAnlValuesYears(lst As List(Of EvEntry))
        Dim loopCount As Integer = 0
        Dim hCount As Integer = 0
        Dim yearExists As Boolean
        Dim cumultaedCount As Integer = 0
        Dim chrtReg As Series
        ' Builds the union of all years found in any evaluation, because evaluations may cover
        ' different years.
        Dim allYearsLst As New List(Of System.Int64)
        Dim x As Integer = 0
        Dim startPos As Double = 0.8
        Dim stopPos As Double = 1.2
        yearExists = False
        'Create list year list
        For Each evEty As EvEntry In lst
            For Each yearEty As EvEntry.EvEntryYears In evEty.years
                Dim vl As System.Int64 = yearEty.year
                yearExists = False
                ' The duplicate check scans the whole year list for every year of every entry.
                ' Work grows with the number of years times the number of entries.
                For Each nl As System.Int64 In allYearsLst
                    If nl = vl Then
                        yearExists = True
                    End If
                Next
                If yearExists = False Then
                    allYearsLst.Add(vl)
                End If
            Next
        Next
        ' Sorting the year union gives the x-axis its ascending order before labels are placed.
        allYearsLst.Sort()

        'Fill evals not given int specific years with 0
        yearExists = False
        For Each nl As System.Int64 In allYearsLst
            ' x is 0 on the first pass and 1 afterwards, so the labels step 0.8 to 1.2, then 1.8
            ' to 2.2, and so on, one per year.
            startPos += x
            stopPos += x

            chrtFrm.Chart.ChartAreas(0).AxisX.CustomLabels.Add(startPos, stopPos, nl.ToString)
            x = 1
            yearExists = False
            ' Every evaluation missing a year gets a zero-count entry for it. These entries are
            ' added to the caller's own EvEntry.years lists, so the caller's data is changed by
            ' this call.
            For Each evEty As EvEntry In lst
                yearExists = False
                For Each yearEty As EvEntry.EvEntryYears In evEty.years
                    If nl = yearEty.year Then
                        yearExists = True
                    End If
                Next
                If yearExists = False Then
                    Dim lEty As New EvEntry.EvEntryYears
                    lEty.cnt = 0
                    lEty.year = nl
                    evEty.years.Add(lEty)

                End If
            Next
        Next

        'sort evaluation series according to years
        For Each evEty As EvEntry In lst
            ' Each year list is sorted after the padding, so all evaluations have the same years
            ' in the same order and position n means the same year in every series.
            evEty.years.Sort(New EvEtyYearComparer)
        Next

        ' The evaluations are sorted before their series are created, so series index x in the
        ' fill loop lines up with the sorted list.
        lst.Sort(New EvEntryComparer)
        For Each evEty As EvEntry In lst
            chrtReg = New Series
            chrtReg.Name = evEty.nme
            chrtReg.AxisLabel = evEty.nme
            chrtFrm.Chart.Series.Add(chrtReg)
        Next

        For Each ser As Series In chrtFrm.Chart.Series
            ser.ChartType = SeriesChartType.SplineArea
        Next

        'Fill chart
        x = 0
        For Each evEty As EvEntry In lst
            hCount = 0
            cumultaedCount = 0
            For Each yearEty As EvEntry.EvEntryYears In evEty.years
                ' Points carry running totals. An evaluation with counts 1, 0 and 2 in three years
                ' plots 1, 1 and 3.
                cumultaedCount += yearEty.cnt
                hCount += 1
                chrtFrm.Chart.Series(x).Points.AddXY(hCount, cumultaedCount)

            Next
            x += 1

        Next
        SetColors(False)
    End Sub

    '####################################################################################################################
    Private Sub InsertEvAnlValuesPie(lst As List(Of EvEntry))
        Dim loopCount As Integer = 0
        Dim hCount As Integer = 0
        Dim chrtReg As Series
        Dim x As Integer = 0
        Dim startPos As Double = 0.8
        Dim stopPos As Double = 1.2
        Dim cumultaedCount As Integer = 0


        'Create labels
        For Each evEty As EvEntry In lst
            startPos += loopCount
            stopPos += loopCount
            chrtFrm.Chart.ChartAreas(0).AxisX.CustomLabels.Add(startPos, stopPos, evEty.nme)
            cumultaedCount += evEty.cnt
            loopCount += 1
        Next

        'Fill series
        chrtReg = New Series
        chrtReg.Name = "Evaluation"
        chrtReg.AxisLabel = "Evaluation"
        chrtFrm.Chart.Series.Add(chrtReg)

        For Each ser As Series In chrtFrm.Chart.Series
            ser.ChartType = SeriesChartType.Pie
        Next
        'Fill points array
        hCount = 0
        loopCount = 0

        ' Every evaluation becomes a slice, including ones with a zero count, and X runs from 1 in
        ' list order.
        For Each evEty As EvEntry In lst
            Dim sliceFour As New DataPoint

            hCount += 1
            sliceFour.XValue = hCount
            sliceFour.SetValueY(evEty.cnt)
            sliceFour.AxisLabel = evEty.nme
            sliceFour("PieLabelStyle") = "Outside"
            sliceFour("PieLineColor") = "Black"
            sliceFour("Exploded") = "False"

            sliceFour.Font = New Font("Verdana", 18, FontStyle.Regular, GraphicsUnit.Pixel)
            chrtFrm.Chart.Series(0).Points.Add(sliceFour)

            loopCount += 1
        Next
        ' Slice colours follow the slice order and wrap after nine evaluations.
        SetColors(True)

        For Each serie As Series In Me.chart.Series
            serie("3DLabelLineSize") = "30"
            serie("CollectedThresholdUsePercent") = "True"
            serie("CollectedThreshold") = "90"
            serie("PieDrawingStyle") = "SoftEdge"
            serie("MinimumRelativePieSize") = "10"

        Next

    End Sub

    '####################################################################################################################
    Private Sub InsertCountryPieValues(lst As List(Of CountrySimple))
        Dim loopCount As Integer = 0
        Dim hCount As Integer = 0
        Dim chrtReg As Series
        Dim x As Integer = 0
        Dim startPos As Double = 0.8
        Dim stopPos As Double = 1.2
        Dim cumultaedCount As Integer = 0
        'Create labels
        For Each cEty As CountrySimple In lst
            ' The same zero-count filter is applied below when the slices are built, so labels and
            ' slices skip the same countries and stay in step.
            If cEty.cnt > 0 Then 'Can't show a pie slice with a zero value
                startPos += loopCount
                stopPos += loopCount
                chrtFrm.Chart.ChartAreas(0).AxisX.CustomLabels.Add(startPos, stopPos, cEty.ccNme)
                cumultaedCount += cEty.cnt
                loopCount += 1
            End If
        Next
        'Fill series
        chrtReg = New Series
        chrtReg.Name = "Countries"
        chrtReg.AxisLabel = "Countries"
        chrtFrm.Chart.Series.Add(chrtReg)
        For Each ser As Series In chrtFrm.Chart.Series
            ser.ChartType = SeriesChartType.Pie
        Next
        'Fill points array
        hCount = 0
        loopCount = 0

        ' Only countries with a positive count become slices, each labelled with its country name.
        For Each cEty As CountrySimple In lst
            If cEty.cnt > 0 Then
                Dim sliceFour As New DataPoint
                hCount += 1
                sliceFour.XValue = hCount
                sliceFour.SetValueY(cEty.cnt)
                sliceFour.AxisLabel = cEty.ccNme
                sliceFour("PieLabelStyle") = "Outside"
                sliceFour("PieLineColor") = "Black"
                sliceFour("Exploded") = "False"

                sliceFour.Font = New Font("Verdana", 18, FontStyle.Regular, GraphicsUnit.Pixel)
                chrtFrm.Chart.Series(0).Points.Add(sliceFour)
                loopCount += 1
            End If
        Next

        SetColors(True)

        For Each serie As Series In Me.chart.Series
            serie("3DLabelLineSize") = "30"
            serie("CollectedThresholdUsePercent") = "True"
            serie("CollectedThreshold") = "90"
            serie("PieDrawingStyle") = "SoftEdge"
            serie("MinimumRelativePieSize") = "10"

        Next

    End Sub

    '####################################################################################################################
    Private Sub InserSegmAnlValuesSimple(lst As List(Of SegmentEntryWithRs))
        Dim loopCount As Integer = 0
        Dim hCount As Integer = 0
        Dim chrtReg As Series
        Dim x As Integer = 0
        Dim startPos As Double
        Dim stopPos As Double

        ' put in x-axis labels
        For Each sgt As SegmentEntryWithRs In lst
            startPos = 0.8
            stopPos = 1.2
            startPos = startPos + loopCount
            stopPos = stopPos + loopCount
            chrtFrm.Chart.ChartAreas(0).AxisX.CustomLabels.Add(startPos, stopPos, sgt.sgtNme)

            loopCount += 1
        Next
        ' Series are added in a fixed order: Utility, Dead, Published and Granted. The fill loop
        ' below writes to them by index 0 to 3, so changing this order changes which count lands
        ' in which series.
        chrtReg = New Series
        chrtReg.Name = "Utility"
        chrtReg.AxisLabel = "Utility"
        chrtReg.ChartType = SeriesChartType.StackedColumn
        chrtFrm.Chart.Series.Add(chrtReg)

        chrtReg = New Series
        chrtReg.Name = "Dead"
        chrtReg.AxisLabel = "Dead"
        chrtReg.ChartType = SeriesChartType.StackedColumn
        chrtFrm.Chart.Series.Add(chrtReg)

        chrtReg = New Series
        chrtReg.Name = "Published"
        chrtReg.AxisLabel = "Published"
        chrtReg.ChartType = SeriesChartType.StackedColumn
        chrtFrm.Chart.Series.Add(chrtReg)

        chrtReg = New Series
        chrtReg.Name = "Granted"
        chrtReg.AxisLabel = "Granted"
        chrtReg.ChartType = SeriesChartType.StackedColumn
        chrtFrm.Chart.Series.Add(chrtReg)

        'Fill chart
        hCount = 0
        loopCount = 0
        ' Each segment adds one point at the same X to all four series, so its four status counts
        ' stack into one column under its label.
        For Each sgt As SegmentEntryWithRs In lst
            hCount += 1
            chrtFrm.Chart.Series(0).Points.AddXY(hCount, sgt.utility)
            chrtFrm.Chart.Series(1).Points.AddXY(hCount, sgt.dead)
            chrtFrm.Chart.Series(2).Points.AddXY(hCount, sgt.pub)
            chrtFrm.Chart.Series(3).Points.AddXY(hCount, sgt.granted)
            loopCount += 1
        Next

        SetColors(False)

    End Sub

    '####################################################################################################################
    Private Sub InsertAppAnlValues(lst As List(Of AppPerYearAppEntry), cummulated As Boolean)
        Dim loopCount As Integer = 0
        Dim hCount As Integer = 0
        Dim cumultaedCount As Long = 0
        Dim chrtReg As Series
        Dim startPos As Double
        Dim stopPos As Double

        ' put in x-axis labels
        For Each yearEty As AppPerYearAppEntry.AppPerYearYearEntry In lst(0).years
            startPos = 0.8
            stopPos = 1.2

            startPos = startPos + loopCount
            stopPos = stopPos + loopCount
            chrtFrm.Chart.ChartAreas(0).AxisX.CustomLabels.Add(startPos, stopPos, yearEty.year)

            loopCount += 1
        Next

        'create all series
        loopCount = 0
        For Each appEty As AppPerYearAppEntry In lst
            chrtReg = New Series
            chrtReg.Name = appEty.nme
            ' The series name is shown in the legend, and AxisLabel carries the atid value as
            ' text.
            chrtReg.AxisLabel = appEty.atid.ToString
            chrtFrm.Chart.Series.Add(chrtReg)

        Next
        ' The cumulated flag selects SplineArea for running totals or cylinder-style columns for
        ' per-year counts.
        If cummulated Then


            For Each ser As Series In chrtFrm.Chart.Series
                ser.ChartType = SeriesChartType.SplineArea
            Next

        Else
            For Each ser As Series In chrtFrm.Chart.Series
                ser.ChartType = SeriesChartType.Column
                ser("DrawingStyle") = "Cylinder"
            Next
        End If

        'Fill chart
        loopCount = 0

        If cummulated Then
            For Each appEty As AppPerYearAppEntry In lst
                ' hCount starts at 1 and advances after each point, so the first year is at X = 1,
                ' matching its label span of 0.8 to 1.2.
                hCount = 1
                cumultaedCount = 0
                For Each yearty As AppPerYearAppEntry.AppPerYearYearEntry In appEty.years
                    ' The running total uses a Long, so large yearly counts add up without
                    ' overflowing an Integer. Counts 2, 3 and 4 plot 2, 5 and 9.
                    cumultaedCount += yearty.cnt
                    chrtFrm.Chart.Series(loopCount).Points.AddXY(hCount, cumultaedCount)
                    hCount += 1
                Next
                loopCount += 1
            Next
        Else

            For Each appEty As AppPerYearAppEntry In lst
                hCount = 1
                For Each yearty As AppPerYearAppEntry.AppPerYearYearEntry In appEty.years
                    chrtFrm.Chart.Series(loopCount).Points.AddXY(hCount, yearty.cnt)
                    hCount += 1
                Next

                loopCount += 1
            Next

        End If
        SetColors(False)

    End Sub

    '####################################################################################################################
    Private Sub InsertCountryPerYearValues(lst As List(Of CountriesPerYearsYear))
        Dim loopCount As Integer = 0
        Dim hCount As Integer = 0
        Dim chrtReg As Series
        Dim startPos As Double
        Dim stopPos As Double

        ' put in x-axis labels
        For Each yearety As CountriesPerYearsYear In lst
            startPos = 0.8
            stopPos = 1.2

            startPos = startPos + loopCount
            stopPos = stopPos + loopCount
            chrtFrm.Chart.ChartAreas(0).AxisX.CustomLabels.Add(startPos, stopPos, yearety.year)

            loopCount += 1
        Next

        'create all series
        loopCount = 0
        ' Series are created from the first year's country list only. Every year's list is
        ' expected to hold the same countries with the same use flags in the same order, because
        ' the fill loop maps them to series by position.
        For Each ccEty As CountriesPerYearsYear.CountriesPerYearCountry In lst.Item(0).ccLst
            If ccEty.use = True Then
                chrtReg = New Series
                chrtReg.Name = ccEty.ccNme
                chrtReg.AxisLabel = ccEty.ccId.ToString
                chrtFrm.Chart.Series.Add(chrtReg)
            End If
        Next

        For Each ser As Series In chrtFrm.Chart.Series
            ser.ChartType = SeriesChartType.Column
            ser("DrawingStyle") = "Cylinder"
        Next

        'Fill chart
        loopCount = 0

        ' loopCount is the year's X position, starting at 1. hCount counts only the used
        ' countries, so it is the index of the series that country's column belongs to.
        For Each yearety As CountriesPerYearsYear In lst
            loopCount += 1
            hCount = 0
            For Each ccety As CountriesPerYearsYear.CountriesPerYearCountry In yearety.ccLst
                If ccety.use = True Then
                    chrtFrm.Chart.Series(hCount).Points.AddXY(loopCount, ccety.cnt)
                    hCount += 1
                End If
            Next
        Next
        SetColors(False)
    End Sub

    '####################################################################################################################
    Private Sub InsertIpcPerYearValues(lst As Dictionary(Of Long, ClassPerYearEty), isCummulated As Boolean)
        Dim loopCount As Integer = 0
        Dim hCount As Integer = 0
        Dim cumultaedCount As System.Int64 = 0
        ' The class lookup object supplies each class's display name and item text when the series
        ' are built.
        Dim ipcSel As New IPCSelect.Itf
        Dim ipcitem As IPCSelect.IPCItem
        Dim chrtReg As Series
        Dim startPos As Double
        Dim stopPos As Double

        ' put in x-axis labels
        For Each yearety As ClassPerYearEty.IpcYearEty In lst(0).years
            startPos = 0.8
            stopPos = 1.2

            startPos = startPos + loopCount
            stopPos = stopPos + loopCount
            chrtFrm.Chart.ChartAreas(0).AxisX.CustomLabels.Add(startPos, stopPos, yearety.year)

            loopCount += 1
        Next

        'create all series
        For Each ipcEty As ClassPerYearEty In lst.Values
            If ipcEty.use = True Then
                chrtReg = New Series
                ipcitem = ipcSel.GetItemById(ipcEty.id)
                ' The series name is the class name from the lookup, and AxisLabel is the
                ' looked-up item's Text.
                chrtReg.Name = ipcSel.GetIPCName(ipcEty.id)
                chrtReg.AxisLabel = ipcitem.Text
                chrtFrm.Chart.Series.Add(chrtReg)
            End If
        Next

        For Each ser As Series In chrtFrm.Chart.Series
            If isCummulated = False Then
                ser.ChartType = SeriesChartType.Column
                ser("DrawingStyle") = "Cylinder"
            Else
                ser.ChartType = SeriesChartType.SplineArea
            End If
        Next

        'Fill chart
        loopCount = 0
        If isCummulated Then
            For Each ipcEty As ClassPerYearEty In lst.Values
                If ipcEty.use = True Then
                    cumultaedCount = 0
                    hCount = 1
                    For Each yearty As ClassPerYearEty.IpcYearEty In ipcEty.years
                        ' In cumulated mode each point is the running total. A class with counts
                        ' 1, 1 and 5 plots 1, 2 and 7 at X 1 to 3.
                        cumultaedCount += yearty.cnt
                        chrtFrm.Chart.Series(loopCount).Points.AddXY(hCount, cumultaedCount)
                        hCount += 1
                    Next
                    loopCount += 1
                End If
            Next

        Else

            For Each ipcEty As ClassPerYearEty In lst.Values
                If ipcEty.use = True Then
                    hCount = 1
                    For Each yearty As ClassPerYearEty.IpcYearEty In ipcEty.years
                        chrtFrm.Chart.Series(loopCount).Points.AddXY(hCount, yearty.cnt)
                        hCount += 1
                    Next
                    loopCount += 1
                End If
            Next
        End If
        SetColors(False)


    End Sub


    '####################################################################################################################
    Private Sub InsertIpcValues(lst As List(Of ClassEty), isIpc As Boolean)
        Dim loopCount As Integer = 0
        Dim hCount As Integer = 0
        Dim ipcSel As New IPCSelect.Itf
        Dim chrtReg As Series
        Dim startPos As Double
        Dim stopPos As Double

        ' Only classes with Use set get a label, and loopCount advances only for them, so the
        ' labels stay packed with no gaps for skipped classes.
        For Each ipcEty As ClassEty In lst
            If ipcEty.Use = True Then

                startPos = 0.8
                stopPos = 1.2

                startPos = startPos + loopCount
                stopPos = stopPos + loopCount
                ' The label text comes from GetIPCName for both IPC and CPC charts.
                chrtFrm.Chart.ChartAreas(0).AxisX.CustomLabels.Add(startPos, stopPos, ipcSel.GetIPCName(ipcEty.IpcId))
                loopCount += 1
            End If
        Next

        If isIpc Then
            chrtReg = New Series
            chrtReg.Name = "IPC"
            chrtFrm.Chart.Series.Add(chrtReg)

        Else
            chrtReg = New Series
            chrtReg.Name = "CPC"
            chrtFrm.Chart.Series.Add(chrtReg)

        End If

        For Each ser As Series In chrtFrm.Chart.Series
            ser.ChartType = SeriesChartType.Column
            ser("DrawingStyle") = "Cylinder"
        Next
        ' loopCount restarts at 1 and again advances only on used classes, so the n-th used class
        ' is plotted at X = n under the n-th label.
        loopCount = 1
        For Each ipcEty As ClassEty In lst
            If ipcEty.Use = True Then
                chrtFrm.Chart.Series(0).Points.AddXY(loopCount, ipcEty.Cnt)
                loopCount += 1
            End If
        Next
        SetColors(False)


    End Sub

    '####################################################################################################################
    Private Sub ChangeInterval(ByVal maxVal As Long)
        'Evaluate y-Axis interval

        If maxVal < 100 Then
            ' The y-axis step is chosen by the order of magnitude of maxVal: 5 below 100, 50 below
            ' 1,000, 500 below 10,000, and so on up to 500,000 below 10,000,000. For example, 250
            ' gives 50. A maxVal of 10,000,000 or more leaves the current interval unchanged.
            chrtFrm.Chart.ChartAreas(0).AxisY.Interval = 5
            Exit Sub
        End If

        If maxVal < 1000 Then
            chrtFrm.Chart.ChartAreas(0).AxisY.Interval = 50
            Exit Sub
        End If

        If maxVal < 10000 Then
            chrtFrm.Chart.ChartAreas(0).AxisY.Interval = 500
            Exit Sub
        End If

        If maxVal < 100000 Then
            chrtFrm.Chart.ChartAreas(0).AxisY.Interval = 5000
            Exit Sub
        End If

        If maxVal < 1000000 Then
            chrtFrm.Chart.ChartAreas(0).AxisY.Interval = 50000
            Exit Sub
        End If

        If maxVal < 10000000 Then
            chrtFrm.Chart.ChartAreas(0).AxisY.Interval = 500000
            Exit Sub
        End If

    End Sub

    '####################################################################################################################
#Region "Search Events"


    '####################################################################################################################
    Private Sub ccPerYearSearch(ccId As Integer, year As Short, svrTabId As Long) Handles chrtFrm.ccPerYear
        ' Passes the chart form's country-per-year search request on to this class's listeners
        ' with the same arguments.
        RaiseEvent ccPerYear(ccId, year, svrTabId)
    End Sub

    '####################################################################################################################
    Private Sub segmSearch(segmId As Integer) Handles chrtFrm.segment
        ' Forwards a segment search from the current chart form; only the segment id is passed.
        RaiseEvent segment(segmId)
    End Sub

    '####################################################################################################################
    Private Sub segmPerYearSearch(segmId As Integer, year As Short) Handles chrtFrm.segmentPerYear
        ' Forwards a search for one segment in one year.
        RaiseEvent segmentPerYear(segmId, year)
    End Sub

    '####################################################################################################################
    Private Sub memPerYearSearch(year As Short, svrTabId As Long) Handles chrtFrm.memPerYear
        ' Forwards a member search for one year of the given server table.
        RaiseEvent memPerYear(year, svrTabId)
    End Sub

    '####################################################################################################################
    Private Sub appPerYearSearch(atId As Long, year As Short, svrTabId As Long) Handles chrtFrm.appPerYear
        ' Forwards a search for one application entry in one year.
        RaiseEvent appPerYear(atId, year, svrTabId)
    End Sub

    '####################################################################################################################
    Private Sub rsSrch(ByVal rs As String, ByVal svrTabId As Long) Handles chrtFrm.rsSearch
        ' Forwards a legal status search with the status text taken from the chart.
        RaiseEvent rsSearch(rs, svrTabId)
    End Sub

    '####################################################################################################################
    Private Sub evalSrch(ByVal eval As String, ByVal svrTabId As Long) Handles chrtFrm.evalSearch
        ' Forwards an evaluation search with the evaluation text taken from the chart.
        RaiseEvent evalSearch(eval, svrTabId)

    End Sub

    '####################################################################################################################
    Private Sub evalPerYearSrch(eval As String, year As Short, svrTabId As Long) Handles chrtFrm.evalPerYearSearch
        ' Forwards an evaluation search limited to one year.
        RaiseEvent evalPerYearSearch(eval, year, svrTabId)
    End Sub


#End Region


End Class
