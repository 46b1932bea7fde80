' Paints a DataGridView column header cell. For the header row it passes the bounds to
' RectangleFiller.FillRectangle, then draws one of three sort arrow images, picked by
' SortGlyphDirection, near the lower right corner, and finally the header text. Paint saves the
' bounds and header text in fields, and DrawText reads that text, so DrawText depends on Paint
' running first.
Imports System.Windows.Forms
Imports System.Drawing


Namespace Controls
''' <summary>
''' This class is used by DataGridview
''' </summary>
''' <remarks></remarks>
Public Class SipSortArrowColumnHeaderCell
    Inherits DataGridViewColumnHeaderCell
    ''' <summary>
    ''' Preserve the original Cell Size. Sometime DataGridViewCheckBoxColumn will set new Cell Size, so I have to record.
    ''' </summary>
    ''' <remarks></remarks>
    Private meWidth As Integer = 0, meHeight As Integer = 0, meLeft As Integer = 0, meTop As Integer = 0
    Private meText As String = ""
    Protected Overrides Sub Paint(ByVal graphics As Graphics, ByVal clipBounds As Rectangle, ByVal cellBounds As Rectangle, ByVal rowIndex As Integer, ByVal dataGridViewElementState As DataGridViewElementStates, ByVal value As Object, ByVal formattedValue As Object, ByVal errorText As String, ByVal cellStyle As DataGridViewCellStyle, ByVal advancedBorderStyle As DataGridViewAdvancedBorderStyle, ByVal paintParts As DataGridViewPaintParts)

        If rowIndex = -1 Then RectangleFiller.FillRectangle(graphics, cellBounds)

        ' The arrow position comes from these bounds: a 100x24 cell at (0,0) puts the image's
        ' top-left at (88,10).
        meWidth = cellBounds.Width : meHeight = cellBounds.Height : meLeft = cellBounds.Left : meTop = cellBounds.Top
        meText = Me.OwningColumn.HeaderText

        ' None draws the unsorted image, Descending draws the up image, and any other value draws
        ' the down image.
        If Me.SortGlyphDirection = SortOrder.None Then
            graphics.DrawImage(My.Resources.SortDownUnsorted, meLeft + meWidth - 12, meTop + meHeight - 14)
        ElseIf Me.SortGlyphDirection = SortOrder.Descending Then
            graphics.DrawImage(My.Resources.SortUpSorted, meLeft + meWidth - 12, meTop + meHeight - 14)
        Else
            graphics.DrawImage(My.Resources.SortDownSorted, meLeft + meWidth - 12, meTop + meHeight - 14)
        End If

        DrawText(graphics, cellBounds)

    End Sub

    Protected Overridable Sub DrawText(ByVal g As Graphics, ByVal inRect As Rectangle)
        Dim br As SolidBrush
        Dim left As Integer, top As Integer, height As Integer
        Dim size As SizeF

        ' Null or empty header text draws nothing.
        If meText Is Nothing Then Exit Sub
        If meText.Length = 0 Then Exit Sub


        Using sf As New StringFormat(StringFormatFlags.NoWrap)
            size = g.MeasureString(meText,
                Me.DataGridView.Font, Me.Size, sf, meText.Length, 1)
        End Using
        Dim width As Integer = inRect.Width
        height = inRect.Height
        left = inRect.Left + 5
        ' Centres the text vertically: a 24-pixel cell with text measured 15 high gives top = Top
        ' + 12 - 8, since CInt rounds 7.5 to 8. The text always starts 5 pixels from the left
        ' edge.
        top = inRect.Top + CInt(height / 2) - CInt(size.Height / 2)
        br = New SolidBrush(Me.OwningColumn.DefaultCellStyle.ForeColor)
        ' A column fore colour with alpha 0, such as an unset colour, falls back to the grid's
        ' ForeColor.
        If Me.OwningColumn.DefaultCellStyle.ForeColor.A = 0 Then
            br.Dispose()
            br = New SolidBrush(Me.DataGridView.ForeColor)
        End If
        g.DrawString(meText, Me.DataGridView.Font, br, left, top)
        br.Dispose()

    End Sub
End Class
End Namespace
