' Builds an Excel sheet of counts per country per year from an XML result string. Start creates
' one entry per year in the range. ReadResStr fills each entry's country list from the XML,
' getCcById adds names from the database, and enableUsed marks the countries selected by name.
' InsertRows then writes one row per marked country, with a cell per year and a total, under the
' header row from ColumnHeaders, and AnalyseExport writes the file. Rows are built by position, so
' each year's list must hold the same countries in the same order.
Imports IxsaLix.Types.Analyse
Imports IxsaLix.Data
Imports System.Windows.Forms
Imports System.Xml
Imports INavOptions.ExtendedInterface
Imports DocumentFormat.OpenXml.Spreadsheet

Namespace Analyse
Public Class CountryExport

    Private excelAppOld As Object

#Region "Step 0"

    ''' <summary>
    ''' resStr must carry one years element per year from startYear to endYear, in that order, and
    ''' ccSelLst holds country names as stored in the CountryCode table's Text column.
    ''' </summary>
    Public Sub Start(ByVal resStr As String, ByVal ccSelLst As List(Of String), ByVal startYear As Short, ByVal endYear As Short, ByRef errMsg As String)

        Dim filePath As String = ""
        Dim lst As New List(Of CountriesPerYearsYear)

        lst.Clear()
        Dim result As Integer
        ' Both bounds are inclusive, so a range of three years gives three entries.
        For i As Integer = startYear To endYear
            Dim yearLstObj = New CountriesPerYearsYear
            yearLstObj.year = i
            lst.Add(yearLstObj)
        Next

        ReadResStr(resStr, lst)
        getCcById(lst)

        enableUsed(ccSelLst, lst)
        ' An empty path means the dialog was cancelled, and no file is written.
        filePath = ExcelExportCommon.GetFilePath()
        If filePath <> "" Then
            If result = -1 Then Exit Sub
            ' The comparison ignores case, so a name already ending in .XLSX is kept as typed.
            If Not filePath.EndsWith(".xlsx", System.StringComparison.OrdinalIgnoreCase) Then filePath += ".xlsx"
            CreateExcelFile(filePath, lst)
        End If
        If errMsg <> "" Then MsgBox(errMsg, 0, "Excel Export failed")

    End Sub

#End Region

