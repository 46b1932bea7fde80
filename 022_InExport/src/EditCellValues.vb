Imports DocumentFormat.OpenXml.Spreadsheet
Imports DocumentFormat.OpenXml.Packaging


Public Class EditCellValues

    'Create a new cell with a text value
    Public Function CreateTextCell(name As String, idx As Integer, Optional header As [Boolean] = False) As Cell
        ' Builds a plain text cell whose value is stored in the cell itself rather than in the
        ' shared string table, styled by the header flag.
        Dim newCell As New Cell()

        'set cell dataType
        newCell.DataType = CellValues.String

        'add Reference
        newCell.CellReference = GetColumnName(idx)

        If header Then
            'add header style
            newCell.StyleIndex = 2
        Else
            newCell.StyleIndex = 1
        End If

        'get cellValue
        newCell.CellValue = New CellValue(name)

        Return newCell
    End Function

    'Create a new cell with a text or numeric value
    Public Function CreateNumericOrTextCell(name As String, idx As Integer, Optional header As [Boolean] = False) As Cell
        Dim newCell As New Cell()

        'set cell dataType
        If Double.TryParse(name, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, Nothing) Then
            newCell.DataType = CellValues.Number
        Else
            newCell.DataType = CellValues.String
        End If

        'add Reference
        newCell.CellReference = GetColumnName(idx)

        If header Then
            'add header style
            newCell.StyleIndex = 2
        Else
            newCell.StyleIndex = 3
        End If

        'get cellValue
        newCell.CellValue = New CellValue(name)

        Return newCell
    End Function

#Region "CreateShareTextCell"
    'Create a new cell with a share-text value
    Public Function CreateShareTextCell(name As String, idx As Integer, shareStringTable As SharedStringTablePart, ByVal hyp As Boolean) As Cell
        Dim newCell As New Cell()

        Dim shareId As Integer
        ' The returned zero-based position in the shared string table is what the cell stores as
        ' its value.
        shareId = InsertSharedStringItem(shareStringTable, name, hyp)

        'add Reference
        newCell.CellReference = GetColumnName(idx)

        'add text item from shareStringTable
        newCell.CellValue = New CellValue(shareId.ToString())

        'add dataType
        newCell.DataType = New DocumentFormat.OpenXml.EnumValue(Of CellValues)(CellValues.SharedString)

        Return newCell
    End Function

    ''' <summary>
    ''' Returns the index of an existing item with the same text, or appends one; a linear search on
    ''' every call, and the table is saved after each append.
    ''' </summary>
    Private Function InsertSharedStringItem(shareStringPart As SharedStringTablePart, txt As String, hyp As Boolean) As Integer
        Dim idx As Integer
        idx = 0

        'If the part does not contain a SharedStringTable, create one
        If shareStringPart.SharedStringTable Is Nothing Then
            shareStringPart.SharedStringTable = New SharedStringTable()
        End If

        For Each i As SharedStringItem In shareStringPart.SharedStringTable.Elements(Of SharedStringItem)()
            ' Matching is on InnerText only, so a hyperlink-styled item and a plain item with
            ' equal text share one index and keep the formatting of whichever was added first.
            If i.InnerText = txt Then
                ' The text already exists in the part. Return its index
                Return idx
            End If
            ' After the loop idx equals the item count, which is the index the appended item gets;
            ' with 3 items the new one is 2 + 1 = 3.
            idx = idx + 1
        Next

        ' The text does not exist in the part. Append a new item
        shareStringPart.SharedStringTable.Append(GetShareStringItem(txt, hyp))

        ' Save the new SharedStringTable
        shareStringPart.SharedStringTable.Save()

        Return idx
    End Function

    Private Function GetShareStringItem(txt As String, hyp As Boolean) As SharedStringItem
        Dim item As New SharedStringItem()
        Dim r As New Run()

        ' Hyperlink text gets an underline and the theme color set here; plain text gets a run
        ' with no properties.
        If hyp Then
            Dim rpr = New RunProperties()
            Dim u1 = New Underline()
            Dim c = New Color() With {.Theme = 10}
            rpr.Append(u1)
            rpr.Append(c)
            r.Append(rpr)
        End If
        

        Dim t As New Text With {.Text = txt}
        r.Append(t)
        item.Append(r)

        Return item
    End Function
#End Region

    'Getting column name from index
    Public Function GetColumnName(columnIndex As Integer) As String
        ' Bijective base 26: 1 gives A, 26 gives Z, 27 gives AA, 28 gives AB. Zero or a negative
        ' index gives an empty string.
        Dim dividend = columnIndex
        Dim columnName = String.Empty
        Dim modulo As Integer
        
        While dividend > 0
            modulo = (dividend - 1) Mod 26
            columnName = Convert.ToChar(65 + modulo).ToString() & columnName
            dividend = (dividend - modulo) \ 26
        End While

        Return columnName
    End Function

    'Add Hyperlinks
    Public Function AddHyperlinks(hypIndex As String, idx As Integer, idxCol As String) As Hyperlink
        Dim hyp As New Hyperlink()
        ' The reference joins column letters and row number, and the id must equal a relationship
        ' id added on the worksheet part.
        hyp.Reference = idxCol & idx
        hyp.Id = hypIndex
        AddHyperlinks = hyp
    End Function

    'Check if additional field selected
    Public Function AddFldSelected(nme As String, addFldLst As List(Of SipServerComm.AdditionalField)) As Boolean
        For Each addFld In addFldLst
            ' Names are compared case-insensitively.
            If addFld.Name.ToLower.Equals(nme.ToLower) Then
                Return True
            End If
        Next
        Return False
    End Function

    'Convert access-date
    Public Function GetDateString(dte As String) As String
        Dim value As DateTime
        Dim tVal As String

        tVal = dte

        ' A dash means no date and is passed through unchanged.
        If tVal = "-" Then
            Return tVal
        End If

        Try
            value = CType(tVal, DateTime)
            tVal = value.ToString().Trim()
        Catch ex As Exception
            ' A text that cannot be converted is reported and kept as it was.
            IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
        End Try

        ' Keeps only the text before the first space, which drops the time part of a converted
        ' value.
        If tVal.Contains(" ") Then
            Dim para As String() = tVal.Split(" "c)
            tVal = para(0).Trim()
        End If

        Return tVal
    End Function


    'Get additional field
    Public Function GetAddFld(nme As String, addFldLst As List(Of SipServerComm.AdditionalField)) As SipServerComm.AdditionalField


        For Each addFld In addFldLst

            If addFld.Name.ToLower.Equals(nme.ToLower) Then
                Return addFld
            End If

        Next

        ' With no match a placeholder field is returned instead of Nothing.
        Return New SipServerComm.AdditionalField(0, "")
    End Function

    'Get patent-id from docNo
    Public Function GetDocId(docNo As String, resList As ResultListData) As Long
        For Each pat In resList.PatentList.Values
            If pat.FullName.ToLower.Equals(docNo.ToLower) Then
                Return pat.DocId
            End If
        Next

        ' Nothing as a Long is 0, so 0 means no matching patent.
        Return Nothing
    End Function

End Class
