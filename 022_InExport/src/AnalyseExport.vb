' Writes a prepared SheetData into a new one-sheet .xlsx file with the Open XML SDK, adding a
' stylesheet from GenerateStyle and fixed column widths. It then tries to open the file in Excel
' through COM and, when Excel can't be started, offers to open the containing folder instead.
' LabelHeaders builds a header row in the layout callers use for their data rows. IOExceptions are
' reported and shown to the user; other errors are only reported.
Imports System.IO
Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Spreadsheet
Imports IxsaLix.Diagnostics
Imports IxsaLix.Dialogs
Imports IxsaLix.Forms

Public Class AnalyseExport

    ''' <summary>
    ''' The header row of a table with one column per label (a year, a country, a status): column 1
    ''' is blank, the labels fill columns 2 onward and "ALL" comes last.
    ''' </summary>
    Public Function LabelHeaders(ByVal labels As IEnumerable) As Row

        Dim createStyle As New EditCellValues()
        Dim colCount As Integer = 2
        Dim row As New Row()

        row.Append(createStyle.CreateNumericOrTextCell("", 1, True))

        For Each lbl In labels
            row.Append(createStyle.CreateNumericOrTextCell(lbl, colCount, True))
            colCount += 1
        Next

        row.Append(createStyle.CreateNumericOrTextCell("ALL", colCount, True))

        Return row
    End Function

    ''' <summary>
    ''' sheetData is moved into the new worksheet, so it must already hold the header and data rows;
    ''' columnCount sets how far the width-15 column range reaches.
    ''' </summary>
    Public Sub CreateExcelFile(ByVal filepath As String, ByVal sheetData As SheetData, ByVal columnCount As Integer, ByVal sheetName As String)

        Try
            Dim tempSpreadsheetDocument As SpreadsheetDocument = SpreadsheetDocument.Create(filepath, SpreadsheetDocumentType.Workbook)
            Dim stylesCreator As New GenerateStyle()

            Dim workbook As WorkbookPart = tempSpreadsheetDocument.AddWorkbookPart()
            workbook.Workbook = New Workbook()

            Dim stylesheet As WorkbookStylesPart = workbook.AddNewPart(Of WorkbookStylesPart)("rId3")
            Dim stylesheetObject As Stylesheet = stylesCreator.GenerateCellFormats()
            stylesheetObject.Save(stylesheet)
            Dim worksheetPart As WorksheetPart = workbook.AddNewPart(Of WorksheetPart)()
            ' An empty worksheet is set first and replaced further down by the full worksheet.
            worksheetPart.Worksheet = New Worksheet(New SheetData())

            Dim sheets As Sheets = tempSpreadsheetDocument.WorkbookPart.Workbook.AppendChild(Of Sheets)(New Sheets())

            Dim sheet As New Sheet()
            ' The sheet entry points at the worksheet part through its relationship id.
            sheet.Id = tempSpreadsheetDocument.WorkbookPart.GetIdOfPart(worksheetPart)
            sheet.SheetId = 1
            sheet.Name = sheetName

            sheets.Append(sheet)

            Dim worksheet As New Worksheet()
            ' Columns is appended before SheetData because the spreadsheet schema requires cols to
            ' come before sheetData in a worksheet.
            worksheet.Append(ColumnWidth(columnCount))
            worksheet.Append(sheetData)

            worksheetPart.Worksheet = worksheet
            workbook.Workbook.Save()
            
            ' The package is closed, which writes it to disk, before Excel is asked to open the
            ' same file.
            tempSpreadsheetDocument.Close()

            If ExcelCheck(filepath) = False Then OpenPath(filepath)


        Catch ex1 As IOException
            ErrorReporting.ReportError(ex1)
            SipDialog.Show("The excel export couldn't start. An other Programm access on the excel data!", "SIP", MessageBoxButtons.OK)
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try


    End Sub

    ''' <summary>
    ''' Column 1 gets width 25 and columns 2 through columnCount get 15; with columnCount 3 the
    ''' second range covers columns 2 and 3, and below 2 it is left out.
    ''' </summary>
    Private Function ColumnWidth(ByVal columnCount As Integer) As Columns

        Dim cols As New Columns()

        Dim col As New Column()
        col.Min = 1
        col.Max = 1
        col.Width = 25
        col.CustomWidth = True

        Dim col2 As New Column()
        col2.Min = 2
        col2.Max = columnCount
        col2.Width = 15
        col2.CustomWidth = True

        cols.Append(col)
        If columnCount >= 2 Then cols.Append(col2)

        Return cols

    End Function

    ''' <summary>
    ''' On Error Resume Next makes a failed CreateObject leave xls as Nothing, giving False; errors
    ''' while opening the workbook are skipped too, so the result is True once an Excel instance
    ''' exists.
    ''' </summary>
    Private Function ExcelCheck(ByVal path As String)

        On Error Resume Next
        Dim xls = CreateObject("Excel.Application")

        If xls Is Nothing Then
            ExcelCheck = False
            Exit Function
        End If

        xls.Application.workbooks.open(path)
        xls.Application.visible = True

        ExcelCheck = True

    End Function

    ''' <summary>
    ''' Trims characters from the end until the last one is a backslash, leaving the folder path, so
    ''' the path must hold a backslash; the question text comes by number from the localisation
    ''' database.
    ''' </summary>
    Private Sub OpenPath(ByVal filepath As String)
        Dim DialogBox As New DialogBox()
        While filepath.Substring((filepath.Length - 1)) <> "\"
            filepath = filepath.Remove(filepath.Length - 1)
        End While
        DialogBox.ShowYesNo(LngSelect.LocalisationDb.GetLng(7086), "SIP")
        If DialogBox.ClickedButton Is DialogBox.Buttons.Yes Then
            Process.Start("explorer", filepath)
        End If
    End Sub

End Class
