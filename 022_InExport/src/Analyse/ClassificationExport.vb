Imports DocumentFormat.OpenXml.Spreadsheet

Namespace Analyse
''' <summary>
''' Writes a list of top IPC or CPC classes to an Excel file: class, description, count and the
''' total count, one row per class in the order given.
''' </summary>
Public Class ClassificationExport

#Region "Step 0"

    ''' <summary>
    ''' Asks for the file; a cancelled dialog writes nothing. filePath holds the path written.
    ''' </summary>
    Public Sub Start(ByVal rowContent As List(Of IxsaLix.Types.Analyse.ClassificationExport), ByRef filePath As String, ByVal isIpc As Boolean)

        filePath = ExcelExportCommon.GetFilePath()
        If filePath <> "" Then
            ' The save dialog filter sets no extension, so .xlsx is added here.
            If Not filePath.EndsWith(".xlsx", System.StringComparison.OrdinalIgnoreCase) Then filePath += ".xlsx"
            CreateExcelFile(filePath, rowContent, isIpc)
        End If

    End Sub

#End Region

#Region " Create Excel "

    Private Sub CreateExcelFile(ByVal filePath As String, ByVal rowContent As List(Of IxsaLix.Types.Analyse.ClassificationExport), ByVal isIpc As Boolean)

        Dim export As New AnalyseExport
        Dim sheetData As SheetData = New SheetData
        Dim clsName As String = If(isIpc, "IPC", "CPC")

        sheetData.Append(ColumnHeaders(clsName))
        InsertRows(rowContent, sheetData)
        export.CreateExcelFile(filePath, sheetData, 4, clsName)

    End Sub

#End Region

#Region " Support Class "

    Private Function ColumnHeaders(ByVal clsName As String) As Row

        Dim createStyle As New EditCellValues()
        Dim row As New Row()

        row.Append(createStyle.CreateNumericOrTextCell(clsName, 1, True))
        row.Append(createStyle.CreateNumericOrTextCell("Description", 2, True))
        row.Append(createStyle.CreateNumericOrTextCell("Count", 3, True))
        row.Append(createStyle.CreateNumericOrTextCell("Total", 4, True))

        Return row
    End Function

    Private Sub InsertRows(ByVal rowContent As List(Of IxsaLix.Types.Analyse.ClassificationExport), ByVal sheetData As SheetData)

        Dim createStyle As New EditCellValues()

        For Each cls In rowContent
            Dim row As New Row()
            ' Class and description are text even when they look like numbers (class id 0).
            row.Append(createStyle.CreateTextCell(cls.Cls, 1, False))
            row.Append(createStyle.CreateTextCell(cls.Dsc, 2, False))
            row.Append(createStyle.CreateNumericOrTextCell(cls.Cnt, 3, False))
            row.Append(createStyle.CreateNumericOrTextCell(cls.TotalCnt, 4, False))
            sheetData.Append(row)
        Next

    End Sub

#End Region

End Class
End Namespace
