Namespace Controls
''' <summary>
''' Grid cell that paints a horizontal bar sized by its integer Value as a percentage of the cell
''' width, with optional text drawn on top, in place of the text box's normal rendering.
''' </summary>
Public Class SipProgressCellSimple
    Inherits DataGridViewTextBoxCell

    ''' <summary>
    ''' Overwritten from cellBounds on every Paint, so these four hold the bounds of the last
    ''' painted row.
    ''' </summary>
    Private meWidth As Integer = 0
    Private meHeight As Integer = 0
    Private meLeft As Integer = 0
    Private meTop As Integer = 0
    Private prgrClr As Color = Color.LightGray
    ''' <summary>
    ''' Starts at the enum's zero value, which is not MiddleRight, so text is centred until this is
    ''' set.
    ''' </summary>
    Private meTextAlignment As ContentAlignment
    ''' <summary>
    ''' An empty or Nothing text makes DrawText exit, so only the bar is painted.
    ''' </summary>
    Private meText As String = ""

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' The colour used for the filled part of the bar; LightGray when none is given.
    ''' </summary>
    Public Sub New(ByVal c As Color)
        MyBase.New()
        prgrClr = c
    End Sub

    ''' <summary>
    ''' Needs the cell to belong to a grid; DataGridView is Nothing before then, and the Value
    ''' setter calls this too.
    ''' </summary>
    Public Shadows Sub Refresh()
        Me.DataGridView.InvalidateCell(Me)
    End Sub

    Public Property TextAlignment() As ContentAlignment
        Get
            Return meTextAlignment
        End Get
        Set(ByVal value As ContentAlignment)
            meTextAlignment = value
        End Set
    End Property

    Public Property Text() As String
        Get
            Return meText
        End Get
        Set(ByVal value As String)
            meText = value
        End Set
    End Property

    ''' <summary>
    ''' Non-numeric or missing values read as 0. A numeric value that cannot convert, such as one
    ''' beyond Int32 range, is reported and also reads as 0.
    ''' </summary>
    Public Shadows Property Value() As Integer
        Get
            Try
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
            ' Stores a boxed Integer, which the getter reads back unchanged through IsNumeric and
            ' Convert.ToInt32.
            MyBase.Value = value

            ' Repaints right away; changing Text or TextAlignment shows on the next paint.
            Me.Refresh()
        End Set
    End Property

    ''' <summary>
    ''' The value, formattedValue and cellStyle arguments are ignored; everything comes from the
    ''' cell's own state. Background, bar and text are drawn in that order, so the text stays
    ''' readable over the bar.
    ''' </summary>
    Protected Overrides Sub Paint(ByVal graphics As System.Drawing.Graphics, ByVal clipBounds As System.Drawing.Rectangle, ByVal cellBounds As System.Drawing.Rectangle, ByVal rowIndex As Integer, ByVal cellState As System.Windows.Forms.DataGridViewElementStates, ByVal value As Object, ByVal formattedValue As Object, ByVal errorText As String, ByVal cellStyle As System.Windows.Forms.DataGridViewCellStyle, ByVal advancedBorderStyle As System.Windows.Forms.DataGridViewAdvancedBorderStyle, ByVal paintParts As System.Windows.Forms.DataGridViewPaintParts)
        Dim rowBckColor As Color = Color.White
        Dim rowSelected As Boolean = Me.OwningRow.Selected

        ' The TypeOf check guarantees the assignment below succeeds. That grid chooses the row
        ' colour itself; any other grid gets its selection colour or white.
        If (TypeOf (Me.DataGridView) Is SipExtendedView) Then
            Dim tmpView As SipExtendedView = Me.DataGridView
            rowBckColor = tmpView.RowBackColor(Me.RowIndex)
        Else
            If (Me.DataGridView.Rows(Me.RowIndex).Selected) Then
                rowBckColor = Me.DataGridView.DefaultCellStyle.SelectionBackColor
            Else
                rowBckColor = Color.White
            End If
        End If

        meWidth = cellBounds.Width
        meHeight = cellBounds.Height
        meLeft = cellBounds.Left
        meTop = cellBounds.Top

        ' Filling the whole cell first erases any wider bar from an earlier paint, because
        ' DrawProgress paints only the filled part.
        Using bckBrush As New SolidBrush(rowBckColor)
            graphics.FillRectangle(bckBrush, cellBounds)
        End Using
        DrawProgress(graphics, New Rectangle(meLeft, meTop + 3, meWidth - 2, meHeight - 5))
        ' Same layout as SipProgressCell: a 100x22 cell gives a text and bar area of (0,3,98,17).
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

        Dim charsFitted As Integer = meText.Length
        Dim linesFilled As Integer = 1
        sf = New StringFormat(StringFormatFlags.NoWrap)
        ' Measured without wrapping so the single-line size can centre the text.
        mySize = g.MeasureString(meText, Me.DataGridView.Font, Me.Size, sf, charsFitted, linesFilled)
        sf.Dispose()
        fWidth = inRect.Width
        fHeight = inRect.Height
        ' A rectangle at left 0 and width 98, with text 30 wide, gives X = 0 + 49 - 15 = 34.
        cellCtrX = inRect.Left + CInt(fWidth / 2) - CInt(mySize.Width / 2)
        cellCtrY = inRect.Top + CInt(fHeight / 2) - CInt(mySize.Height / 2)

        ' A column ForeColor with alpha 0, such as an unset Color.Empty, falls back to the grid's
        ' ForeColor.
        brsh = New SolidBrush(Me.OwningColumn.DefaultCellStyle.ForeColor)
        If (Me.OwningColumn.DefaultCellStyle.ForeColor.A = 0) Then
            brsh.Dispose()
            brsh = New SolidBrush(Me.DataGridView.ForeColor)
        End If

        ' Only MiddleRight changes placement; all other alignments centre the text. Right edge 98
        ' and text width 30 give X = 98 - 30 - 10 = 58.
        If (meTextAlignment = ContentAlignment.MiddleRight) Then
            cellCtrX = inRect.Left + inRect.Width - mySize.Width - 10
        End If

        g.DrawString(meText, Me.DataGridView.Font, brsh, cellCtrX, cellCtrY)
        brsh.Dispose()
    End Sub

    Private Sub DrawProgress(ByVal g As Graphics, ByVal inRect As Rectangle)
        ' Only the filled part is drawn, with no track and no border, so an empty bar shows just
        ' the row background.
        DrawProgressBackground(g, New Rectangle(inRect.X + 1, inRect.Y + 1, inRect.Width, inRect.Height), Me.Value)
    End Sub

    Private Sub DrawProgressBackground(ByVal g As Graphics, ByVal inRect As Rectangle, ByVal perCent As Integer)
        Dim brsh As SolidBrush
        Dim progressRect As Rectangle
        Dim progressWidth As Integer = 0

        ' Values below 0 are not clamped here; they yield a negative width, which the check before
        ' filling skips.
        If (perCent > 100) Then perCent = 100

        ' Width 98 at 25 percent gives 24.5, which rounds on assignment to 24, and 22 px is
        ' filled.
        progressWidth = Convert.ToDouble(inRect.Width) / Convert.ToDouble(100) * Convert.ToDouble(perCent)
        ' Guards the width against exceeding the rectangle after conversion, even though the
        ' percentage is already capped at 100.
        If (progressWidth > inRect.Width) Then progressWidth = inRect.Width
        progressRect = New Rectangle(inRect.X, inRect.Y, progressWidth - 2, inRect.Height - 1)
        brsh = New SolidBrush(prgrClr)

        ' A value of 0, a negative value, or a bar 2 px wide or less draws nothing.
        If (progressRect.Width > 0) Then
            g.FillRectangle(brsh, progressRect)
        End If
        brsh.Dispose()
    End Sub

End Class
End Namespace
