' Builds a spreadsheet workbook file from a result list with the Open XML SDK, then opens it or
' offers to show its folder. CreateExcelWorksheet creates the package and writes a stylesheet. It
' appends a header row and one content row per data row, sets column widths and adds hyperlink
' relationships for document numbers and legal-status cells. It then anchors images and PDF icons,
' attaches the single sheet to the workbook and saves. Helper classes build the rows, styles,
' widths and images. A progress bar is updated and UI messages are pumped while rows and images
' are processed.
Imports IxsaLix
Imports SipServerComm
Imports System.Data
Imports LngSelect
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Spreadsheet
Imports System.Drawing
Imports System.Drawing.Imaging


Public Class ExcelExport_v2

    Public Sub CreateExcelWorksheet(resList As ResultListData, imgList As Dictionary(Of Long, Image), patentList As Dictionary(Of Long, SipPatentMember), docNoLink As Boolean, filePath As String, addFldLst As List(Of AdditionalField), progBar As IxsaLix.Controls.SipProgressBar)
        Try
            ' Create a spreadsheet document by supplying the filepath.
            ' By default, AutoSave = true, Editable = true, and Type = xlsx.
            Using xlDoc As _
                SpreadsheetDocument = SpreadsheetDocument.Create(filePath,
                SpreadsheetDocumentType.Workbook)

                Dim editCellValue As New EditCellValues
                Dim addStyle As New GenerateStyle
                Dim addColumnHeader As New CreateRowsAndHeader
                Dim colWidth As New SetColumnWidth
                Dim imgInsert As New InsertImages
                Dim patList As DataTable = resList.Tables(0)
                Dim sheetname As String

                sheetname = "Excel Export"

                ' Add a WorkbookPart to the document.
                Dim wbPart As WorkbookPart = xlDoc.AddWorkbookPart


                ' Add a WorksheetPart to the WorkbookPart.
                Dim wsPart As WorksheetPart = wbPart.AddNewPart(Of WorksheetPart)

                Dim fileVer = New FileVersion With {.ApplicationName = "Microsoft Office Excel"}

                ' Create the Workbook.
                Dim newBook As New Workbook()
                Dim newSheet As New Worksheet()
                Dim rowData As New SheetData()
                ' The stylesheet is written before any rows so that the style indexes set by the
                ' cell helpers (1, 2, 3) resolve against the formats generated here.
                Dim stylesPart As WorkbookStylesPart = wbPart.AddNewPart(Of WorkbookStylesPart)("rId3")
                Dim styles As Stylesheet = addStyle.GenerateCellFormats()
                styles.Save(stylesPart)

                Dim worksheetPartId As String
                worksheetPartId = wbPart.GetIdOfPart(wsPart)

                ' The header takes sheet row 1, which is why content rows are created with rowIdx
                ' + 1 and start at row 2.
                rowData.Append(addColumnHeader.AddColumnHeaders(resList.Tables(0), addFldLst))

                Dim rowIdx As Integer = 0

                Dim emptyRow As New Row()

                ' Data rows are walked from last to first. With 3 rows, DataRow 2 lands in sheet
                ' row 2 and DataRow 0 in sheet row 4; the hyperlink and image loops below use the
                ' same reverse order so their positions line up.
                For i = patList.Rows.Count - 1 To 0 Step -1
                    Dim aRow As DataRow = patList.Rows(i)
                    ' Content extraction.

                    rowIdx = rowIdx + 1
                    rowData.Append(
                        addColumnHeader.CreateContentRow(resList, aRow, rowIdx + 1, docNoLink, addFldLst, ShareStringPart(xlDoc), docNoLink))

                    'progress-bar update
                    Try
                        ' With an image column, this phase fills only 0–10 percent and the image
                        ' loop fills 10–100. For example, 5 of 20 rows gives CInt(2.5), which
                        ' rounds to even and yields 2.
                        If showCol.ImgCol Then
                            progBar.GrayPercent = CInt(rowIdx / patList.Rows.Count * 10)
                        Else
                            progBar.GrayPercent = CInt(rowIdx / patList.Rows.Count * 100)
                        End If
                    Catch ex As Exception
                        'report error
                        Diagnostics.ErrorReporting.ReportError(ex)
                    End Try

                    Application.DoEvents()
                Next

                ' Column widths are appended before the sheet data because the worksheet schema
                ' requires cols to precede sheetData.
                newSheet.Append(colWidth.SetColumnWidths)

                newSheet.Append(rowData)
                wsPart.Worksheet = newSheet

                'create hyperLinks
                Dim hypLinks As New Hyperlinks()
                ' hypCount serves both as the relationship id suffix and as the sheet row number,
                ' so the first link goes to A2, the first content row.
                Dim hypCount As Integer = 2 ' Href-index starts with 2
                Dim cnt As Integer

                If docNoLink Then
                    'docNo-Links
                    hypCount = 2
                    For i = resList.Tables(0).Rows.Count - 1 To 0 Step -1
                        wsPart.AddHyperlinkRelationship(New Uri(GetDocNoLink(GetDocId(CStr(resList.Tables(0).Rows(i).Item(0)), patentList)), UriKind.Absolute), True, "rId" & hypCount)
                        hypLinks.Append(editCellValue.AddHyperlinks("rId" & hypCount, hypCount, "A"))

                        hypCount = hypCount + 1
                    Next

                    'legal-state links
                    If showCol.LegalStatCol Then
                        Try
                            hypCount = 2
                            For j = resList.Tables(0).Rows.Count - 1 To 0 Step -1
                                For colIdx = 0 To resList.Tables(0).Columns.Count - 1
                                    ' Every column name is checked for each row, so a link is
                                    ' added only when a "Legal Status" column exists. Its column
                                    ' letter comes from LegalStatePos, and the "r2Id" prefix keeps
                                    ' these ids apart from the "rId" ids of document links. An
                                    ' exception stops the remaining legal-state links, but links
                                    ' already appended are kept.
                                    If resList.Tables(0).Columns(colIdx).ToString = "Legal Status" Then
                                        wsPart.AddHyperlinkRelationship(New Uri(CStr(resList.Tables(0).Rows(j).Item("LegalStatLink")), UriKind.Absolute), True, "r2Id" & hypCount)
                                        hypLinks.Append(editCellValue.AddHyperlinks("r2Id" & hypCount, hypCount, editCellValue.GetColumnName(addColumnHeader.LegalStatePos)))

                                        hypCount = hypCount + 1
                                    End If
                                Next
                            Next
                        Catch ex As Exception 'During legal state link export
                            Diagnostics.ErrorReporting.ReportError(ex)
                        End Try
                    End If

                    ' Position 2 is right after the two children already appended (widths and
                    ' sheet data), which places hyperlinks after sheetData as the schema order
                    ' requires.
                    wsPart.Worksheet.InsertAt(hypLinks, 2)
                End If


                ' Insert images.
                Dim pdfCnt As Integer
                pdfCnt = 0
                cnt = 0

                For i = imgList.Values.Count - 1 To 0 Step -1
                    If showCol.ImgCol Then
                        Try
                            imgInsert.InsertImage(newSheet, imgList.Values(i), cnt + 1, 1, 100000, 1200000, 0, False, "")
                            ' The position advances for every image, so each image stays beside
                            ' its row.
                            cnt = cnt + 1
                        Catch ex As Exception
                            Diagnostics.ErrorReporting.ReportError(ex)
                            cnt = cnt + 1
                        End Try
                    End If

                    'progress-bar update
                    Try
                        ' Maps images handled onto 10–100 percent. For example, 3 of 6 gives 10 +
                        ' 45 = 55. cnt only advances when the image column is shown, so otherwise
                        ' the bar stays at 10.
                        progBar.GrayPercent = CInt(10 + cnt / imgList.Count * 90)
                    Catch ex As Exception
                        'report error
                        Diagnostics.ErrorReporting.ReportError(ex)
                    End Try

                    Application.DoEvents()
                Next

                'insert DocPdf-Icon
                If showCol.PdfDocLink And Not addColumnHeader.pdfLinkPos = 0 Then
                    ' One PDF icon is placed per data row, in reverse row order. The column
                    ' argument is pdfLinkPos minus one, and each icon gets row offset pdfCnt + 1
                    ' along with that row's "PDF-Link" value.
                    For i = patList.Rows.Count - 1 To 0 Step -1
                        Try
                            imgInsert.InsertImage(newSheet, My.Resources.documentpdf.Clone, pdfCnt + 1, addColumnHeader.pdfLinkPos - 1, 25000, 300000, pdfCnt + 1, True, patList.Rows(i).Item("PDF-Link"))
                            pdfCnt = pdfCnt + 1
                        Catch ex As Exception
                            Diagnostics.ErrorReporting.ReportError(ex)
                            ' Counting a failed icon keeps each later icon on its own row.
                            pdfCnt = pdfCnt + 1
                        End Try
                    Next
                End If


                ' Create a Sheets object.
                Dim sheets2 As New Sheets
                Dim sheet2 As New Sheet()
                ' Append a new worksheet and associate it with the workbook.
                sheet2.Name = "Patents"
                ' The sheet's Id is the relationship id of the worksheet part, which links the
                ' workbook entry to the saved sheet data.
                sheet2.SheetId = 1
                sheet2.Id = wbPart.GetIdOfPart(wsPart)
                sheets2.Append(sheet2)

                ' Append a Sheets object to the workbook.
                newBook.Append(fileVer)
                ' FileVersion is appended before Sheets to match the element order the workbook
                ' schema expects.
                newBook.Append(sheets2)

                ' Save the new worksheet.
                wsPart.Worksheet.Save()

                ' Close the document.
                xlDoc.WorkbookPart.Workbook = newBook
                ' The workbook element is assigned and saved only after the worksheet has been
                ' saved, so the package is complete before Close.
                xlDoc.WorkbookPart.Workbook.Save()
                xlDoc.Close()
            End Using

            'open excel-export 
            If ExcelCheck(filePath) = False Then
                ' OpenPath runs only when ExcelCheck returns False, which happens only when the
                ' automation object could not be created.
                OpenPath(filePath)
            End If

        Catch ex As IO.IOException
            Diagnostics.ErrorReporting.ReportError(ex)
            ' An IOException from creating the file is reported to the user as the file being in
            ' use.
            IxsaLix.Dialogs.SipDialog.Show("The excel export couldn't start. An other Programm access on the excel data!", "SIP", Windows.Forms.MessageBoxButtons.OK)
        Catch ex As Exception
            Diagnostics.ErrorReporting.ReportError(ex)
        End Try
    End Sub

