' Draws an owner-painted progress bar inside grid cells. A cell's Integer value is the percentage
' filled, and a separate Text string is centred over the bar. Paint fills the cell with the row's
' back colour and derives an inner rectangle from the cell bounds. DrawProgress then paints a gray
' gradient track, a green gradient fill proportional to the value, and a one-pixel border.
' DrawText then writes the label on top. Setting Value invalidates the cell, so the bar repaints
' on the next paint pass.
Namespace Controls
Public Class SipProgressColumn
    Inherits DataGridViewColumn

    Public Sub New()
        MyBase.New(New SipProgressCell())
    End Sub

    Public Overrides Property CellTemplate() As DataGridViewCell
        Get
            Return MyBase.CellTemplate
        End Get
        Set(ByVal value As DataGridViewCell)
            ' Only SipProgressCell or its subclasses may serve as the template, so every cell in
            ' this column paints as a progress bar.
            If (value IsNot Nothing) AndAlso _
                  Not (GetType(SipProgressCell).IsAssignableFrom(value.[GetType]())) Then
                Throw New InvalidCastException("Must be a SipProgressCell")
            End If

            MyBase.CellTemplate = value
        End Set
    End Property
End Class

Public Class SipProgressCell
    Inherits DataGridViewTextBoxCell

    Private meWidth As Integer = 0
    Private meHeight As Integer = 0
    Private meLeft As Integer = 0
    Private meTop As Integer = 0
    ''' <summary>
    ''' Caption text kept apart from the numeric Value. It stays empty, and nothing is drawn, until
    ''' a caller sets it.
    ''' </summary>
    Private meText As String = ""

    Public Shadows Sub Refresh()
        Me.DataGridView.InvalidateCell(Me)
    End Sub

    Public Property Text() As String
        Get
            Return meText
        End Get
        Set(ByVal value As String)
            meText = value
        End Set
    End Property

    Public Shadows Property Value() As Integer
        Get
            Try
                ' Non-numeric content gives 0. A numeric value that overflows Integer throws
                ' inside Convert; the error is reported and 0 is returned.
                If (IsNumeric(MyBase.Value)) Then
                    Return Convert.ToInt32(MyBase.Value)
                Else
                    Return 0
                End If
            Catch ex As Exception
                IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
                Return 0
            End Try

        End Get
        Set(ByVal value As Integer)
            MyBase.Value = value

            ' The new value only shows after this invalidation triggers Paint.
            Me.Refresh()
        End Set
    End Property

    Protected Overrides Sub Paint(ByVal graphics As System.Drawing.Graphics, ByVal clipBounds As System.Drawing.Rectangle, ByVal cellBounds As System.Drawing.Rectangle, ByVal rowIndex As Integer, ByVal cellState As System.Windows.Forms.DataGridViewElementStates, ByVal value As Object, ByVal formattedValue As Object, ByVal errorText As String, ByVal cellStyle As System.Windows.Forms.DataGridViewCellStyle, ByVal advancedBorderStyle As System.Windows.Forms.DataGridViewAdvancedBorderStyle, ByVal paintParts As System.Windows.Forms.DataGridViewPaintParts)
        Dim rowBckColor As Color = Color.White
        Dim rowSelected As Boolean = Me.OwningRow.Selected

        ' A SipExtendedView decides the row colour itself, for example for selection or
        ' alternating rows. On any other grid, a selected row uses the default selection colour
        ' and other rows are white.
        If (TypeOf (Me.DataGridView) Is SipExtendedView) Then
            Dim tmpView As SipExtendedView = Me.DataGridView
            rowBckColor = tmpView.RowBackColor(rowIndex)
        Else
            If (Me.DataGridView.Rows(rowIndex).Selected) Then
                rowBckColor = Me.DataGridView.DefaultCellStyle.SelectionBackColor
            Else
                rowBckColor = Color.White
            End If
        End If

        meWidth = cellBounds.Width
        meHeight = cellBounds.Height
        meLeft = cellBounds.Left
        meTop = cellBounds.Top

        Using bckBrush As New SolidBrush(rowBckColor)
            graphics.FillRectangle(bckBrush, cellBounds)
        End Using
        ' The bar is inset 3 px from the top and 2 px from the bottom, and is 2 px narrower than
        ' the cell. For a 100x22 cell at (0,0) the inner rectangle is (0,3,98,17). Text is centred
        ' in the same rectangle.
        DrawProgress(graphics, New Rectangle(meLeft, meTop + 3, meWidth - 2, meHeight - 5))
        DrawText(graphics, New Rectangle(meLeft, meTop + 3, meWidth - 2, meHeight - 5))
    End Sub

    Protected Overridable Sub DrawText(ByVal g As Graphics, ByVal inRect As Rectangle)
        Dim brsh As SolidBrush
        Dim fWidth As Integer
        Dim fHeight As Integer
        Dim cellCtrX As Integer
        Dim cellCtrY As Integer
        Dim mySize As SizeF
        Dim sf As StringFormat
        Dim rowBckColor As Color = Color.White

        If (Me.DataGridView Is Nothing) Then
            Exit Sub
        End If

        If (meText Is Nothing) Then
            Exit Sub
        ElseIf (meText.Length = 0) Then
            Exit Sub
        End If

        ' MeasureString uses a single line with no wrapping, bounded by the cell size. The result
        ' size is used only for centring.
        Dim charsFitted As Integer = meText.Length
        Dim linesFilled As Integer = 1
        sf = New StringFormat(StringFormatFlags.NoWrap)
        mySize = g.MeasureString(meText, Me.DataGridView.Font, Me.Size, sf, charsFitted, linesFilled)
        sf.Dispose()
        fWidth = inRect.Width
        fHeight = inRect.Height
        ' Both axes are centred by subtracting half the text size from the rectangle's midpoint.
        ' Example: a width of 98 and text 30 px wide give X = left + 49 - 15 = left + 34.
        cellCtrX = inRect.Left + CInt(fWidth / 2) - CInt(mySize.Width / 2)
        cellCtrY = inRect.Top + CInt(fHeight / 2) - CInt(mySize.Height / 2)

        brsh = New SolidBrush(Me.OwningColumn.DefaultCellStyle.ForeColor)
        ' A fully transparent column fore colour, such as an unset Color.Empty, would draw
        ' invisible text, so the grid's own ForeColor is used instead.
        If (Me.OwningColumn.DefaultCellStyle.ForeColor.A = 0) Then
            brsh.Dispose()
            brsh = New SolidBrush(Me.DataGridView.ForeColor)
        End If

        g.DrawString(meText, Me.DataGridView.Font, brsh, cellCtrX, cellCtrY)
        brsh.Dispose()
    End Sub

    Private Sub DrawProgress(ByVal g As Graphics, ByVal inRect As Rectangle)
        ' The fill area is shifted one pixel right and down so it sits inside the border drawn
        ' next. The border is drawn after the fill so the fill cannot cover it.
        DrawProgressBackground(g, New Rectangle(inRect.X + 1, inRect.Y + 1, inRect.Width, inRect.Height), Me.Value)
        DrawProgressBorder(g, inRect)
    End Sub

    Private Sub DrawProgressBorder(ByVal g As Graphics, ByVal inRect As Rectangle)
        ' The edges are inclusive pixel coordinates. Each line stops one pixel short of the
        ' corners, so the four corner pixels stay unpainted and the frame looks slightly rounded.
        ' For (0,3,98,17) the right edge is 97 and the bottom edge is 19.
        Dim rightEdge As Integer = inRect.Width + inRect.X - 1
        Dim bottomEdge As Integer = inRect.Height + inRect.Y - 1
        Dim leftEdge As Integer = inRect.X
        Dim topEdge As Integer = inRect.Y
        Dim prgrPen As Pen = New Pen(Color.Gray)
        Dim shdwBrush As SolidBrush = New SolidBrush(Color.FromArgb(145, 145, 145))

        g.DrawLine(prgrPen, leftEdge + 1, topEdge, rightEdge - 1, topEdge)  'top
        g.DrawLine(prgrPen, rightEdge, topEdge + 1, rightEdge, bottomEdge - 1) 'right
        g.DrawLine(prgrPen, leftEdge, topEdge + 1, leftEdge, bottomEdge - 1) 'left
        g.DrawLine(prgrPen, leftEdge + 1, bottomEdge, rightEdge - 1, bottomEdge) 'bottom
        prgrPen.Dispose()
        shdwBrush.Dispose()
    End Sub

    Private Sub DrawProgressBackground(ByVal g As Graphics, ByVal inRect As Rectangle, ByVal perCent As Integer)
        Dim clr1 As Constants.Colors.ButtonColor
        Dim clr2 As Constants.Colors.ButtonColor

        Dim clr3 As Constants.Colors.ButtonColor
        Dim clr4 As Constants.Colors.ButtonColor

        clr1 = Constants.Colors.GetColor(Constants.Colors.ColorStyle.green, Constants.MouseState.down, True)
        clr2 = Constants.Colors.GetColor(Constants.Colors.ColorStyle.green, Constants.MouseState.down, False)

        clr3 = Constants.Colors.GetColor(Constants.Colors.ColorStyle.progressGray, Constants.MouseState.down, True)
        clr4 = Constants.Colors.GetColor(Constants.Colors.ColorStyle.progressGray, Constants.MouseState.down, False)

        Dim backRect As Rectangle = New Rectangle(inRect.X, inRect.Y, inRect.Width - 2, inRect.Height - 1)
        Dim progressRect As Rectangle
        Dim progressWidth As Integer = 0

        ' Values above 100 are clamped. Negative values produce a negative width, which the Width
        ' > 0 check below skips.
        If (perCent > 100) Then perCent = 100

        ' The percentage is scaled to the available width and converted back to Integer. Example:
        ' width 98 at 50% gives 49, and the green rectangle is 2 px narrower, so 47. Small
        ' percentages such as 1% give 1 - 2 = -1, so nothing green is drawn.
        progressWidth = Convert.ToDouble(inRect.Width) / Convert.ToDouble(100) * Convert.ToDouble(perCent)
        If (progressWidth > inRect.Width) Then progressWidth = inRect.Width
        progressRect = New Rectangle(inRect.X, inRect.Y, progressWidth - 2, inRect.Height - 1)

        ' The full gray track is painted first, and the green progress part is painted over its
        ' left portion.
        DrawProgressBackground(g, backRect, clr3, clr4)

        If (progressRect.Width > 0) Then
            DrawProgressBackground(g, progressRect, clr1, clr2)
        End If
    End Sub

    Private Sub DrawProgressBackground(ByVal g As Graphics, ByVal inRect As Rectangle, ByVal clr1 As Constants.Colors.ButtonColor, ByVal clr2 As Constants.Colors.ButtonColor)
        ' Each ButtonColor contributes two colours, so the gradient filler receives four colours
        ' for the rectangle.
        RectangleFiller.FillRectangle(g, inRect, clr1.Color1, clr1.Color2, clr2.Color1, clr2.Color2)
    End Sub
End Class
End Namespace
