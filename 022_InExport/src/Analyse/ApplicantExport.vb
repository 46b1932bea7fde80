Imports System.Xml
Imports IxsaLix.Types.Analyse
Imports IxsaLix.Data.XML
Imports DocumentFormat.OpenXml.Spreadsheet

Namespace Analyse
''' <summary>
''' Writes the applicants-per-year reply of the server (as drawn by ChartCreator) to an Excel
''' file: one row per applicant, one column per year and the total in "ALL".
''' </summary>
Public Class ApplicantExport

#Region "Step 0"

    ''' <summary>
    ''' With fName empty the file is asked for; fName then holds the path written, or "" when the
    ''' dialog was cancelled.
    ''' </summary>
    Public Sub Start(ByVal resStr As String, ByRef fName As String)

        Dim lst As New List(Of AppPerYearAppEntry)

        ReadResStr(resStr, lst)

        If fName = "" Then fName = ExcelExportCommon.GetFilePath()
        If fName <> "" Then
            ' The save dialog filter sets no extension, so .xlsx is added here.
            If Not fName.EndsWith(".xlsx", System.StringComparison.OrdinalIgnoreCase) Then fName += ".xlsx"
            CreateExcelFile(fName, lst)
        End If

    End Sub

#End Region

#Region " Read Object Structur "

    ''' <summary>
    ''' Each child of the root "RN" is one applicant; each of its children is one year holding
    ''' name, id, year and count at positions 0 to 3.
    ''' </summary>
    Private Sub ReadResStr(ByVal resStr As String, ByVal lst As List(Of AppPerYearAppEntry))
        Dim xmlDoc As New XmlDocument
        xmlDoc.XmlResolver = Nothing
        xmlDoc.LoadXml(resStr)
        Dim xmlRoot = DirectCast(xmlDoc.SelectSingleNode("RN"), XmlElement)
        For Each xmlApp As XmlNode In xmlRoot
            Dim appEntry As New AppPerYearAppEntry
            For Each xmlYear As XmlNode In xmlApp
                Dim yearEntry As New AppPerYearAppEntry.AppPerYearYearEntry
                yearEntry.year = CLng(xmlYear.ChildNodes.Item(2).InnerText)
                yearEntry.cnt = CLng(xmlYear.ChildNodes.Item(3).InnerText)
                appEntry.years.Add(yearEntry)
                appEntry.nme = EntityConverter.Convert(xmlYear.ChildNodes.Item(0).InnerText, True)
                appEntry.atid = CLng(xmlYear.ChildNodes.Item(1).InnerText)
            Next
            lst.Add(appEntry)
        Next
    End Sub

#End Region

#Region " Create Excel "

    Private Sub CreateExcelFile(ByVal filePath As String, ByVal lst As List(Of AppPerYearAppEntry))

        Dim export As New AnalyseExport
        Dim sheetData As SheetData = New SheetData
        Dim yearLst As List(Of Long) = GetYears(lst)

        sheetData.Append(export.LabelHeaders(yearLst))
        InsertRows(lst, yearLst, sheetData)
        export.CreateExcelFile(filePath, sheetData, yearLst.Count + 2, "Applicant")

    End Sub

#End Region

#Region " Support Class "

    ''' <summary>
    ''' Every year named by any applicant, ascending.
    ''' </summary>
    Private Function GetYears(ByVal lst As List(Of AppPerYearAppEntry)) As List(Of Long)
        Dim yearLst As New List(Of Long)
        For Each app In lst
            For Each yy In app.years
                If Not yearLst.Contains(yy.year) Then yearLst.Add(yy.year)
            Next
        Next
        yearLst.Sort()
        Return yearLst
    End Function

    ''' <summary>
    ''' A year an applicant has no entry for gets 0.
    ''' </summary>
    Private Sub InsertRows(ByVal lst As List(Of AppPerYearAppEntry), ByVal yearLst As List(Of Long), ByVal sheetData As SheetData)

        Dim createStyle As New EditCellValues()

        For Each app In lst
            Dim row As New Row()
            row.Append(createStyle.CreateNumericOrTextCell(app.nme, 1, False))
            Dim cellCount As Integer = 2
            For Each yy In yearLst
                Dim cnt As Long = 0
                For Each yearEntry In app.years
                    If yearEntry.year = yy Then cnt += yearEntry.cnt
                Next
                row.Append(createStyle.CreateNumericOrTextCell(cnt, cellCount, False))
                cellCount += 1
            Next
            row.Append(createStyle.CreateNumericOrTextCell(app.GetAllYearsCummulated, cellCount, False))
            sheetData.Append(row)
        Next

    End Sub

#End Region

End Class
End Namespace
