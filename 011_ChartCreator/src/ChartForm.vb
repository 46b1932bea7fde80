' Shows one chart of a given ChartType for a server table id and lets the user change its look: 3D
' angles through track bars, transparency, colours, series order, legend visibility, pie
' explosion, crosshair and fonts. Most chart changes go through the ChartModifier held in
' chartModify, and the legend grid DataGridView1 is rebuilt with CreateLegend after load, colour
' change and file load. Mouse handlers on the chart drive hover effects, dragging, a per-series
' context menu and legend-item toggling. A double-click turns the hit data point into one of the
' public events at the end of the class, and the chart type chooses which event and which
' arguments. The constructor stores the type and id. Load then copies the chart's current 3D
' settings into the track bars, so the chart area must already be set up when the form loads.
Imports IxsaLix.Types.Region
Imports IxsaLix.Types.Analyse
Imports System.Windows.Forms.DataVisualization.Charting

Public Class ChartForm
#Region "Declarations"
    ''' <summary>
    ''' Shared modifier used by most handlers. The colour handler creates its own ChartModifier
    ''' instead of using this one.
    ''' </summary>
    Private chartModify As New ChartModifier
    ''' <summary>
    ''' Set on every mouse-down to the series under the cursor, or Nothing when no series is hit.
    ''' ActOnMouseMove drags it only while this is set.
    ''' </summary>
    Private dragSeries As Series
    Private oldYValue As Integer

    ''' <summary>
    ''' Backing field for CummulatedChart. It is passed to the CSV export and is used nowhere else
    ''' in this form.
    ''' </summary>
    Private mIsCummulated As Boolean = False

    ''' <summary>
    ''' Passed unchanged as the last argument of most double-click events.
    ''' </summary>
    Private m_SvrTabId As Long
    ''' <summary>
    ''' Chooses the explode menu visibility, the hover behaviour and which event a double-click
    ''' raises.
    ''' </summary>
    Private m_Type As ChartType
#End Region

    ''' <summary>
    ''' Only stores the arguments. All chart-dependent setup waits for the Load event.
    ''' </summary>
    Public Sub New(svrTabId As Long, chrtType As ChartType)

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()
        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        m_SvrTabId = svrTabId
        m_Type = chrtType
    End Sub

    Public Property CummulatedChart() As Boolean
        Get
            Return mIsCummulated
        End Get
        Set(ByVal value As Boolean)
            mIsCummulated = value
        End Set
    End Property

    ''' <summary>
    ''' Disposes the form as soon as it is closed, which releases its chart and dialogs.
    ''' </summary>
    Private Sub ChartForm_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Dispose()
    End Sub

#Region "Form Control"
    Private Sub ChartForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' GetHicon creates an unmanaged icon handle that Icon.FromHandle does not own. Cloning
        ' gives an Icon independent of that handle, so DestroyIcon can free the handle at once
        ' without breaking the form icon.
        Using iconBmp As System.Drawing.Bitmap = My.Resources.diagram4
            Dim hIcon As IntPtr = iconBmp.GetHicon()
            Me.Icon = CType(System.Drawing.Icon.FromHandle(hIcon).Clone(), System.Drawing.Icon)
            IxsaLix.WindowsAPI.User32.DestroyIcon(hIcon)
        End Using
        ' Both transparency combos start out showing a localised text looked up by id.
        Me.TransparencyComboBox.Text = LngSelect.LocalisationDb.GetLng(2753)
        Me.UniqueTransparencyCombo.Text = LngSelect.LocalisationDb.GetLng(2753)

        ' The crosshair starts disabled because 3D is switched on just below.
        ' Enable3DToolStripMenuItem_Click makes the crosshair available only in 2D mode.
        Me.EnableCrosshairToolStripMenuItem.Enabled = False
        chartModify.CreateLegend(Me.DataGridView1, Me.Chart)

        Enable3DToolStripMenuItem.Checked = True
        ShowLegendToolStripMenuItem.Checked = True
        ' The track bars are seeded from the chart area's current 3D style so that the first
        ' scroll does not jump. Each value must lie inside its track bar's Minimum..Maximum,
        ' otherwise setting Value throws.
        trackInclination.Value = Me.Chart.ChartAreas.Item(0).Area3DStyle.Inclination
        trackRotate.Value = Me.Chart.ChartAreas.Item(0).Area3DStyle.Rotation
        TrackPerspec.Value = Me.Chart.ChartAreas.Item(0).Area3DStyle.Perspective
        TrackPointDepth.Value = Me.Chart.ChartAreas.Item(0).Area3DStyle.PointDepth
        TrackPointGapDepth.Value = Me.Chart.ChartAreas.Item(0).Area3DStyle.PointGapDepth

        ' Applies alpha 225 to all series, the same value the transparency combos map to their
        ' second entry.
        chartModify.SetTransparency(Chart, 225, False, Nothing)
        lbl0Inclination.Text = "0"
        lbl0Rotate.Text = "0"
        lblMinus180.Text = "-180"
        lblMinus90.Text = "-90"
        lblPerspec0.Text = "0"
        lblPerspec100.Text = "100"
        lblPlus180.Text = "180"
        lblPlus90.Text = "90"
        lblPointDep0.Text = "0"
        lblPointGapDep0.Text = "0"
        lblPointDep100.Text = "100"
        lblPointGapDep100.Text = "100"
        lblInterval0.Text = "0"

        ' The explode option is offered only for the three pie chart types, because it works
        ' through the pie-specific "Exploded" point attribute.
        If (Me.m_Type = ChartType.MemPerSegPie) Or (Me.m_Type = ChartType.EvalPie) Or (Me.m_Type = ChartType.RsPie) Then
            EnableExplodeToolStripMenuItem.Visible = True
        Else
            EnableExplodeToolStripMenuItem.Visible = False
        End If

        If Me.m_Type = ChartType.MemPerSeg Then
            RechtsstandToolStripMenuItem.Visible = False
        Else
            RechtsstandToolStripMenuItem.Visible = False
        End If
    End Sub

    Private Sub ChartForm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        SetSize()
    End Sub
    ''' <summary>
    ''' Lays the controls out from the client size. For a client area of 801 x 600 and a 600-wide
    ''' panel, the chart is 781 x 485 at (10,25). StartWidth = (801-600)/2 = 100.5, which the
    ''' Integer assignment rounds to 100 (to even). The panel sits at y 519 and the close button at
    ''' (655, 571).
    ''' </summary>
    Private Sub SetSize()
        Dim StartWidth As Integer

        Me.Chart.Location = New Point(10, 25)
        Me.Chart.Size = New Size(Me.ClientRectangle.Width - 20, Me.ClientRectangle.Height - 115)
        StartWidth = (Me.ClientRectangle.Width - pan3DSetting.Width) / 2
        pan3DSetting.Location = New Point(StartWidth, Me.ClientRectangle.Height - 81)
        Me.cmdClose.Location = New Point(Me.ClientRectangle.Width - 146, Me.ClientRectangle.Height - 29)
    End Sub
#End Region

#Region "Chart Control"
    ''' <summary>
    ''' Runs one hit test per mouse move and reuses it for dragging and for hover highlighting.
    ''' </summary>
    Private Sub ActOnMouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Chart.MouseMove

        'HitTestResult itemare non empty if the mouse the mouse is over an item)
        Dim result As HitTestResult = Chart.HitTest(e.X, e.Y)
        ' Dragging needs the left button held, a series recorded on mouse-down and the 3D menu
        ' item checked.
        If e.Button = MouseButtons.Left And Not dragSeries Is Nothing And Enable3DToolStripMenuItem.Checked Then
            chartModify.DoDragDrap(Me.Chart, dragSeries, result)
        End If
        If Me.EnableCrosshairToolStripMenuItem.Checked Then
            chartModify.EnalbeCrossHair(Chart, e)
        Else
            ' With the crosshair off, a cursor line width of 0 hides both cursor lines.
            Chart.ChartAreas(0).CursorY.LineWidth = 0
            Chart.ChartAreas(0).CursorX.LineWidth = 0
        End If
        ' Every existing highlight is cleared first, so at most the item under the mouse is
        ' highlighted afterwards.
        chartModify.RemoveMouseOverEffect(Chart, m_Type)
        If result.ChartElementType = ChartElementType.DataPoint Then
            chartModify.ShowMouseOverChart(Chart, result)
        End If
        If result.ChartElementType = ChartElementType.LegendItem Then
            chartModify.ShowMouseOverLegend(Chart, result, m_Type)
        End If
    End Sub


    ''' <summary>
    ''' Builds the right-click menu for the series under the mouse and toggles series via legend
    ''' clicks. ContextMenuStripMain keeps one top-level item per series name. The six shared
    ''' sub-items are moved into the dropdown of the item for the hit series.
    ''' </summary>
    Private Sub ContextMenuBuilder(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Chart.MouseDown
        Dim hitSeries As Series = Chart.HitTest(e.X, e.Y).Series
        ' A new item is made on every press but only added to the menu when no item with this
        ' series name exists yet.
        Dim tempMenuItem As New LngSelect.LocalisedControls.ToolStripMenuItem
        Dim itemFound As Boolean
        Dim testResultSerie As System.Windows.Forms.DataVisualization.Charting.HitTestResult

        testResultSerie = Chart.HitTest(e.X, e.Y)
        ' Overwritten on every press, including with Nothing, which stops any drag in
        ' ActOnMouseMove.
        Me.dragSeries = testResultSerie.Series

        If e.Button = Windows.Forms.MouseButtons.Right AndAlso hitSeries IsNot Nothing Then
            tempMenuItem.Text = hitSeries.Name

            ' Items are late-bound here. Text and Available are read on every item, and
            ' DropDownItems only on the item whose text matches the series name.
            For Each item In Me.ContextMenuStripMain.Items
                If item.Text = tempMenuItem.Text Then
                    itemFound = True
                    item.Available = True
                    ' Assigning Owner detaches each shared sub-item from the dropdown of the
                    ' series it was last shown under, before it is added to the matched item. A
                    ' ToolStripItem can live in one collection only.
                    SetColorToolStripMenuItem.Owner = ContextMenuStripSub
                    UniqueTransparencyCombo.Owner = ContextMenuStripSub
                    MoveOneSeriesForwardToolStripMenuItem.Owner = ContextMenuStripSub
                    MoveOneSerToolStripMenuItem.Owner = ContextMenuStripSub
                    SendSeriesToBackToolStripMenuItem.Owner = ContextMenuStripSub
                    BringSeriesToFrontToolStripMenuItem.Owner = ContextMenuStripSub
                    item.DropDownItems.Add(SetColorToolStripMenuItem)
                    item.DropDownItems.Add(UniqueTransparencyCombo)
                    item.DropDownItems.Add(MoveOneSeriesForwardToolStripMenuItem)
                    item.dropdownitems.add(MoveOneSerToolStripMenuItem)
                    item.dropdownitems.add(SendSeriesToBackToolStripMenuItem)
                    item.dropdownitems.add(BringSeriesToFrontToolStripMenuItem)
                End If
            Next
            ' The first right-click on a series creates its menu item. ContextMenuBack hides it
            ' again when the menu closes, and later clicks reuse it through the loop above.
            If Not itemFound Then
                ContextMenuStripMain.Items.Add(tempMenuItem)
                tempMenuItem.DropDownItems.Add(SetColorToolStripMenuItem)
                tempMenuItem.DropDownItems.Add(UniqueTransparencyCombo)
                tempMenuItem.DropDownItems.Add(MoveOneSeriesForwardToolStripMenuItem)
                tempMenuItem.DropDownItems.Add(MoveOneSerToolStripMenuItem)
                tempMenuItem.DropDownItems.Add(SendSeriesToBackToolStripMenuItem)
                tempMenuItem.DropDownItems.Add(BringSeriesToFrontToolStripMenuItem)
            End If
        End If

        'SubBegin------------------------------
        'Click on a legend item -> series will be enabled / disabled
        Dim testResult As System.Windows.Forms.DataVisualization.Charting.HitTestResult
        ' Legend items must carry their Series in Tag. Clicking one flips Enabled and swaps the
        ' image in its first cell.
        testResult = Chart.HitTest(e.X, e.Y)
        If Not (testResult Is Nothing) And testResult.Object IsNot Nothing Then
            If TypeOf testResult.Object Is LegendItem Then
                Dim item As LegendItem = DirectCast(testResult.Object, LegendItem)
                Dim itemSeries As Series = item.Tag

                If itemSeries IsNot Nothing Then
                    If itemSeries.Enabled Then
                        itemSeries.Enabled = False
                        ' The image strings are names the chart must be able to resolve as images.
                        item.Cells.Item(0).Image = "CheckBoxUnchecked"
                    Else
                        itemSeries.Enabled = True
                        'set checkmark in first column of legend
                        item.Cells.Item(0).Image = "CheckBoxChecked"
                    End If
                End If
            End If
        End If
        'SubEnd------------------------------


    End Sub
    'reset mouse cursor to default cursor form
    Private Sub setStandardCursor(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Chart.MouseUp
        ' Restores the default cursor whenever a mouse button is released over the chart.
        Chart.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Maps a double-clicked data point to one event chosen by m_Type. Most branches read the
    ''' custom X-axis label at XValue - 1, so an X value of 3 reads CustomLabels(2). This assumes
    ''' the X values start at 1 and follow the label order.
    ''' </summary>
    Private Sub ActOnDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Chart.DoubleClick
        If Me.m_Type = ChartType.SavedChart Then
            MsgBox("This feature is not supported on an opend Diagram")
            Return
        End If
        Dim aChartResult As HitTestResult
        Dim hitPoint As DataPoint
        Dim serieHit As Series
        Dim sgtId, segmIdX As Integer
        Dim sgtEntry As SegmentEntryWithRs

        'Get actual Hit-Object
        aChartResult = Me.Chart.HitTest(e.X, e.Y)
        'If Object is a datapoint do this:
        If aChartResult.ChartElementType = ChartElementType.DataPoint Then
            ' hitPoint stays Nothing unless a series with the hit series' name is found below.
            ' When names repeat, the last match wins.
            serieHit = aChartResult.Series
            hitPoint = Nothing

            '------------------------------------------------------------------------
            'All Charttypes
            '------------------------------------------------------------------------

            'Find out which datapoint belongs to the selected series
            For x As Integer = 0 To Me.Chart.Series.Count - 1
                'Which dataseries belongs to the selected serie?
                If serieHit.Name = Me.Chart.Series(x).Name Then
                    'Set datapoint, on which the cursor is hovering last time
                    hitPoint = Me.Chart.Series(x).Points(aChartResult.PointIndex)
                End If
            Next
            '------------------------------------------------------------------------
            '------------------------------------------------------------------------
            'Chart Mem per ComputerClass
            '------------------------------------------------------------------------

            If Me.m_Type = ChartType.MemPerCcPerYear Then
                'Year is the key of AxisLabel
                RaiseEvent ccPerYear(hitPoint.AxisLabel, Me.Chart.ChartAreas(0).AxisX.CustomLabels(hitPoint.XValue - 1).Text, Me.m_SvrTabId)
                '------------------------------------------------------------------------
                'Chart Mem per segment
                '------------------------------------------------------------------------
            ElseIf m_Type = ChartType.MemPerSeg Then
                'segment name is xlable [xValue - 1 = index of xlabel]
                For Each sgtEntry In GlobModule.Glob.SimpleSegmIdLst
                    ' Looks the label text up among the global segment entries by name. The last
                    ' matching entry wins, and with no match segmIdX stays 0, so segment(0) is
                    ' raised.
                    If sgtEntry.sgtNme = Me.Chart.ChartAreas(0).AxisX.CustomLabels(hitPoint.XValue - 1).Text Then
                        segmIdX = sgtEntry.sgtId
                    End If
                Next
                RaiseEvent segment(segmIdX)
                '------------------------------------------------------------------------
                'Chart Mem per segment per year
                '------------------------------------------------------------------------
            ElseIf Me.m_Type = ChartType.MemPerSegPerYear Then
                'Year is the key of AxisLabel
                RaiseEvent segmentPerYear(hitPoint.AxisLabel, Me.Chart.ChartAreas(0).AxisX.CustomLabels(hitPoint.XValue - 1).Text)
                '------------------------------------------------------------------------
                'Chart Memberships per Year
                '------------------------------------------------------------------------
            ElseIf Me.m_Type = ChartType.MemPerYear Then
                ' The label text is converted implicitly to the Short year parameter, so the label
                ' must be numeric.
                RaiseEvent memPerYear(Me.Chart.ChartAreas(0).AxisX.CustomLabels(hitPoint.XValue - 1).Text, Me.m_SvrTabId)
                '------------------------------------------------------------------------
                'Chart Appointments per Year
                '------------------------------------------------------------------------
            ElseIf Me.m_Type = ChartType.AppPerYear Then
                ' The point's AxisLabel becomes the Long atId argument and the custom label
                ' becomes the year.
                RaiseEvent appPerYear(hitPoint.AxisLabel, Me.Chart.ChartAreas(0).AxisX.CustomLabels(hitPoint.XValue - 1).Text, Me.m_SvrTabId)
                '------------------------------------------------------------------------------------
                'Chart Evaluation Member per Year
                '------------------------------------------------------------------------------------
            ElseIf Me.m_Type = ChartType.EvalPerYear Then
                'atId as string -> multiple eval allowed
                RaiseEvent evalPerYearSearch(hitPoint.AxisLabel, Me.Chart.ChartAreas(0).AxisX.CustomLabels(hitPoint.XValue - 1).Text, Me.m_SvrTabId)
                '------------------------------------------------------------------------
                'Chart Rechtsstand pie
                '------------------------------------------------------------------------
            ElseIf Me.m_Type = ChartType.RsPie Then
                'atId as string -> multiple at allowed

                RaiseEvent rsSearch(hitPoint.AxisLabel, Me.m_SvrTabId)
                '------------------------------------------------------------------------
                'Chart Evaluation => chart pie with one pie for all evaluations with entries
                '------------------------------------------------------------------------
            ElseIf Me.m_Type = ChartType.EvalPie Then
                'atId as string -> multiple at allowed
                RaiseEvent evalSearch(hitPoint.AxisLabel, m_SvrTabId)
                '------------------------------------------------------------------------
                'Chart Mem per segment for one year 
                '------------------------------------------------------------------------
            ElseIf Me.m_Type = ChartType.MemPerSegPie Then
                'segment name is xlable [xValue - 1 = index of xlabel]
                For Each sgtEntry In GlobModule.Glob.SimpleSegmIdLst
                    ' Same name-to-id lookup as for MemPerSeg. sgtId stays 0 when no entry
                    ' matches.
                    If sgtEntry.sgtNme = Me.Chart.ChartAreas(0).AxisX.CustomLabels(hitPoint.XValue - 1).Text Then
                        sgtId = sgtEntry.sgtId
                    End If
                Next
                RaiseEvent segment(sgtId)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The tooltip shows the series name, the first Y value of the hovered point and the custom X
    ''' label. Here the label is taken at PointIndex directly, with no -1 shift.
    ''' </summary>
    Private Sub GetToolTipText(ByVal sender As Object, ByVal e As System.Windows.Forms.DataVisualization.Charting.ToolTipEventArgs) Handles Chart.GetToolTipText
        Dim MyArea As ChartArea

        Dim tooltip As HitTestResult = Me.Chart.HitTest(e.X, e.Y)
        Dim MySeries As Series = tooltip.Series
        MyArea = tooltip.ChartArea

        If tooltip.ChartElementType = ChartElementType.DataPoint Then
            ' A PointIndex of -1 means no concrete point was hit, so the default tooltip text is
            ' kept.
            If e.HitTestResult.PointIndex >= 0 Then
                'X: Datapoint in percent; Y: Datapoint in Barheight
                e.Text = MySeries.Name & ControlChars.NewLine &
                        "Count: " & MySeries.Points(tooltip.PointIndex).YValues(0) & ControlChars.NewLine &
                        MyArea.AxisX.CustomLabels(tooltip.PointIndex).Text

            End If
        End If

    End Sub

    ''' <summary>
    ''' When the menu closes, every per-series item is hidden. The next right-click then shows only
    ''' the item of the series it hit.
    ''' </summary>
    Private Sub ContextMenuBack(sender As Object, e As EventArgs) Handles ContextMenuStripMain.Closing
        For Each ser In Chart.Series
            For Each item In Me.ContextMenuStripMain.Items
                If item.Text = ser.Name Then
                    item.Available = False
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Maps combo position to alpha: index 0 gives 255, and index i from 1 to 10 gives 250 - 25*i.
    ''' For example Items(4) gives 150 and Items(10) gives 0. Items are compared by value, so with
    ''' duplicate entries the first index wins. With no match the value stays 0.
    ''' </summary>
    Private Sub TransparencyComboBox_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TransparencyComboBox.SelectedIndexChanged
        Dim transparencyValue As Integer
        Dim selectedTransp = TransparencyComboBox.SelectedItem

        If selectedTransp = TransparencyComboBox.Items(0) Then
            transparencyValue = 255
        ElseIf selectedTransp = TransparencyComboBox.Items(1) Then
            transparencyValue = 225
        ElseIf selectedTransp = TransparencyComboBox.Items(2) Then
            transparencyValue = 200
        ElseIf selectedTransp = TransparencyComboBox.Items(3) Then
            transparencyValue = 175
        ElseIf selectedTransp = TransparencyComboBox.Items(4) Then
            transparencyValue = 150
        ElseIf selectedTransp = TransparencyComboBox.Items(5) Then
            transparencyValue = 125
        ElseIf selectedTransp = TransparencyComboBox.Items(6) Then
            transparencyValue = 100
        ElseIf selectedTransp = TransparencyComboBox.Items(7) Then
            transparencyValue = 75
        ElseIf selectedTransp = TransparencyComboBox.Items(8) Then
            transparencyValue = 50
        ElseIf selectedTransp = TransparencyComboBox.Items(9) Then
            transparencyValue = 25
        ElseIf selectedTransp = TransparencyComboBox.Items(10) Then
            transparencyValue = 0
        End If
        ' False with no combo applies the alpha to the whole chart.
        chartModify.SetTransparency(Chart, transparencyValue, False, Nothing)
        ContextMenuStripMain.Close()
    End Sub

    ''' <summary>
    ''' Uses the same index-to-alpha table as the global combo. This combo is one of the shared
    ''' sub-items moved into the per-series dropdown.
    ''' </summary>
    Private Sub UniqueSeriesTransparencyCombo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles UniqueTransparencyCombo.SelectedIndexChanged
        Dim transparencyValue As Integer
        Dim selectedTransp = UniqueTransparencyCombo.SelectedItem

        If selectedTransp = UniqueTransparencyCombo.Items(0) Then
            transparencyValue = 255
        ElseIf selectedTransp = UniqueTransparencyCombo.Items(1) Then
            transparencyValue = 225
        ElseIf selectedTransp = UniqueTransparencyCombo.Items(2) Then
            transparencyValue = 200
        ElseIf selectedTransp = UniqueTransparencyCombo.Items(3) Then
            transparencyValue = 175
        ElseIf selectedTransp = UniqueTransparencyCombo.Items(4) Then
            transparencyValue = 150
        ElseIf selectedTransp = UniqueTransparencyCombo.Items(5) Then
            transparencyValue = 125
        ElseIf selectedTransp = UniqueTransparencyCombo.Items(6) Then
            transparencyValue = 100
        ElseIf selectedTransp = UniqueTransparencyCombo.Items(7) Then
            transparencyValue = 75
        ElseIf selectedTransp = UniqueTransparencyCombo.Items(8) Then
            transparencyValue = 50
        ElseIf selectedTransp = UniqueTransparencyCombo.Items(9) Then
            transparencyValue = 25
        ElseIf selectedTransp = UniqueTransparencyCombo.Items(10) Then
            transparencyValue = 0
        End If
        ' True together with the combo itself tells the modifier this is the per-series variant.
        chartModify.SetTransparency(Chart, transparencyValue, True, UniqueTransparencyCombo)
        ContextMenuStripMain.Close()
    End Sub

    ''' <summary>
    ''' Recolours the series whose menu item currently owns the colour item. OwnerItem.Text is that
    ''' series' name.
    ''' </summary>
    Private Sub SetColorToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SetColorToolStripMenuItem.Click
        Dim chrtMod As New ChartModifier()
        If Me.ColorDialog1.ShowDialog() <> DialogResult.OK Then Return
        Dim rgbColor = ColorDialog1.Color
        'Color the Datapoints
        For Each serie In Me.Chart.Series
            If serie.Name = Me.SetColorToolStripMenuItem.OwnerItem.Text Then
                For Each dp In serie.Points
                    ' Points are coloured individually as well, so points that already had their
                    ' own colour also take the new one.
                    dp.Color = rgbColor

                Next
                serie.Color = rgbColor
            End If
        Next
        ' The legend grid is rebuilt so that its colour cells match the new series colour.
        chrtMod.CreateLegend(Me.DataGridView1, Chart)
    End Sub

    ''' <summary>
    ''' One font is applied to the labels of both the X and the Y axis of the first chart area.
    ''' </summary>
    Private Sub ChangeAxesFontToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeAxesFontToolStripMenuItem.Click
        Dim newAxesFont As System.Drawing.Font
        If Me.FontDialog1.ShowDialog() <> DialogResult.OK Then Return
        newAxesFont = Me.FontDialog1.Font
        Me.Chart.ChartAreas(0).AxisX.LabelStyle.Font = newAxesFont
        Me.Chart.ChartAreas(0).AxisY.LabelStyle.Font = newAxesFont
    End Sub

    ''' <summary>
    ''' Changes only the font of the first legend.
    ''' </summary>
    Private Sub ChangeLegendFontToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        'Opens a Dialogbox for changing the LegendFont
        'Be careful if changing this font, the area includes other fonts as well (modify -> areafont)
        Dim newLegendFont As System.Drawing.Font
        If Me.FontDialog1.ShowDialog() = DialogResult.OK Then
            newLegendFont = Me.FontDialog1.Font
            Chart.Legends(0).Font = newLegendFont
        End If

    End Sub

    ''' <summary>
    ''' Writes the chart through its own serializer to the chosen file. An empty file name writes
    ''' nothing.
    ''' </summary>
    Private Sub SaveToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveToolStripMenuItem.Click
        'Shows the saveFileDialog and saves the diagramm as *.SiPDiag
        Me.SaveFileDialog1.Filter = "SIP-Diagramm | *.SiPDiag"
        Dim fileName As String
        If Me.SaveFileDialog1.ShowDialog() = DialogResult.OK Then
            fileName = Me.SaveFileDialog1.FileName
            If fileName = "" Then Exit Sub
            Chart.Serializer.Save(fileName)
        End If

    End Sub
    ''' <summary>
    ''' Replaces the chart content from a file saved by the handler above, then rebuilds the legend
    ''' grid from the loaded series.
    ''' </summary>
    Private Sub LoadToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LoadToolStripMenuItem.Click
        Dim fileName As String
        'Shows the opneFileDialog and closes the actual chart and shows the loaded chart
        Me.OpenFileDialog1.Filter = "SIP-Diagramm | *.SiPDiag"
        If Me.OpenFileDialog1.ShowDialog() = DialogResult.OK Then
            fileName = Me.OpenFileDialog1.FileName
            If fileName <> "" Then Chart.Serializer.Load(fileName)
            chartModify.CreateLegend(Me.DataGridView1, Chart)
        End If
    End Sub

    ''' <summary>
    ''' Copies the chart and the legend grid below it from the screen, so both must be visible and
    ''' not covered while this runs. For a 780 x 485 chart and a 200-high grid the bitmap is 780 x
    ''' 692.
    ''' </summary>
    Private Sub SaveAsPictureToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveAsPictureToolStripMenuItem.Click
        Dim fileName As String
        'A background is necessary, default background got the color transparent -> result always: black background
        Chart.BackColor = Color.White
        Dim bmp As New System.Drawing.Bitmap(Chart.Size.Width, Chart.Size.Height + 7 + DataGridView1.Height)
        Using g As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(bmp)
            '(left upper corner x and y of the part to copy; the menu height is added as offset)
            g.CopyFromScreen(Me.PointToScreen(Chart.Location).X, Me.PointToScreen(Chart.Location).Y + MainTopMenue.Size.Height, 0, 0, bmp.Size)
        End Using

        'Opens filedialog when image copied 
        Me.SaveFileDialog1.Filter = "Jpeg | *.jpeg"
        If Me.SaveFileDialog1.ShowDialog() = DialogResult.OK Then
            fileName = Me.SaveFileDialog1.FileName
            If fileName <> "" Then bmp.Save(fileName, System.Drawing.Imaging.ImageFormat.Jpeg)
        End If
        ' The background goes back to Transparent whatever it was before, after the image has been
        ' saved or the dialog cancelled.
        Chart.BackColor = Color.Transparent
        bmp.Dispose()
    End Sub

    ''' <summary>
    ''' The 3D track bars only take effect while 3D is on. Otherwise their value moves but the chart
    ''' is left unchanged.
    ''' </summary>
    Private Sub trackRotateChart_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles trackRotate.Scroll
        If Me.Chart.ChartAreas(0).Area3DStyle.Enable3D Then
            Me.Chart.ChartAreas(0).Area3DStyle.Rotation = Me.trackRotate.Value
        End If
    End Sub

    Private Sub trackChgPerspective_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles trackInclination.Scroll
        If Me.Chart.ChartAreas(0).Area3DStyle.Enable3D Then
            Me.Chart.ChartAreas(0).Area3DStyle.Inclination = Me.trackInclination.Value
        End If
    End Sub
    ''' <summary>
    ''' Moves the series one place up the collection. Example: with 4 series, the one at index 1 is
    ''' removed and reinserted at 2. The two-argument SeriesIsMoveable check guards the top end.
    ''' </summary>
    Private Sub MoveOneSeriesForwardToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveOneSeriesForwardToolStripMenuItem.Click
        Dim seriesUp As Series = chartModify.GetRightSeriesFromToolStrip(Chart, Me.MoveOneSeriesForwardToolStripMenuItem)
        Dim count As Integer = Chart.Series.Count
        Dim index As Integer = chartModify.GetSeriesIndex(Chart, seriesUp)
        If Not chartModify.SeriesIsMoveable(index, count) Then Return
        Chart.Series.RemoveAt(index)
        Chart.Series.Insert(index + 1, seriesUp)
    End Sub

    ''' <summary>
    ''' Moves the series one place down, to index - 1. The one-argument check guards index 0.
    ''' </summary>
    Private Sub MoveOneSerToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveOneSerToolStripMenuItem.Click
        Dim seriesUp As Series = chartModify.GetRightSeriesFromToolStrip(Chart, Me.MoveOneSerToolStripMenuItem)
        Dim count As Integer = Chart.Series.Count
        Dim index As Integer = chartModify.GetSeriesIndex(Chart, seriesUp)
        If Not chartModify.SeriesIsMoveable(index) Then Return
        Chart.Series.RemoveAt(index)
        Chart.Series.Insert(index - 1, seriesUp)
    End Sub

    ''' <summary>
    ''' Reinserts the series at index 0, the start of the collection.
    ''' </summary>
    Private Sub SendSeriesToBackToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SendSeriesToBackToolStripMenuItem.Click
        Dim seriesUp As Series = chartModify.GetRightSeriesFromToolStrip(Chart, Me.SendSeriesToBackToolStripMenuItem)
        Dim count As Integer = Chart.Series.Count
        Dim index As Integer = chartModify.GetSeriesIndex(Chart, seriesUp)
        If Not chartModify.SeriesIsMoveable(index) Then Return
        Chart.Series.RemoveAt(index)
        Chart.Series.Insert(0, seriesUp)
    End Sub

    ''' <summary>
    ''' After RemoveAt the collection holds count - 1 series, so inserting at count - 1 appends at
    ''' the end. Example: count 4, index 1, remove leaves 3, insert at 3.
    ''' </summary>
    Private Sub BringSeriesToFrontToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BringSeriesToFrontToolStripMenuItem.Click
        Dim seriesUp As Series = chartModify.GetRightSeriesFromToolStrip(Chart, Me.BringSeriesToFrontToolStripMenuItem)
        Dim count As Integer = Chart.Series.Count
        Dim index As Integer = chartModify.GetSeriesIndex(Chart, seriesUp)
        If Not chartModify.SeriesIsMoveable(index, count) Then Return
        Chart.Series.RemoveAt(index)
        Chart.Series.Insert(count - 1, seriesUp)
    End Sub

    Private Sub TrackBarPerspec_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrackPerspec.Scroll
        If Me.Chart.ChartAreas(0).Area3DStyle.Enable3D Then
            Me.Chart.ChartAreas(0).Area3DStyle.Perspective = Me.TrackPerspec.Value()
        End If
    End Sub

    Private Sub TrackBarPointDepth_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrackPointDepth.Scroll
        If Me.Chart.ChartAreas(0).Area3DStyle.Enable3D Then
            Me.Chart.ChartAreas(0).Area3DStyle.PointDepth = Me.TrackPointDepth.Value()
        End If
    End Sub

    Private Sub TrackBarPointGapDepth_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrackPointGapDepth.Scroll
        If Me.Chart.ChartAreas(0).Area3DStyle.Enable3D Then
            Me.Chart.ChartAreas(0).Area3DStyle.PointGapDepth = Me.TrackPointGapDepth.Value()
        End If
    End Sub

    ''' <summary>
    ''' Prints in landscape and names the print job after the first chart title, which must
    ''' therefore exist.
    ''' </summary>
    Private Sub PrintToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrintToolStripMenuItem.Click
        Dim prntDlg As New PrintDialog 'Create a PrintDialog
        Me.PrintDocument1.DefaultPageSettings.Landscape = True
        Me.PrintDocument1.DocumentName = Me.Chart.Titles(0).Text
        prntDlg.Document = Me.PrintDocument1 'Assign the PrintDocuemnt
        If prntDlg.ShowDialog() = Windows.Forms.DialogResult.OK Then 'If the DialogResult is OK
            PrintDocument1.Print()                                  'then the print the form image

        End If
    End Sub

    'This event prints the form
    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        ' Renders the chart to an in-memory PNG and draws it at the top-left margin, scaled to the
        ' computed width. The height keeps the image's aspect ratio.
        Dim g As Graphics = e.Graphics
        Dim height As Integer
        Dim width As Integer
        'Save a copy of the form on the memorystream
        Dim graphicStream As New System.IO.MemoryStream()
        Me.Chart.SaveImage(graphicStream, ChartImageFormat.Png)
        'Create an image out of the memorystream
        Dim imageToprint As Image = Image.FromStream(graphicStream)
        'Set the point on the paper where you want to print the image
        Dim pnt As New Point(e.PageSettings.Margins.Left, e.PageSettings.Margins.Top)
        'Draw the image
        If e.PageSettings.Landscape Then
            ' In landscape the printable area's Height is used as the page width, so the printable
            ' area is treated as portrait-oriented.
            width = e.PageSettings.PrintableArea.Height - e.PageSettings.Margins.Right - e.PageSettings.Margins.Top
        Else
            width = e.PageSettings.PrintableArea.Width - e.PageSettings.Margins.Right - e.PageSettings.Margins.Top
        End If
        ' Example: width 1000 and an 800 x 500 image give height 1000 / 800 * 500 = 625.
        height = width / imageToprint.Width * imageToprint.Height
        Dim rect As New Rectangle(pnt.X, pnt.Y, width, height)
        g.DrawImage(imageToprint, rect)
        ' The image is disposed before the stream it was created from.
        imageToprint.Dispose()
        graphicStream.Dispose()
        g.Dispose()
    End Sub
