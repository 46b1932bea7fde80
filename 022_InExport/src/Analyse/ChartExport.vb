Imports System.Windows.Forms.DataVisualization.Charting
Imports DocumentFormat.OpenXml.Spreadsheet

Namespace Analyse
''' <summary>
''' Writes the values of a chart (ChartCreator's ChartForm) to an Excel file: one row per series,
''' one column per point label (a year, a country, a status) and the total in "ALL".
''' </summary>
Public Class ChartExport

#Region "Step 0"

    ''' <summary>
    ''' Asks for the file; a cancelled dialog writes nothing. exportInfo is left for a message to
    ''' the user and stays "" when the file was written or the dialog cancelled.
    ''' </summary>
    Public Sub Start(ByVal chrt As Chart, ByRef exportInfo As String, ByVal isCummulated As Boolean)

        Dim filePath As String = ExcelExportCommon.GetFilePath()
        If filePath <> "" Then
            ' The save dialog filter sets no extension, so .xlsx is added here.
            If Not filePath.EndsWith(".xlsx", System.StringComparison.OrdinalIgnoreCase) Then filePath += ".xlsx"
            CreateExcelFile(filePath, chrt, isCummulated)
        End If

    End Sub

#End Region

#Region " Create Excel "

    Private Sub CreateExcelFile(ByVal filePath As String, ByVal chrt As Chart, ByVal isCummulated As Boolean)

        Dim export As New AnalyseExport
        Dim sheetData As SheetData = New SheetData
        Dim lblLst As List(Of String) = GetLabels(chrt)

        sheetData.Append(export.LabelHeaders(lblLst))
        InsertRows(chrt, lblLst, isCummulated, sheetData)
        export.CreateExcelFile(filePath, sheetData, lblLst.Count + 2, "Chart")

    End Sub

#End Region

#Region " Support Class "

    ''' <summary>
    ''' A point is named as the chart's X axis names it: by the custom label whose range holds its
    ''' X value (a chart whose years stand at positions 1, 2, ...), else by its X value (the year
    ''' itself), or, where it has none (a pie slice), by its axis label.
    ''' </summary>
    Private Function GetLabel(ByVal chrt As Chart, ByVal pt As DataPoint) As String
        If chrt.ChartAreas.Count > 0 Then
            For Each lbl As CustomLabel In chrt.ChartAreas(0).AxisX.CustomLabels
                If lbl.FromPosition <= pt.XValue AndAlso pt.XValue <= lbl.ToPosition Then Return lbl.Text
            Next
        End If
        If pt.XValue <> 0 Then Return pt.XValue.ToString
        Return pt.AxisLabel
    End Function

    ''' <summary>
    ''' Every point label of every series, in the order they first appear.
    ''' </summary>
    Private Function GetLabels(ByVal chrt As Chart) As List(Of String)
        Dim lblLst As New List(Of String)
        For Each ser As Series In chrt.Series
            For Each pt As DataPoint In ser.Points
                If Not lblLst.Contains(GetLabel(chrt, pt)) Then lblLst.Add(GetLabel(chrt, pt))
            Next
        Next
        Return lblLst
    End Function

    ''' <summary>
    ''' A cumulated chart already holds running totals, so its total is its last value; otherwise
    ''' the values are added up. A label a series has no point for stays empty.
    ''' </summary>
    Private Sub InsertRows(ByVal chrt As Chart, ByVal lblLst As List(Of String), ByVal isCummulated As Boolean, ByVal sheetData As SheetData)

        Dim createStyle As New EditCellValues()

        For Each ser As Series In chrt.Series
            Dim row As New Row()
            Dim total As Double = 0
            row.Append(createStyle.CreateNumericOrTextCell(ser.Name, 1, False))
            ' Cells go in column order, so the labels lead and each finds its point.
            For idx As Integer = 0 To lblLst.Count - 1
                For Each pt As DataPoint In ser.Points
                    If GetLabel(chrt, pt) = lblLst(idx) Then
                        Dim val As Double = pt.YValues(0)
                        row.Append(createStyle.CreateNumericOrTextCell(val, idx + 2, False))
                        If isCummulated Then total = val Else total += val
                        Exit For
                    End If
                Next
            Next
            row.Append(createStyle.CreateNumericOrTextCell(total, lblLst.Count + 2, False))
            sheetData.Append(row)
        Next

    End Sub

#End Region

End Class
End Namespace