#Region " Read Object Structur "

    ''' <summary>
    ''' Expects a root element RN whose years children each hold one node per country, with the
    ''' country id as that node's first child and its count as its last child; other children of RN
    ''' are skipped.
    ''' </summary>
    Private Sub ReadResStr(resStr As String, lst As List(Of CountriesPerYearsYear))
        Dim yearCnt As Integer = 0
        Dim xmlDoc As New XmlDocument
        xmlDoc.LoadXml(resStr)
        Dim xmlRoot = DirectCast(xmlDoc.SelectSingleNode("RN"), XmlElement)
        For Each xmlEmt As XmlNode In xmlRoot
            Dim yy As New CountriesPerYearsYear
            If xmlEmt.Name = "years" Then
                For Each xmlCcNd As XmlNode In xmlEmt
                    Dim ccObj As New CountriesPerYearsYear.CountriesPerYearCountry()
                    ' The nth years element fills the nth entry of lst, so the XML may list no
                    ' more years than the range holds; CShort and CInt throw on text that isn't a
                    ' number.
                    ccObj.ccId = CShort(xmlCcNd.FirstChild.InnerText)
                    ccObj.cnt = CInt(xmlCcNd.LastChild.InnerText)
                    lst.Item(yearCnt).ccLst.Add(ccObj)
                Next
                yearCnt += 1
            End If
        Next
    End Sub

    ''' <summary>
    ''' For each CountryCode record, every country in every year whose id matches gets the record's
    ''' Text as its name; when the connection fails no names are set and the export still goes on.
    ''' </summary>
    Private Sub getCcById(lst As List(Of CountriesPerYearsYear))
        Dim connector As New IxsaLix.Data.Database.Connector
        Dim recordSet As IxsaLix.Data.Database.RecordSet = Nothing
        Dim constDbFileName As String = [Default].ConstDbPath
        If connector.Connect(constDbFileName, True) Then
            If Me.GetRecordset(connector, "Select * from CountryCode order by cc", recordSet) = True Then
                Do While recordSet.ReadNext
                    For Each yy As CountriesPerYearsYear In lst
                        For Each cc As CountriesPerYearsYear.CountriesPerYearCountry In yy.ccLst
                            If cc.ccId = recordSet.ValNum("ccId") Then
                                cc.ccNme = recordSet.ValStr("Text")
                            End If
                        Next
                    Next
                Loop
            End If
            ' The record set is closed only when GetRecordset handed one out; the connection is
            ' closed either way.
            If Not recordSet Is Nothing Then recordSet.Close()
            connector.Close()
        End If
    End Sub

    ''' <summary>
    ''' Returns True and sets outRecordset only when the query ran and yielded at least one row; an
    ''' empty result or a reported exception gives False and leaves outRecordset unchanged.
    ''' </summary>
    Public Function GetRecordset(ByVal inConnector As IxsaLix.Data.Database.Connector, ByVal inSQLQuery As String, ByRef outRecordset As IxsaLix.Data.Database.RecordSet) As Boolean
        Dim res = False
        Try
            Dim recordSet = inConnector.GetRecordSet(inSQLQuery)
            If Not recordSet Is Nothing Then
                If recordSet.HasRows = True Then
                    res = True
                    outRecordset = recordSet
                End If
            End If
        Catch ex As Exception
            IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
            res = False
        End Try
        Return res
    End Function

    ''' <summary>
    ''' Matching is by exact name, and Exit For leaves only the innermost loop, so a selected name
    ''' is marked once in each year's list, at its first match there.
    ''' </summary>
    Private Sub enableUsed(ccSelLst As List(Of String), lst As List(Of CountriesPerYearsYear))
        For Each ccNme In ccSelLst
            For Each yy In lst
                For Each cc In yy.ccLst
                    If cc.ccNme = ccNme Then
                        cc.use = True
                        Exit For
                    End If
                Next
            Next
        Next
    End Sub

#End Region

#Region " Create Excel "

    ''' <summary>
    ''' The header row goes in first because SheetData keeps rows in append order; lst.Count, the
    ''' number of years, is passed on as the column count used for widths.
    ''' </summary>
    Private Sub CreateExcelFile(ByVal filePath As String, lst As List(Of CountriesPerYearsYear))

        Dim export As New AnalyseExport
        Dim sheetData As SheetData = New SheetData

        sheetData.Append(ColumnHeaders(lst))
        InsertRows(lst, sheetData)
        export.CreateExcelFile(filePath, sheetData, lst.Count, "Country")

    End Sub

#End Region

#Region " Support Class "

    ''' <summary>
    ''' With three years the row holds a blank cell in column 1, the years in columns 2 to 4 and ALL
    ''' in column 5.
    ''' </summary>
    Private Function ColumnHeaders(lst As List(Of CountriesPerYearsYear)) As Row

        Dim createStyle As New EditCellValues()
        Dim colCount As Integer = 2
        Dim row As New Row()

        row.Append(createStyle.CreateNumericOrTextCell("", 1, True))

        For Each yy In lst
            row.Append(createStyle.CreateNumericOrTextCell(yy.year, colCount, True))
            colCount += 1
        Next

        row.Append(createStyle.CreateNumericOrTextCell("ALL", colCount, True))

        Return row
    End Function

    ''' <summary>
    ''' Country i in lst(0) is taken to be country i in every other year, and year 0's use flags
    ''' decide which rows appear.
    ''' </summary>
    Private Sub InsertRows(lst As List(Of CountriesPerYearsYear), ByRef sheetData As SheetData)

        Dim createStyle As New EditCellValues()
        Dim cntYy As Integer = 0
        Dim cntRow As Integer = 0
        ' Starts at -1 and rises once per used country, so the first used country's total lands in
        ' cntSum(0), the next in cntSum(1).
        Dim cntTotal As Integer = -1
        Dim chkYear As Boolean
        Dim cntcc As Long = lst(0).ccLst.Count
        Dim cntSum As New List(Of Long)

        For Each somCc In lst(0).ccLst
            If somCc.use Then cntSum.Add(0)
        Next

        For iCC = 0 To CInt(cntcc - 1)
            ' chkYear lets cntTotal advance only on the first year the country is used, not once
            ' per year.
            chkYear = True
            For Each yy In lst
                Dim cc = yy.ccLst.Item(iCC)
                If cc.use Then
                    If chkYear Then
                        cntTotal += 1
                        chkYear = False
                    End If
                    ' A used country with counts 4 and 6 in two years ends with 10 here, which
                    ' becomes its ALL cell.
                    cntSum(cntTotal) += cc.cnt
                End If
            Next
        Next

        Try
            ' cntYy counts every country in year 0, used or not, and indexes each year's list;
            ' cntRow counts only written rows and indexes cntSum.
            For Each cc In lst.Item(cntYy).ccLst

                If cc.use Then
                    Dim row As New Row()

                    ' The name goes in column 1, then one count per year in lst order, then the
                    ' total, matching the header layout.
                    row.Append(createStyle.CreateNumericOrTextCell(cc.ccNme, 1, False))
                    Dim cellCount As Integer = 2
                    For Each yy In lst
                        row.Append(createStyle.CreateNumericOrTextCell(yy.ccLst.Item(cntYy).cnt, cellCount, False))
                        cellCount += 1
                    Next
                    row.Append(createStyle.CreateNumericOrTextCell(cntSum(cntRow), cellCount, False))

                    cntRow += 1
                    sheetData.Append(row)
                End If
                cntYy += 1
            Next
        Catch ex As Exception
        End Try

    End Sub

#End Region

End Class
End Namespace
