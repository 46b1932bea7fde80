' Helpers that act on a Windows Forms Chart, mostly through its first chart area. They fill a grid
' that mirrors each series' values, find series by name or by reference, reorder series on drag,
' draw a red crosshair at the mouse, change point transparency and set the Y axis scale.
' ShowMouseOverChart and ShowMouseOverLegend give points a dotted black 3-pixel border, and
' RemoveMouseOverEffect clears it again by setting border width 0 on every point of every series.
Imports System.Windows.Forms.DataVisualization.Charting

Public Class ChartModifier


    ''' <summary>
    ''' Rebuilds the grid from nothing: column 0 holds the series name, 1 a Show checkbox and 2 a
    ''' color swatch. After those comes one column per point of the first series, titled by the X
    ''' axis custom label at index XValue - 1, so a point with XValue 3 takes CustomLabels(2). This
    ''' expects X values to start at 1, with a custom label for each.
    ''' </summary>
    Public Sub CreateLegend(ByRef gridView As DataGridView, ByVal chrt As Chart)

        gridView.Columns.Clear()
        gridView.Rows.Clear()

        gridView.Columns.Add("clmSeries", "Series")
        Dim showColumn As New DataGridViewCheckBoxColumn
        showColumn.Name = "clmShw"
        showColumn.HeaderText = "Show"
        showColumn.Width = 15
        gridView.Columns.Add(showColumn)

        Dim ImgColumn = New DataGridViewImageColumn()
        ImgColumn.Name = "clmClr"
        ImgColumn.HeaderText = "Color"
        ImgColumn.Width = 15
        gridView.Columns.Add(ImgColumn)

        ' With no series, the grid keeps only the three fixed columns and gets no rows.
        If chrt.Series.Count > 0 Then
            For Each dataP As DataPoint In chrt.Series(0).Points
                gridView.Columns.Add("clm" & chrt.ChartAreas(0).AxisX.CustomLabels(CInt(dataP.XValue - 1)).Text, chrt.ChartAreas(0).AxisX.CustomLabels(CInt(dataP.XValue - 1)).Text)
            Next
        End If

        For Each actSeries As Series In chrt.Series

            Dim row = New DataGridViewRow()

            Dim cell As New DataGridViewTextBoxCell()
            cell.Value = actSeries.Name
            row.Cells.Add(cell)

            Dim cb As New DataGridViewCheckBoxCell
            ' Every row starts checked.
            cb.Value = True
            row.Cells.Add(cb)

            Dim imgcell As DataGridViewImageCell = New DataGridViewImageCell()
            ' A 20x20 bitmap filled with the series color serves as the swatch; Using disposes
            ' only the Graphics, so the bitmap stays alive in the cell.
            Dim bmp As New Bitmap(20, 20)
            Using g As Graphics = Graphics.FromImage(bmp)
                g.Clear(actSeries.Color)
            End Using
            imgcell.Value = bmp
            row.Cells.Add(imgcell)

            ' Only the first Y value of each point is shown, in point order, so the cells line up
            ' with the label columns by position.
            For Each datapoint As DataPoint In actSeries.Points
                cell = New DataGridViewTextBoxCell()
                cell.Value = datapoint.YValues(0).ToString
                row.Cells.Add(cell)
            Next

            gridView.Rows.Add(row)
        Next

        ' Below 40 columns, the name and value columns share the width while the checkbox and
        ' color columns fit their content; from 40 columns on, the whole grid sizes every column
        ' to its cells.
        If gridView.Columns.Count < 40 Then

            ' Starts at 3 to skip the three fixed columns.
            For j As Integer = 3 To gridView.Columns.Count - 1
                gridView.Columns.Item(j).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            Next
            gridView.Columns.Item(0).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            gridView.Columns.Item(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
            gridView.Columns.Item(2).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
        Else
            gridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
        End If

    End Sub

    ''' <summary>
    ''' Matches series names against the text of the menu item's owner item; if several match, the
    ''' last one wins, and with no match the result is Nothing.
    ''' </summary>
    Public Function GetRightSeriesFromToolStrip(ByVal actChart As Chart, ByVal MenuItem As LngSelect.LocalisedControls.ToolStripMenuItem) As Series
        Dim actSeries As Series = Nothing

        For Each ser As Series In actChart.Series
            If ser.Name = MenuItem.OwnerItem.Text Then
                actSeries = ser
            End If
        Next
        Return actSeries
    End Function
    ''' <summary>
    ''' Compares by reference, not by name; when nothing matches, the result stays at 0, the default
    ''' of sersIdx.
    ''' </summary>
    Public Function GetSeriesIndex(ByVal actChart As Chart, ByVal sers As Series) As Integer
        Dim sersIdx As Integer
        Dim sersCnt As Integer = actChart.Series.Count
        For i As Integer = 0 To sersCnt - 1
            If actChart.Series(i) Is sers Then
                sersIdx = i
            End If
        Next
        Return sersIdx
    End Function

    ''' <summary>
    ''' Both indexes are taken before removal, so the later insert is shifted by the removal.
    ''' Example with A,B,C: dragging A (0) onto C (2) gives B,C,A, and dragging C (2) onto A (0)
    ''' gives C,A,B.
    ''' </summary>
    Public Sub DoDragDrap(ByVal Chart As Chart, ByVal dragSeries As Series, ByVal hitTestRslt As HitTestResult)

        Chart.Cursor = Cursors.Cross
        Dim selIdx As Integer = GetSeriesIndex(Chart, dragSeries)
        Dim hoverIdx As Integer = GetSeriesIndex(Chart, hitTestRslt.Series)
        Chart.Series.RemoveAt(selIdx)
        Chart.Series.Insert(hoverIdx, dragSeries)
    End Sub
    ''' <summary>
    ''' Styles both cursor lines as 2-pixel red dash-dot and moves them to the mouse's pixel
    ''' position inside the first chart area.
    ''' </summary>
    Public Sub EnalbeCrossHair(ByVal chart As Chart, ByVal e As MouseEventArgs)
        Dim pos As PointF = New PointF()
        chart.ChartAreas(0).CursorY.LineWidth = 2
        chart.ChartAreas(0).CursorY.LineDashStyle = ChartDashStyle.DashDot
        chart.ChartAreas(0).CursorY.LineColor = Color.Red
        chart.ChartAreas(0).CursorX.LineWidth = 2
        chart.ChartAreas(0).CursorX.LineDashStyle = ChartDashStyle.DashDot
        chart.ChartAreas(0).CursorX.LineColor = Color.Red
        pos.X = CType(e.Location.X, Single)
        pos.Y = CType(e.Location.Y, Single)

        chart.ChartAreas(0).CursorY.SetCursorPixelPosition(pos, True)
        chart.ChartAreas(0).CursorX.SetCursorPixelPosition(pos, True)
    End Sub

    ''' <summary>
    ''' Restores every point's border to width 0 and the series' own border color, which undoes the
    ''' hover highlight.
    ''' </summary>
    Public Sub RemoveMouseOverEffect(ByVal chart As Chart, ByVal type As GlobalDeclarations.ChartType)

        Dim sersCnt As Integer = chart.Series.Count

        Dim seriesColor As Color
        Dim pointColor As Color


        For i As Integer = 0 To sersCnt - 1

            For Each dataP As DataPoint In chart.Series(i).Points
                If type = GlobalDeclarations.ChartType.MemPerSegPie Then
                    pointColor = dataP.Color
                Else
                    pointColor = chart.Series(i).Color
                End If
                seriesColor = chart.Series(i).BorderColor
                dataP.BorderWidth = 0
                dataP.BorderColor = seriesColor
                dataP.BorderDashStyle = ChartDashStyle.NotSet

            Next
        Next

    End Sub
    ''' <summary>
    ''' Finds the chart series whose name matches the hit series, then the point at PointIndex. The
    ''' hit must therefore be on a data point with a valid index.
    ''' </summary>
    Public Sub ShowMouseOverChart(ByVal Chart As Chart, ByVal hitTestRslt As HitTestResult)
        Dim hoverSeries As Series = hitTestRslt.Series
        Dim dataP As DataPoint = Nothing

        For j As Integer = 0 To Chart.Series.Count - 1
            If hoverSeries.Name = Chart.Series(j).Name Then
                dataP = Chart.Series(j).Points(hitTestRslt.PointIndex)
            End If
        Next
        dataP.BorderDashStyle = ChartDashStyle.Dot
        dataP.BorderColor = Color.Black
        dataP.BorderWidth = 3
    End Sub
    ''' <summary>
    ''' Pie chart types are left alone. For other types, a legend item with more than two cells
    ''' names its series in cell 1, and every point of that series gets the hover border.
    ''' </summary>
    Public Sub ShowMouseOverLegend(ByVal Chart As Chart, ByVal hitTestRslt As HitTestResult, ByVal type As GlobalDeclarations.ChartType)
        Dim actDataPoints As DataPointCollection = Nothing
        If type <> GlobalDeclarations.ChartType.MemPerSegPie And type <> GlobalDeclarations.ChartType.RsPie Then
            Dim legendItem As LegendItem = CType(hitTestRslt.Object, LegendItem)
            If legendItem.Cells.Count > 2 Then

                For Each ser As Series In Chart.Series
                    If ser.Name = legendItem.Cells(1).Text Then
                        actDataPoints = ser.Points
                    End If
                Next

                If actDataPoints IsNot Nothing Then
                    For Each dataP As DataPoint In actDataPoints
                        dataP.BorderDashStyle = ChartDashStyle.Dot
                        dataP.BorderColor = Color.Black
                        dataP.BorderWidth = 3
                    Next
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Color.FromArgb keeps each point's RGB and replaces only alpha with Value, which must lie
    ''' between 0 and 255. When onlyOneSeries is True, the combo must be given, because its owner
    ''' item's text picks the series.
    ''' </summary>
    Public Sub SetTransparency(ByVal chart As Chart, ByVal Value As Integer, Optional ByVal onlyOneSeries As Boolean = False, Optional ByVal UniqueTransparencyCombo As ToolStripComboBox = Nothing)

        If onlyOneSeries Then
            For Each ser As Series In chart.Series
                If ser.Name = UniqueTransparencyCombo.OwnerItem.Text Then
                    For Each dataP As DataPoint In ser.Points
                        dataP.Color = Color.FromArgb(Value, dataP.Color)
                    Next
                End If
            Next

        Else
            For Each ser As Series In chart.Series
                For Each dataP As DataPoint In ser.Points
                    dataP.Color = Color.FromArgb(Value, dataP.Color)
                Next
            Next
        End If

    End Sub
    ''' <summary>
    ''' True for any index but the first, meaning the series can still move toward the front.
    ''' </summary>
    Public Function SeriesIsMoveable(ByVal sersIdx As Integer) As Boolean
        If sersIdx <> 0 Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' True for any index but the last; with 4 series, index 3 gives False.
    ''' </summary>
    Public Function SeriesIsMoveable(ByVal sersIdx As Integer, ByVal sersCnt As Integer) As Boolean
        If sersIdx <> sersCnt - 1 Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Example: value 7 sets the Y maximum to 70 and the interval to Ceiling(70 / 4) = 18.
    ''' </summary>
    Public Sub UpdateAxesIntervals(ByVal chart As Chart, ByVal value As Integer)
        Dim intervall As Double = 0

        value *= 10

        intervall = Math.Ceiling(value / 4.0)

        chart.ChartAreas(0).AxisY.Maximum = value

        chart.ChartAreas(0).AxisY.Interval = intervall

    End Sub


End Class
