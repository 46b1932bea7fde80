Imports DocumentFormat.OpenXml.Spreadsheet

''' <summary>
''' Column widths of the result-list sheet, whose header puts DocNo in column 1 and the images in
''' column 2 (see CreateRowsAndHeader.AddColumnHeaders); every later column holds text.
''' </summary>
Public Class SetColumnWidth

    ''' <summary>
    ''' Must be appended to the worksheet before its SheetData. Column 2 is wide enough for an image
    ''' anchored up to 1200000 EMU into its cell.
    ''' </summary>
    Public Function SetColumnWidths() As Columns

        Dim cols As New Columns()

        Dim col As New Column()
        col.Min = 1
        col.Max = 1
        col.Width = 25
        col.CustomWidth = True

        Dim col2 As New Column()
        col2.Min = 2
        col2.Max = 2
        col2.Width = 20
        col2.CustomWidth = True

        Dim col3 As New Column()
        col3.Min = 3
        col3.Max = 100
        col3.Width = 30
        col3.CustomWidth = True

        cols.Append(col)
        cols.Append(col2)
        cols.Append(col3)

        Return cols

    End Function

End Class
