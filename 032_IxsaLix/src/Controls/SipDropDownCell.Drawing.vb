Imports System.Drawing.Drawing2D

Namespace Controls
    Partial Public Class SipDropDownCell

        ''' <summary>
        ''' Draws the button background and the down arrow in the right 20 pixels, and keeps the
        ''' point below the cell where ShowDropDownList opens the list.
        ''' </summary>
        Private Sub DrawArrow(ByVal g As Graphics)
            meDropDownPos = New Point(meLeft, meTop + meHeight)

            If Me.ReadOnly = False And (mHover Or Me.DropDownStyle = SipCellDropDownStyle.DropDownButton) Then
                DrawArrowBackGround(g)
            End If

            ' The arrow is centred in the 20-pixel strip. Example: left 0, width 120 and top 0,
            ' height 20 give the points (106,9), (114,9) and (110,13).
            Dim midX As Integer = meLeft + meWidth - 10
            Dim midY As Integer = meTop + CInt(meHeight / 2)
            Dim arrowColor As Color = Color.Black
            If Me.ReadOnly Then arrowColor = Color.Gray
            Dim pts() As Point = {New Point(midX - 4, midY - 1), New Point(midX + 4, midY - 1), New Point(midX, midY + 3)}
            Using arrowBrush As New SolidBrush(arrowColor)
                g.FillPolygon(arrowBrush, pts)
            End Using
        End Sub

        ''' <summary>
        ''' Draws the image, when there is one, and the value left of the arrow strip, in the read
        ''' only colour when the cell is read only.
        ''' </summary>
        Private Sub DrawText(ByVal g As Graphics, ByVal selected As Boolean)
            Dim x As Integer = meLeft + 4
            If meImage IsNot Nothing Then
                g.DrawImage(meImage, x, meTop + CInt((meHeight - meImage.Height) / 2), meImage.Width, meImage.Height)
                x += meImage.Width + 2
            End If

            Dim txt As String = ""
            If Me.Value IsNot Nothing Then txt = Me.Value.ToString

            Dim foreColor As Color
            If Me.ReadOnly Then
                foreColor = ReadOnlyForeColor
            ElseIf selected Then
                foreColor = Me.InheritedStyle.SelectionForeColor
            Else
                foreColor = Me.InheritedStyle.ForeColor
            End If

            Dim fnt As Font = GetFont()
            Dim textRect As New RectangleF(x, meTop, meLeft + meWidth - 20 - x, meHeight)
            Using sf As New StringFormat(StringFormatFlags.NoWrap), textBrush As New SolidBrush(foreColor)
                sf.LineAlignment = StringAlignment.Center
                sf.Trimming = StringTrimming.EllipsisCharacter
                If textRect.Width > 0 Then
                    g.DrawString(txt, fnt, textBrush, textRect, sf)
                End If
            End Using
        End Sub

    End Class
End Namespace