#End Region

#Region "Chartform Menu Control"
    ''' <summary>
    ''' Row 1 of the table layout is set to 200 to show the legend area and to 0 to collapse it.
    ''' </summary>
    Private Sub ShowLegendToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowLegendToolStripMenuItem.Click
        If Me.ShowLegendToolStripMenuItem.Checked Then
            Me.TableLayoutPanel1.RowStyles(1).Height = 200
        Else
            Me.TableLayoutPanel1.RowStyles(1).Height = 0
        End If


    End Sub
    ''' <summary>
    ''' Switches the chart area between 3D and 2D. It enables or disables every 3D track bar and
    ''' label together. The crosshair item is enabled only in 2D, mirroring the initial state set in
    ''' Load.
    ''' </summary>
    Private Sub Enable3DToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Enable3DToolStripMenuItem.Click
        If Me.Enable3DToolStripMenuItem.Checked Then
            Me.Chart.ChartAreas(0).Area3DStyle.Enable3D = True
            trackInclination.Enabled = True
            trackRotate.Enabled = True
            lbl0Inclination.Enabled = True
            lbl0Rotate.Enabled = True
            lblMinus180.Enabled = True
            lblMinus90.Enabled = True
            lblPlus180.Enabled = True
            lblPlus90.Enabled = True
            lblChgInclination.Enabled = True
            lblRotate.Enabled = True
            Me.EnableCrosshairToolStripMenuItem.Enabled = False

            lblPerspec0.Enabled = True
            lblPerspec100.Enabled = True
            lblChgPerspec.Enabled = True
            TrackPerspec.Enabled = True
            lblPointDep0.Enabled = True
            lblPointGapDep100.Enabled = True
            lblPointGapDep0.Enabled = True
            lblPointDep100.Enabled = True
            lblchgPtDepth.Enabled = True
            lblChgPtGapDepth.Enabled = True
            TrackPointDepth.Enabled = True
            TrackPointGapDepth.Enabled = True
        Else
            Me.Chart.ChartAreas(0).Area3DStyle.Enable3D = False
            trackInclination.Enabled = False
            trackRotate.Enabled = False
            lbl0Inclination.Enabled = False
            lbl0Rotate.Enabled = False
            lblMinus180.Enabled = False
            lblMinus90.Enabled = False
            lblPlus180.Enabled = False
            lblPlus90.Enabled = False
            lblChgInclination.Enabled = False
            lblRotate.Enabled = False
            Me.EnableCrosshairToolStripMenuItem.Enabled = True

            lblPerspec0.Enabled = False
            lblPerspec100.Enabled = False
            lblChgPerspec.Enabled = False
            TrackPerspec.Enabled = False
            lblPointDep0.Enabled = False
            lblPointGapDep100.Enabled = False
            lblPointGapDep0.Enabled = False
            lblPointDep100.Enabled = False
            lblchgPtDepth.Enabled = False
            lblChgPtGapDepth.Enabled = False
            TrackPointDepth.Enabled = False
            TrackPointGapDepth.Enabled = False
        End If
    End Sub


    ''' <summary>
    ''' Exports the chart to CSV, passing the cumulative flag. Any info text the export fills in is
    ''' shown afterwards.
    ''' </summary>
    Private Sub ExportToCSVToolStripMenuItem_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExportToCSVToolStripMenuItem.Click

        Dim exportChrt As New InExport.Analyse.ChartExport
        Dim exportInfo As String = ""
        exportChrt.Start(Chart, exportInfo, mIsCummulated)
        If exportInfo <> "" Then
            MsgBox(exportInfo)
        End If
    End Sub

    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' The checked state is flipped by hand here. Every point of every series gets the "Exploded"
    ''' custom attribute set to match it.
    ''' </summary>
    Private Sub EnableExplodeToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EnableExplodeToolStripMenuItem.Click
        Dim sinpl As Series
        Dim dtapt As DataPoint

        Dim sinpl1 As Series
        Dim dtapt1 As DataPoint

        If Me.EnableExplodeToolStripMenuItem.Checked Then
            Me.EnableExplodeToolStripMenuItem.Checked = False
            For Each sinpl In Chart.Series
                For Each dtapt In sinpl.Points
                    dtapt("Exploded") = "False"
                Next
            Next


        Else
            Me.EnableExplodeToolStripMenuItem.Checked = True
            For Each sinpl1 In Chart.Series
                For Each dtapt1 In sinpl1.Points
                    dtapt1("Exploded") = "True"
                Next
            Next
        End If

    End Sub

    ''' <summary>
    ''' Forwards the slider value to the modifier, which updates the axis intervals.
    ''' </summary>
    Private Sub trackInterval_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles trackInterval.Scroll
        chartModify.UpdateAxesIntervals(Chart, trackInterval.Value)

    End Sub
    ''' <summary>
    ''' Derives the interval slider range from the largest first Y value over all points. Example: a
    ''' maximum of 87 gives the label 174, Maximum 17.4, rounded to 17, and Value 8.7, rounded to 9.
    ''' When there are no points or all points are 0, everything is 0.
    ''' </summary>
    Public Sub setInterval()
        Dim sinpl As Series
        Dim dtapt As DataPoint
        Dim maxValue As Integer = 0

        For Each sinpl In Chart.Series
            For Each dtapt In sinpl.Points
                ' The Double Y value is rounded into the Integer maximum, so 87.6 becomes 88.
                If maxValue < dtapt.YValues(0) Then maxValue = dtapt.YValues(0)
            Next
        Next

        Me.lblIntervalMax.Text = maxValue * 2

        trackInterval.Maximum = maxValue * 2 / 10
        trackInterval.Minimum = 0
        trackInterval.TickFrequency = 5
        ' Set last so that the value falls inside the range just configured.
        Me.trackInterval.Value = (maxValue) / 10
    End Sub


    ''' <summary>
    ''' Handles both the help menu item and F1 through HelpRequested. Any failure to open the help
    ''' is shown as a message box.
    ''' </summary>
    Private Sub ToolStripHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripHelp.Click, Me.HelpRequested
        Try
            SipServerComm.HelpLink.OpenHelp("G_Lnk_Help_GraphAnalyse_")
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Column 1 holds the checkbox and column 0 the series name. The check is flipped in code, and
    ''' every series with that name is enabled or disabled to match.
    ''' </summary>
    Private Sub DataGridView1_CellClick(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellClick
        'Conlumn 1 (index =  Me.DataGridView1.Columns(1).DisplayIndex) is the checkbox
        Dim SerActivate As Series
        Dim SerDisActivate As Series

        ' RowIndex -1 is the header row and is ignored.
        If e.ColumnIndex = 1 AndAlso e.RowIndex >= 0 Then
            'Wenn Haken gesetzt, dann Serie enable
            If Me.DataGridView1.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = False Then
                Me.DataGridView1.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = True
                For Each SerActivate In Chart.Series
                    If SerActivate.Name = Me.DataGridView1.Rows(e.RowIndex).Cells(0).Value Then
                        SerActivate.Enabled = True
                    End If
                Next
            Else
                'sonst disable
                Me.DataGridView1.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = False
                For Each SerDisActivate In Chart.Series
                    If SerDisActivate.Name = Me.DataGridView1.Rows(e.RowIndex).Cells(0).Value Then
                        SerDisActivate.Enabled = False
                    End If
                Next
            End If
        End If
    End Sub

    Private Sub ChangeHeadline_Click(sender As Object, e As EventArgs) Handles ChangeHeadline.Click
        ' InputBox returns an empty string on Cancel, so both Cancel and empty input leave the
        ' title unchanged.
        Dim str As String = InputBox(LngSelect.LocalisationDb.GetLng(2806))
        If str <> "" Then
            Chart.Titles(0).Text = str
        End If

    End Sub

#End Region


    ''' <summary>
    ''' Raised from ActOnDoubleClick. The label strings passed in are converted implicitly to these
    ''' parameter types.
    ''' </summary>
    Public Event ccPerYear(ByVal ccId As Integer, ByVal year As Short, ByVal svrTabId As Long)
    Public Event segment(ByVal segmId As Integer)
    Public Event segmentPerYear(ByVal segmId As Integer, ByVal year As Short)
    Public Event memPerYear(ByVal year As Short, ByVal svrTabId As Long)
    Public Event appPerYear(ByVal atId As Long, ByVal year As Short, ByVal svrTabId As Long)
    Public Event rsSearch(ByVal rs As String, ByVal svrTabId As Long)
    Public Event evalSearch(ByVal eval As String, ByVal svrTabId As Long)
    Public Event evalPerYearSearch(ByVal eval As String, ByVal year As Short, ByVal svrTabId As Long)

End Class