#Region "LinkDocument"

    ''' <summary>
    ''' Appends docId as the last query value of a fixed viewer address.
    ''' </summary>
    Private Function GetDocNoLink(docId As String) As String
        Return "http://www.patentviewer.example/13_Data/PatentViewer.aspx?typ=1&ff=&d=" & docId
    End Function

    ''' <summary>
    ''' Matches FullName case-insensitively and returns the first matching member's DocId as text,
    ''' or Nothing when none matches.
    ''' </summary>
    Private Function GetDocId(docNo As String, patentList As Dictionary(Of Long, SipPatentMember)) As String
        For Each pat In patentList.Values
            If pat.FullName.ToLower.Equals(docNo.ToLower) Then
                Return pat.DocId.ToString
            End If
        Next

        Return Nothing
    End Function

#End Region

#Region "Share-String"

    ''' <summary>
    ''' Called once per content row. The first call adds the part and later calls return that same
    ''' part, so all rows share one string table.
    ''' </summary>
    Private Function ShareStringPart(xl As SpreadsheetDocument) As SharedStringTablePart
        If xl.WorkbookPart.GetPartsOfType(Of SharedStringTablePart)().Count > 0 Then
            Return xl.WorkbookPart.GetPartsOfType(Of SharedStringTablePart)().First()
        Else
            Return xl.WorkbookPart.AddNewPart(Of SharedStringTablePart)()
        End If
    End Function

#End Region

#Region "ExcelLink"
    ''' <summary>
    ''' Wraps both values in double quotes and joins them with a semicolon. For example, link a and
    ''' text b give "a";"b".
    ''' </summary>
    Private Function GetExcelLink(ByVal link As String, linkTxt As String) As String
        Return """" & link & """" & ";" & """" & linkTxt & """"
    End Function

#End Region

    Private Function ExcelCheck(path As String)
        ' With On Error Resume Next, any failure after the object is created is ignored, and the
        ' function still returns True.
        On Error Resume Next
        Dim Xl As Object

        Xl = CreateObject("Excel.Application")
        If (Xl Is Nothing) Then
            Return False
        End If

        'late binding
        Xl.Application.workbooks.open(path)
        Xl.Application.visible = True

        Return True
    End Function

    Private Sub OpenPath(filepath As String)
        Dim db As New IxsaLix.Forms.DialogBox

        ' Removes characters from the end until the last one is a backslash, leaving the folder
        ' path. For example, C:\out\x.xlsx becomes C:\out\.
        While Not (filepath.Substring(filepath.Length - 1) = "\")
            filepath = filepath.Remove(filepath.Length - 1)
        End While

        ' Asks a yes/no question using localized text 7086 and opens the folder in the file
        ' explorer only on Yes.
        db.ShowYesNo(GetLng(7086), "SIP")
        If db.ClickedButton Is db.Buttons.Yes Then
            Process.Start("explorer", filepath)
        End If
    End Sub

End Class
